' Loads an ERP export configuration from an XML file and checks it against the columns of two data
' tables. The constructor reads the attributes of the ERP-STD root element into MetaData and
' ParentChild; these attributes map ERP fields to column names. It also turns the Projekt,
' Position and Teil child elements into lists of name/table/field parameters. CheckColumnsExists
' must run after construction, with the metadata table and the parent-child table. It merges those
' three lists with a list built from the root attributes, and throws an ApplicationException at
' the first table name, missing column or required mapping that does not fit.
Imports System.Data
Imports System.Linq
Imports System.Xml

Friend Class ErpXml

    ''' <summary>
    ''' Serves both as the XPath used to find the root element and as the Description of the
    ''' parameter group built from the root attributes.
    ''' </summary>
    Private Const CRootNode As String = "ERP-STD"
    ''' <summary>
    ''' One configured group of parameters, such as Projekt. TypeName holds the short code given by
    ''' the constructor, and Description holds the XML element name, which is what error messages
    ''' show.
    ''' </summary>
    Friend Class ErpXmlType
        Friend Sub New(typename As String, description As String)
            _TypeName = typename
            _Description = description
        End Sub

        Private ReadOnly _TypeName As String
        Friend ReadOnly Property TypeName As String
            Get
                Return _TypeName
            End Get
        End Property

        Private ReadOnly _Description As String
        Friend ReadOnly Property Description As String
            Get
                Return _Description
            End Get
        End Property

        ''' <summary>
        ''' Filled by ReadNode in document order; duplicate names are kept.
        ''' </summary>
        Private ReadOnly _Parameter As New List(Of ErpXmlParameter)
        Friend ReadOnly Property Parameter As List(Of ErpXmlParameter)
            Get
                Return _Parameter
            End Get
        End Property

        ''' <summary>
        ''' Case-insensitive lookup that returns the first parameter with that name, or Nothing when
        ''' none matches or the list is empty.
        ''' </summary>
        Friend Function GetParameterByName(name As String) As ErpXmlParameter
            Return Parameter.
                Where(Function(item) item.Name.Equals(name, StringComparison.OrdinalIgnoreCase)).
                FirstOrDefault()
        End Function
    End Class

    ''' <summary>
    ''' Each property holds the column name of the metadata table that an ERP field maps to. A
    ''' property stays "" when its root attribute is missing.
    ''' </summary>
    Friend Class ErpXmlMetaData
        Friend Property Dateiname As String = ""
        Friend Property Konfiguration As String = ""
        Friend Property DateitypSwx As String = ""
        Friend Property Stuecklistentyp As String = ""
        Friend Property PNummer As String = ""
        Friend Property BMenge As String = ""
        Friend Property BMengeVon As String = ""
        Friend Property Datum As String = ""
    End Class

    ''' <summary>
    ''' Same idea as ErpXmlMetaData, but the column names belong to the parent-child table;
    ''' DATEINAME and KONFIGURATION are read from the same root attributes for both classes.
    ''' </summary>
    Friend Class ErpXmlParentChild
        Friend Property Dateiname As String = ""
        Friend Property Konfiguration As String = ""
        Friend Property Position As String = ""
        Friend Property PositionAusgabe As String = ""
        Friend Property PositionPosNr As String = ""
        Friend Property PositionLfdNr As String = ""
        Friend Property Menge As String = ""
        Friend Property MengeAusgabe As String = ""
        Friend Property Zeilentyp As String = ""
    End Class

    ''' <summary>
    ''' Field is a column name in the table named by Table; Required only matters for the
    ''' root-attribute group checked in CheckColumnsExists.
    ''' </summary>
    Friend Class ErpXmlParameter
        Friend Sub New(name As String, table As String, field As String)
            Me.Name = name
            Me.Table = table
            Me.Field = field
            Me.Required = True
        End Sub

        Friend Sub New(name As String, table As String, field As String, required As Boolean)
            Me.Name = name
            Me.Table = table
            Me.Field = field
            Me.Required = required
        End Sub

        Friend Property Name As String
        Friend Property Table As String
        Friend Property Field As String
        Friend Property Required As Boolean
    End Class

    ''' <summary>
    ''' The property is read-only, but the object it returns is mutable; the constructor fills it in
    ''' place.
    ''' </summary>
    Private ReadOnly _MetaData As New ErpXmlMetaData
    Friend ReadOnly Property MetaData As ErpXmlMetaData
        Get
            Return _MetaData
        End Get
    End Property

    Private ReadOnly _ParentChild As New ErpXmlParentChild
    Friend ReadOnly Property ParentChild As ErpXmlParentChild
        Get
            Return _ParentChild
        End Get
    End Property

    ''' <summary>
    ''' For example, a Teil element holding one parameter/parameter child with NAME="X"
    ''' TABELLE="MetaData" FELD="Y" yields TypeName "T", Description "Teil" and a single parameter
    ''' that is marked required.
    ''' </summary>
    Private Function ReadNode(node As XmlElement, typename As String) As ErpXmlType
        Dim erpXmlType As New ErpXmlType(typename, node.Name)

        ' Only grandchildren named parameter under a child named parameter are read. Missing
        ' attributes become "", which the column check later skips.
        For Each xmlDataNode As XmlElement In node.SelectNodes("parameter/parameter")
            Dim erpXmlParameter As New ErpXmlParameter(
                ReadNodeAttribute(xmlDataNode, "NAME"),
                ReadNodeAttribute(xmlDataNode, "TABELLE"),
                ReadNodeAttribute(xmlDataNode, "FELD"))

            erpXmlType.Parameter.Add(erpXmlParameter)
        Next

        Return erpXmlType
    End Function

    ''' <summary>
    ''' Must be called after the constructor, because it reads the parsed groups and the
    ''' root-attribute mappings. It checks table names and columns for every group first, and
    ''' required root mappings only after that.
    ''' </summary>
    Friend Sub CheckColumnsExists(dtMetaData As DataTable, dtParentChild As DataTable)
        Dim allTypes As New List(Of ErpXmlType)
        allTypes.AddRange(New List(Of ErpXmlType) From {Projektdaten, Positionsdaten, Teiledaten})

        ' Die Konfiguration der Metadaten etc. ebenfalls mit aufnehmen
        Dim erpXmlType As New ErpXmlType("ERP", CRootNode)

        ' Required is set explicitly here. The root mappings are the only parameters whose
        ' Required flag is ever checked.
        erpXmlType.Parameter.Add(New ErpXmlParameter("DATEINAME", "MetaData", MetaData.Dateiname, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("KONFIGURATION", "MetaData", MetaData.Konfiguration, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("DATEITYPSWX", "MetaData", MetaData.DateitypSwx, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("STUECKLISTENTYP", "MetaData", MetaData.Stuecklistentyp, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("PNUMMER", "MetaData", MetaData.PNummer, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("BMENGE", "MetaData", MetaData.BMenge, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("BMENGEVON", "MetaData", MetaData.BMengeVon, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("DATUM", "MetaData", MetaData.Datum, True))

        erpXmlType.Parameter.Add(New ErpXmlParameter("DATEINAME", "ParentChild", ParentChild.Dateiname, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("KONFIGURATION", "ParentChild", ParentChild.Konfiguration, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("POSITION", "ParentChild", ParentChild.Position, True))
        ' Output position, position number, serial number and output quantity may be left unmapped
        ' without error.
        erpXmlType.Parameter.Add(New ErpXmlParameter("POSITIONAUSGABE", "ParentChild", ParentChild.PositionAusgabe, False))
        erpXmlType.Parameter.Add(New ErpXmlParameter("POSITIONPOSNR", "ParentChild", ParentChild.PositionPosNr, False))
        erpXmlType.Parameter.Add(New ErpXmlParameter("POSITIONLFDNR", "ParentChild", ParentChild.PositionLfdNr, False))
        erpXmlType.Parameter.Add(New ErpXmlParameter("MENGE", "ParentChild", ParentChild.Menge, True))
        erpXmlType.Parameter.Add(New ErpXmlParameter("MENGEAUSGABE", "ParentChild", ParentChild.MengeAusgabe, False))
        erpXmlType.Parameter.Add(New ErpXmlParameter("ZEILENTYP", "ParentChild", ParentChild.Zeilentyp, True))

        allTypes.Add(erpXmlType)

        ' Spaltennamen aller Tabellen ermitteln
        Dim dtMetaDataColumnNames = dtMetaData.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
        Dim dtParentChildColumnNames = dtParentChild.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList

        ' A parameter with an empty Table or Field is skipped here, so an unmapped root attribute
        ' passes this loop and is caught, if required, by the loop below.
        For Each xmlType In allTypes
            For Each erpParameter In xmlType.Parameter
                If Not String.IsNullOrEmpty(erpParameter.Table) AndAlso
                        Not String.IsNullOrEmpty(erpParameter.Field) Then
                    ' Check auf Tabelle und Feld
                    Dim columnNames As List(Of String) = Nothing
                    ' Table names compare case-insensitively: "metadata" and "METADATA" both pick
                    ' the metadata columns, and any other name aborts with an error.
                    Select Case erpParameter.Table.ToLower
                        Case "MetaData".ToLower
                            columnNames = dtMetaDataColumnNames
                        Case "ParentChild".ToLower
                            columnNames = dtParentChildColumnNames
                        Case Else
                            Throw New ApplicationException(
                                String.Format(
                                    "Fehler in der ERP XML Konfiguration: In {0} bei {1} ist als Tabelle '{2}' angegeben. " &
                                    "Erlaubt ist nur MetaData oder ParentChild.",
                                        xmlType.Description, erpParameter.Name, erpParameter.Table))
                    End Select

                    ' Column names also compare case-insensitively. For example, MENGE="Anzahl"
                    ' passes when the parent-child table has a column "anzahl", and throws when it
                    ' has none.
                    If Not columnNames.Contains(erpParameter.Field, StringComparer.OrdinalIgnoreCase) Then
                        ' Feld nicht in der Tabelle enthalten
                        Throw New ApplicationException(
                            String.Format(
                                "Fehler in der ERP XML Konfiguration: Das in {0} bei {1} angegebene Feld '{2}' " &
                                "existiert nicht in der Tabelle {3}",
                                    xmlType.Description, erpParameter.Name, erpParameter.Field, erpParameter.Table))
                    End If
                End If
            Next
        Next

        ' Check ERP Pflichtfelder
        For Each erpParameter In erpXmlType.Parameter
            ' With MENGE missing from the root element, ParentChild.Menge is "". The first loop
            ' skips it, and this check then throws because MENGE is marked required.
            If erpParameter.Required AndAlso
                    String.IsNullOrEmpty(erpParameter.Field) Then
                Throw New ApplicationException(
                    String.Format(
                        "Fehler in der ERP XML Konfiguration: In {0} ist bei {1} kein Feld angegeben. Dies muss angegeben werden.",
                        erpXmlType.Description, erpParameter.Name))
            End If
        Next

    End Sub

    ''' <summary>
    ''' The three groups are assigned only in the constructor. A section absent from the file still
    ''' yields a group with an empty parameter list, never Nothing.
    ''' </summary>
    Private ReadOnly _Projektdaten As ErpXmlType
    Friend ReadOnly Property Projektdaten As ErpXmlType
        Get
            Return _Projektdaten
        End Get
    End Property

    Private ReadOnly _Positionsdaten As ErpXmlType
    Friend ReadOnly Property Positionsdaten As ErpXmlType
        Get
            Return _Positionsdaten
        End Get
    End Property

    Private ReadOnly _Teiledaten As ErpXmlType
    Friend ReadOnly Property Teiledaten As ErpXmlType
        Get
            Return _Teiledaten
        End Get
    End Property

    ''' <summary>
    ''' GetAttribute returns "" for an absent attribute, so an absent attribute and an empty
    ''' attribute both produce defaultValue.
    ''' </summary>
    Private Shared Function ReadNodeAttribute(
            node As XmlElement, attributeName As String, Optional defaultValue As String = "") As String
        Dim val As String = defaultValue

        If (node.GetAttribute(attributeName).Length > 0) Then
            val = node.GetAttribute(attributeName)
        End If

        If val.Length = 0 Then val = defaultValue

        Return val
    End Function

    ''' <summary>
    ''' Loading throws if the file cannot be read or is not well-formed XML, before any of the
    ''' checks below.
    ''' </summary>
    Friend Sub New(xmlFile As String)
        '*** Beziehung Bauteil <-> Unterbaugruppe
        ' XML-Konfiguration laden
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(xmlFile)

        Dim xmlNodes As XmlNodeList
        Dim xmlDocumentNode As XmlElement
        ' Selecting from the document node matches only a root element named ERP-STD; any other
        ' root leads to the format exception.
        xmlNodes = xmlDoc.SelectNodes(CRootNode)

        If xmlNodes.Count > 0 Then
            xmlDocumentNode = xmlNodes.Item(0)
        Else
            Throw New ApplicationException("XML hat das falsche Format")
        End If

        xmlNodes = Nothing

        ' Every value is a column name taken from a root attribute, or "" when the attribute is
        ' missing; nothing is checked against the tables here.
        With MetaData
            .Dateiname = ReadNodeAttribute(xmlDocumentNode, "DATEINAME")
            .Konfiguration = ReadNodeAttribute(xmlDocumentNode, "KONFIGURATION")
            .DateitypSwx = ReadNodeAttribute(xmlDocumentNode, "DATEITYPSWX")
            .Stuecklistentyp = ReadNodeAttribute(xmlDocumentNode, "STUECKLISTENTYP")
            .PNummer = ReadNodeAttribute(xmlDocumentNode, "PNUMMER")
            .BMenge = ReadNodeAttribute(xmlDocumentNode, "BMENGE")
            .BMengeVon = ReadNodeAttribute(xmlDocumentNode, "BMENGEVON")
            .Datum = ReadNodeAttribute(xmlDocumentNode, "DATUM")
        End With

        With ParentChild
            .Dateiname = ReadNodeAttribute(xmlDocumentNode, "DATEINAME")
            .Konfiguration = ReadNodeAttribute(xmlDocumentNode, "KONFIGURATION")
            .Position = ReadNodeAttribute(xmlDocumentNode, "POSITION")
            .PositionAusgabe = ReadNodeAttribute(xmlDocumentNode, "POSITIONAUSGABE")
            .PositionPosNr = ReadNodeAttribute(xmlDocumentNode, "POSITIONPOSNR")
            .PositionLfdNr = ReadNodeAttribute(xmlDocumentNode, "POSITIONLFDNR")
            .Menge = ReadNodeAttribute(xmlDocumentNode, "MENGE")
            .MengeAusgabe = ReadNodeAttribute(xmlDocumentNode, "MENGEAUSGABE")
            .Zeilentyp = ReadNodeAttribute(xmlDocumentNode, "ZEILENTYP")
        End With

        ' When a section is absent, a detached empty element stands in, so ReadNode still runs and
        ' returns a group with no parameters.
        _Projektdaten = ReadNode(If(CType(xmlDocumentNode.SelectSingleNode("Projekt"), XmlElement), xmlDoc.CreateElement("Projekt")), "PJ")
        _Positionsdaten = ReadNode(If(CType(xmlDocumentNode.SelectSingleNode("Position"), XmlElement), xmlDoc.CreateElement("Position")), "P")
        _Teiledaten = ReadNode(If(CType(xmlDocumentNode.SelectSingleNode("Teil"), XmlElement), xmlDoc.CreateElement("Teil")), "T")
    End Sub

End Class
