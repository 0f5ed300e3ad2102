' Loads an XML mapping file whose root element must be ERP-OSD, copies the root's attributes into
' two flat records and turns each of nineteen fixed child sections into an OsdXmlType that holds
' its parameter/parameter entries. The constructor does all the reading and throws
' ApplicationException when the root or any section is missing, so every section property is set
' once construction succeeds. CheckColumnsExists is called afterwards with two DataTables. It
' checks that each table/field reference names an existing column, that required root mappings are
' filled and that a few marker parameters exist.
Imports QuateTor.Actions.SWOOD.OsdPostprocessor
Imports System.Xml

Class OsdXml
    ''' <summary>
    ''' Root element name. The constructor requires it as the document element, and
    ''' CheckColumnsExists uses it as the description of the synthetic root section.
    ''' </summary>
    Const CRootNode = "ERP-OSD"

    ''' <summary>
    ''' One configuration section: a short type code, the XML element name as Description, its
    ''' parameters and the lowest version found among them.
    ''' </summary>
    Friend Class OsdXmlType
        Public Sub New(typename As String, description As String)
            _TypeName = typename
            _Description = description
        End Sub

        Private _TypeName As String
        Public ReadOnly Property TypeName As String
            Get
                Return _TypeName
            End Get
        End Property

        Private _Description As String
        Public ReadOnly Property Description As String
            Get
                Return _Description
            End Get
        End Property


        ''' <summary>
        ''' Filled by ReadNode or CheckColumnsExists after construction. The getter hands out the
        ''' live list, so callers can add to it.
        ''' </summary>
        Private _Parameter As List(Of OsdXmlParameter) = New List(Of OsdXmlParameter)
        Public ReadOnly Property Parameter As List(Of OsdXmlParameter)
            Get
                Return _Parameter
            End Get
        End Property

        ''' <summary>
        ''' Set by ReadNode to the minimum parameter version, ordered S &lt; XL &lt; XXL. A section
        ''' with no parameters keeps XXL.
        ''' </summary>
        Private _Version As VersionEnum
        Public Property Version As VersionEnum
            Get
                Return _Version
            End Get
            Set(value As VersionEnum)
                _Version = value
            End Set
        End Property

        ''' <summary>
        ''' Case-insensitive lookup. With duplicate names the first match wins, and the result is
        ''' Nothing when no parameter has that name.
        ''' </summary>
        Public Function GetParameterByName(name As String) As OsdXmlParameter
            Return Parameter.Where(Function(item) item.Name.Equals(name, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        End Function
    End Class

    ''' <summary>
    ''' One mapping entry: Table is expected to be MetaData or ParentChild and Field a column of
    ''' that table, as enforced by CheckColumnsExists.
    ''' </summary>
    Friend Class OsdXmlParameter

        ''' <summary>
        ''' Without an explicit flag the parameter counts as required.
        ''' </summary>
        Sub New(name As String, table As String, [field] As String, version As String)
            Me.Name = name
            Me.Table = table
            Me.Field = [field]
            Me.Required = True


            ' Only "XL" and "XXL" are recognised, ignoring case. Any other text, including the
            ' empty string that ReadNodeAttribute returns for a missing attribute, maps to the S
            ' version. A null string would throw here.
            Select Case version.ToUpper
                Case "XL"
                    Me.Version = VersionEnum.Version_7_3_2_XL
                Case "XXL"
                    Me.Version = VersionEnum.Version_7_3_2_XXL
                Case Else
                    Me.Version = VersionEnum.Version_7_3_2_S
            End Select
        End Sub

        ''' <summary>
        ''' Same as the other constructor but with an explicit Required flag. CheckColumnsExists
        ''' uses it to mark the optional root mappings.
        ''' </summary>
        Sub New(name As String, table As String, [field] As String, required As Boolean, version As String)
            Me.Name = name
            Me.Table = table
            Me.Field = [field]
            Me.Required = required

            Select Case version.ToUpper
                Case "XL"
                    Me.Version = VersionEnum.Version_7_3_2_XL
                Case "XXL"
                    Me.Version = VersionEnum.Version_7_3_2_XXL
                Case Else
                    Me.Version = VersionEnum.Version_7_3_2_S
            End Select
        End Sub

        Public Property Name As String
        Public Property Table As String
        Public Property [Field] As String
        Public Property Required As Boolean

        Public Property Version As VersionEnum
    End Class

    ''' <summary>
    ''' Root attribute values meant for the MetaData table. Each defaults to an empty string, so an
    ''' absent attribute is never Nothing.
    ''' </summary>
    Friend Class OsdXmlMetaData
        Public Property Dateiname As String = ""
        Public Property Konfiguration As String = ""
        Public Property DateitypSwx As String = ""
        Public Property Stuecklistentyp As String = ""
        Public Property PNummer As String = ""
        Public Property BMenge As String = ""
        Public Property BMengeVon As String = ""
        Public Property Datum As String = ""

    End Class

    ''' <summary>
    ''' Root attribute values meant for the ParentChild table. DATEINAME and KONFIGURATION are
    ''' shared with the metadata record.
    ''' </summary>
    Friend Class OsdXmlParentChild
        Public Property Dateiname As String = ""
        Public Property Konfiguration As String = ""
        Public Property Position As String = ""
        Public Property PositionAusgabe As String = ""
        Public Property PositionPosNr As String = ""
        Public Property PositionLfdNr As String = ""
        Public Property Menge As String = ""
        Public Property MengeAusgabe As String = ""
        Public Property Zeilentyp As String = ""
    End Class

    ''' <summary>
    ''' Throws on unreadable XML (from XmlDocument.Load), on a wrong root element and on any missing
    ''' section, so a half-filled instance is never returned.
    ''' </summary>
    Public Sub New(xmlFile As String)
        Dim doc As New XmlDocument
        doc.Load(xmlFile)

        Dim mainNode As XmlElement
        Dim list As XmlNodeList
        ' Selecting from the document node matches only the document element, so the root must be
        ' named ERP-OSD exactly, case included.
        list = doc.SelectNodes(CRootNode)
        If list.Count > 0 Then
            mainNode = list.Item(0)
        Else
            Throw New System.ApplicationException($"XML hat das falsche Format")
        End If

        list = Nothing

        ' Attribute values here are column names, not data. CheckColumnsExists later looks them up
        ' in the DataTables.
        With MetaData
            .Dateiname = ReadNodeAttribute(mainNode, "DATEINAME")
            .Konfiguration = ReadNodeAttribute(mainNode, "KONFIGURATION")
            .DateitypSwx = ReadNodeAttribute(mainNode, "DATEITYPSWX")
            .Stuecklistentyp = ReadNodeAttribute(mainNode, "STUECKLISTENTYP")
            .PNummer = ReadNodeAttribute(mainNode, "PNUMMER")
            .BMenge = ReadNodeAttribute(mainNode, "BMENGE")
            .BMengeVon = ReadNodeAttribute(mainNode, "BMENGEVON")
            .Datum = ReadNodeAttribute(mainNode, "DATUM")
        End With

        ' DATEINAME and KONFIGURATION are read a second time so that the ParentChild mapping
        ' carries its own copy.
        With ParentChild
            .Dateiname = ReadNodeAttribute(mainNode, "DATEINAME")
            .Konfiguration = ReadNodeAttribute(mainNode, "KONFIGURATION")
            .Position = ReadNodeAttribute(mainNode, "POSITION")
            .PositionAusgabe = ReadNodeAttribute(mainNode, "POSITIONAUSGABE")
            .PositionPosNr = ReadNodeAttribute(mainNode, "POSITIONPOSNR")
            .PositionLfdNr = ReadNodeAttribute(mainNode, "POSITIONLFDNR")
            .Menge = ReadNodeAttribute(mainNode, "MENGE")
            .MengeAusgabe = ReadNodeAttribute(mainNode, "MENGEAUSGABE")
            .Zeilentyp = ReadNodeAttribute(mainNode, "ZEILENTYP")
        End With


        ' Paths are relative to the root and nested. For example, Teiledaten is looked up under
        ' Projektdaten/Positionsdaten, so every ancestor element must exist as well. The third
        ' argument becomes the section's TypeName.
        _Projektdaten = ReadNode(mainNode, "Projektdaten", "PJ")
        _Positionsdaten = ReadNode(mainNode, "Projektdaten/Positionsdaten", "P")
        _Teiledaten = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten", "T")
        _Belagsdaten = ReadNode(mainNode, "Projektdaten/Positionsdaten/Belagsdaten", "B")
        _KantenskizzeKantelinks = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantelinks", "KKL")
        _KantenskizzeKanterechts = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanterechts", "KKR")
        _KantenskizzeKanteoben = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanteoben", "KKO")
        _KantenskizzeKanteunten = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanteunten", "KKU")
        _KantenskizzeKantevorne = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantevorne", "KKV")
        _KantenskizzeKantehinten = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantehinten", "KKH")
        _KantenskizzeFurnier = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Furnier", "KF")
        _KantenskizzeRichtung = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Richtung", "KR")
        _FreieFelder = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Freie-Felder", "FF")
        _NcDestination = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/NC-Destination", "NCD")
        _Arbeitsgaenge = ReadNode(mainNode, "Projektdaten/Positionsdaten/Teiledaten/Arbeitsgaenge", "AG")
        _Fremdleistung = ReadNode(mainNode, "Projektdaten/Positionsdaten/Fremdleistung", "FL")
        _Sollstunden = ReadNode(mainNode, "Projektdaten/Positionsdaten/Sollstunden", "SS")
        _Endberechnung = ReadNode(mainNode, "Projektdaten/Positionsdaten/Endberechnung", "EB")
        _Projektinfo = ReadNode(mainNode, "Projektdaten/Projektinfo", "PJI")
    End Sub

    Private _MetaData As New OsdXmlMetaData()
    Public ReadOnly Property MetaData As OsdXmlMetaData
        Get
            Return _MetaData
        End Get
    End Property

    Private _ParentChild As New OsdXmlParentChild()
    Public ReadOnly Property ParentChild As OsdXmlParentChild
        Get
            Return _ParentChild
        End Get
    End Property

    ''' <summary>
    ''' Builds one section from the first element matching xpath. A missing element throws with the
    ''' path in the message instead of returning Nothing.
    ''' </summary>
    Private Function ReadNode(mainNode As XmlElement, xpath As String, typename As String) As OsdXmlType
        Dim elem As XmlElement
        ' SelectSingleNode returns only the first match, so repeated elements with the same path
        ' are ignored after the first.
        elem = mainNode.SelectSingleNode(xpath)

        If elem Is Nothing Then
            Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: Knoten '{xpath}' nicht gefunden. ")
        Else
            Dim version As String = ReadNodeAttribute(elem, "VERSION")

            ' Description is the element's own name, such as Kantenskizze-Furnier, which is what
            ' the error messages in CheckColumnsExists show.
            Dim item As New OsdXmlType(typename, elem.Name)

            ' Starts at the highest version so that any parameter can only lower it.
            Dim defaultVersion = VersionEnum.Version_7_3_2_XXL

            ' Only parameter elements nested inside a parameter child of the section are read.
            ' Attributes missing on an entry become empty strings.
            For Each l1 As XmlElement In elem.SelectNodes("parameter/parameter")
                Dim param As New OsdXmlParameter(ReadNodeAttribute(l1, "NAME"), ReadNodeAttribute(l1, "TABELLE"), ReadNodeAttribute(l1, "FELD"), ReadNodeAttribute(l1, "VERSION"))
                item.Parameter.Add(param)

                ' VersionCompare returns 1 when the current value is higher than the parameter's.
                ' For example, XXL then an XL entry gives XL, and a later S entry gives S, so the
                ' loop keeps the minimum.
                If VersionCompare(defaultVersion, param.Version) = 1 Then defaultVersion = param.Version
            Next l1

            item.Version = defaultVersion
            Return item
        End If
    End Function

    ''' <summary>
    ''' Three-way comparison with the order S &lt; XL &lt; XXL. It returns 0 for equal values, -1
    ''' when x is lower and 1 when x is higher.
    ''' </summary>
    Private Function VersionCompare(x As VersionEnum, y As VersionEnum) As Integer
        If y = x Then Return 0

        ' With y known to differ from x: S is below everything, XL is above only S, and XXL is
        ' above everything.
        Select Case x
            Case VersionEnum.Version_7_3_2_S
                Return -1
            Case VersionEnum.Version_7_3_2_XL
                If y = VersionEnum.Version_7_3_2_S Then Return 1 Else Return -1
            Case VersionEnum.Version_7_3_2_XXL
                Return 1
        End Select

        ' Reached only for an enum value outside the three cases, which is treated as higher.
        Return 1
    End Function


    ''' <summary>
    ''' Requires a constructed instance. It validates every parameter against the column names of
    ''' the two tables and the root mappings against their Required flags, then checks that three
    ''' marker parameters exist. The first failure throws ApplicationException, and success returns
    ''' nothing.
    ''' </summary>
    Public Sub CheckColumnsExists(dtMetaData As DataTable, dtParentChild As DataTable)
        Dim typesList = New List(Of OsdXmlType) From {
            Projektdaten,
            Positionsdaten,
            Teiledaten,
            Belagsdaten,
            KantenskizzeKantelinks,
            KantenskizzeKanterechts,
            KantenskizzeKanteoben,
            KantenskizzeKanteunten,
            KantenskizzeKantevorne,
            KantenskizzeKantehinten,
            KantenskizzeFurnier,
            KantenskizzeRichtung,
            FreieFelder,
            NcDestination,
            Arbeitsgaenge,
            Fremdleistung,
            Sollstunden,
            Endberechnung,
            Projektinfo
        }

        ' Synthetic section that wraps the root attributes so that they go through the same column
        ' check as the XML sections.
        Dim osd As New OsdXmlType("OSD", CRootNode)
        ' Field holds the attribute value read in the constructor, meaning the column name the
        ' configuration assigned to this slot.
        osd.Parameter.Add(New OsdXmlParameter("DATEINAME", "MetaData", MetaData.Dateiname, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("KONFIGURATION", "MetaData", MetaData.Konfiguration, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("DATEITYPSWX", "MetaData", MetaData.DateitypSwx, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("STUECKLISTENTYP", "MetaData", MetaData.Stuecklistentyp, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("PNUMMER", "MetaData", MetaData.PNummer, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("BMENGE", "MetaData", MetaData.BMenge, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("BMENGEVON", "MetaData", MetaData.BMengeVon, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("DATUM", "MetaData", MetaData.Datum, True, ""))

        osd.Parameter.Add(New OsdXmlParameter("DATEINAME", "ParentChild", ParentChild.Dateiname, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("KONFIGURATION", "ParentChild", ParentChild.Konfiguration, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("POSITION", "ParentChild", ParentChild.Position, True, ""))
        ' POSITIONAUSGABE, POSITIONPOSNR, POSITIONLFDNR and MENGEAUSGABE are the only optional
        ' root mappings. The rest must be filled.
        osd.Parameter.Add(New OsdXmlParameter("POSITIONAUSGABE", "ParentChild", ParentChild.PositionAusgabe, False, ""))
        osd.Parameter.Add(New OsdXmlParameter("POSITIONPOSNR", "ParentChild", ParentChild.PositionPosNr, False, ""))
        osd.Parameter.Add(New OsdXmlParameter("POSITIONLFDNR", "ParentChild", ParentChild.PositionLfdNr, False, ""))
        osd.Parameter.Add(New OsdXmlParameter("MENGE", "ParentChild", ParentChild.Menge, True, ""))
        osd.Parameter.Add(New OsdXmlParameter("MENGEAUSGABE", "ParentChild", ParentChild.MengeAusgabe, False, ""))
        osd.Parameter.Add(New OsdXmlParameter("ZEILENTYP", "ParentChild", ParentChild.Zeilentyp, True, ""))

        typesList.Add(osd)

        ' Column names are collected once so that the loop below can compare them
        ' case-insensitively.
        Dim cmdtMetaData As List(Of String) = (From c As DataColumn In dtMetaData.Columns Select c.ColumnName).ToList
        Dim cmdtParentChild As List(Of String) = (From c As DataColumn In dtParentChild.Columns Select c.ColumnName).ToList

        For Each t In typesList
            For Each p In t.Parameter
                ' Entries with an empty table or field are skipped here. An empty Field on a
                ' required root mapping is caught by the loop further down.
                If Not String.IsNullOrEmpty(p.Table) AndAlso Not String.IsNullOrEmpty(p.Field) Then
                    Dim collist As List(Of String) = Nothing

                    ' Table names match case-insensitively. For example, "metadata" selects the
                    ' MetaData columns, and any other non-empty name throws.
                    Select Case p.Table.ToLower
                        Case "MetaData".ToLower
                            collist = cmdtMetaData
                        Case "ParentChild".ToLower
                            collist = cmdtParentChild
                        Case Else
                            Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: In {t.Description} bei {p.Name} ist als Tabelle '{p.Table}' angegeben. Erlaubt ist nur MetaData ider ParentChild.")
                    End Select

                    ' The field must equal a column name ignoring case. For example, field "artnr"
                    ' matches a column named "ArtNr".
                    If Not collist.Contains(p.Field, StringComparer.OrdinalIgnoreCase) Then
                        Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: Das in {t.Description} bei {p.Name} angegebene Feld '{p.Field}' existiert nicht in der Tabelle {p.Table}")
                    End If
                End If
            Next
        Next

        ' Only the synthetic root section is checked for required fields. Parameters read from the
        ' XML sections are marked required but are not checked here.
        For Each p In osd.Parameter
            If p.Required AndAlso String.IsNullOrEmpty(p.Field) Then
                Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: In {osd.Description} bei ist bei {p.Name} kein Feld angegeben. Dies muss angegeben werden.")
            End If
        Next

        ' If Positionsdaten lacks the #position or #menge parameter, the null-conditional yields
        ' Nothing and this throws just as it does for an empty field.
        If String.IsNullOrEmpty(Positionsdaten.GetParameterByName("#position")?.Field) Then Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: In {Positionsdaten.Description} bei ist bei {"#position"} kein Feld angegeben. Dies muss angegeben werden.")
        If String.IsNullOrEmpty(Positionsdaten.GetParameterByName("#menge")?.Field) Then Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: In {Positionsdaten.Description} bei ist bei {"#menge"} kein Feld angegeben. Dies muss angegeben werden.")

        ' Teiledaten must likewise map #lfdnr to a field.
        If String.IsNullOrEmpty(Teiledaten.GetParameterByName("#lfdnr")?.Field) Then Throw New System.ApplicationException($"Fehler in der OSD XML Konfiguration: In {Teiledaten.Description} bei ist bei {"#lfdnr"} kein Feld angegeben. Dies muss angegeben werden.")
    End Sub

    ''' <summary>
    ''' Like the section fields below, this is assigned only in the constructor and is never Nothing
    ''' after construction succeeds.
    ''' </summary>
    Private _Projektdaten As OsdXmlType
    Public ReadOnly Property Projektdaten As OsdXmlType
        Get
            Return _Projektdaten
        End Get
    End Property

    Private _Positionsdaten As OsdXmlType
    Public ReadOnly Property Positionsdaten As OsdXmlType
        Get
            Return _Positionsdaten
        End Get
    End Property

    Private _Teiledaten As OsdXmlType
    Public ReadOnly Property Teiledaten As OsdXmlType
        Get
            Return _Teiledaten
        End Get
    End Property

    Private _Belagsdaten As OsdXmlType
    Public ReadOnly Property Belagsdaten As OsdXmlType
        Get
            Return _Belagsdaten
        End Get
    End Property

    Private _KantenskizzeKantelinks As OsdXmlType
    Public ReadOnly Property KantenskizzeKantelinks As OsdXmlType
        Get
            Return _KantenskizzeKantelinks
        End Get
    End Property

    Private _KantenskizzeKanterechts As OsdXmlType
    Public ReadOnly Property KantenskizzeKanterechts As OsdXmlType
        Get
            Return _KantenskizzeKanterechts
        End Get
    End Property

    Private _KantenskizzeKanteoben As OsdXmlType
    Public ReadOnly Property KantenskizzeKanteoben As OsdXmlType
        Get
            Return _KantenskizzeKanteoben
        End Get
    End Property

    Private _KantenskizzeKanteunten As OsdXmlType
    Public ReadOnly Property KantenskizzeKanteunten As OsdXmlType
        Get
            Return _KantenskizzeKanteunten
        End Get
    End Property

    Private _KantenskizzeKantevorne As OsdXmlType
    Public ReadOnly Property KantenskizzeKantevorne As OsdXmlType
        Get
            Return _KantenskizzeKantevorne
        End Get
    End Property

    Private _KantenskizzeKantehinten As OsdXmlType
    Public ReadOnly Property KantenskizzeKantehinten As OsdXmlType
        Get
            Return _KantenskizzeKantehinten
        End Get
    End Property

    Private _KantenskizzeFurnier As OsdXmlType
    Public ReadOnly Property KantenskizzeFurnier As OsdXmlType
        Get
            Return _KantenskizzeFurnier
        End Get
    End Property

    Private _KantenskizzeRichtung As OsdXmlType
    Public ReadOnly Property KantenskizzeRichtung As OsdXmlType
        Get
            Return _KantenskizzeRichtung
        End Get
    End Property

    Private _FreieFelder As OsdXmlType
    Public ReadOnly Property FreieFelder As OsdXmlType
        Get
            Return _FreieFelder
        End Get
    End Property

    Private _NcDestination As OsdXmlType
    Public ReadOnly Property NcDestination As OsdXmlType
        Get
            Return _NcDestination
        End Get
    End Property

    Private _Arbeitsgaenge As OsdXmlType
    Public ReadOnly Property Arbeitsgaenge As OsdXmlType
        Get
            Return _Arbeitsgaenge
        End Get
    End Property

    Private _Fremdleistung As OsdXmlType
    Public ReadOnly Property Fremdleistung As OsdXmlType
        Get
            Return _Fremdleistung
        End Get
    End Property

    Private _Sollstunden As OsdXmlType
    Public ReadOnly Property Sollstunden As OsdXmlType
        Get
            Return _Sollstunden
        End Get
    End Property

    Private _Endberechnung As OsdXmlType
    Public ReadOnly Property Endberechnung As OsdXmlType
        Get
            Return _Endberechnung
        End Get
    End Property

    Private _Projektinfo As OsdXmlType
    Public ReadOnly Property Projektinfo As OsdXmlType
        Get
            Return _Projektinfo
        End Get
    End Property

    'Helper
    Private Shared Function ReadNodeAttribute(node As XmlElement, attributeName As String, Optional ByVal defaultValue As String = "") As String
        ' GetAttribute returns an empty string for an absent attribute, so absent and empty both
        ' fall back to defaultValue.
        Dim res = defaultValue

        ' The attribute is read twice, once to test its length and once to take its value.
        If node.GetAttribute(attributeName).Length > 0 Then res = node.GetAttribute(attributeName)

        ' This keeps the result equal to defaultValue whenever no non-empty attribute value was
        ' found.
        If res.Length = 0 Then res = defaultValue

        Return res
    End Function
End Class
