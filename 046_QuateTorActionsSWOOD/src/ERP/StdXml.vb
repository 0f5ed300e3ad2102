' Loads an XML configuration whose root element must be DPS with exactly one Standardparameter
' child, and maps its parameter entries onto two fixed catalogues of column descriptors, one for
' the MetaData table and one for ParentChild. The constructor checks the document shape and then
' calls Init, which finds the catalogue property named by each entry through reflection and stores
' the entry's FELD value in it. ReadNode fills an IXmlType from another node, flattening nested
' parameter groups into one list. Before processing, CheckParametersExistsForPre requires each
' checked descriptor to name a table and field, and CheckColumnsExistsForPre confirms those fields
' are columns of the supplied DataTables; both include the list given to SetChecklist.
' MetaDataParentChild then reads and writes a MetaData row and a ParentChild row through these
' descriptors.
Imports QuateTor.Interfaces
Imports System.Xml

Namespace ERP

    Friend Class StdXml
        Implements IStdXml

#Region "prepare"
        ''' <summary>
        ''' Name of the single element expected under DPS. GetParametersToCheck also reports it as
        ''' the location of catalogue descriptors in error messages.
        ''' </summary>
        Private Const CXmlRoot = "Standardparameter"

        ''' <summary>
        ''' Row-type codes exposed through IStdXml. ZeilentypTeiledatenLayer below has no Implements
        ''' clause, so it can be reached only through this class itself.
        ''' </summary>
        Friend ReadOnly Property ZeilentypProjektdaten As String = "PA" Implements IStdXml.ZeilentypProjektdaten
        Friend ReadOnly Property ZeilentypPositionsdaten As String = "P" Implements IStdXml.ZeilentypPositionsdaten
        Friend ReadOnly Property ZeilentypTeiledaten As String = "T" Implements IStdXml.ZeilentypTeiledaten
        Friend ReadOnly Property ZeilentypTeiledatenTraeger As String = "TT" Implements IStdXml.ZeilentypTeiledatenTraeger
        Friend ReadOnly Property ZeilentypTeiledatenLayer As String = "TL"
        Friend ReadOnly Property ZeilentypTeiledatenKante As String = "TK" Implements IStdXml.ZeilentypTeiledatenKante

        ''' <summary>
        ''' Both catalogues are created with empty fields when the object is built. Init changes
        ''' only the Field of the descriptor objects they already hold and never replaces the
        ''' objects.
        ''' </summary>
        Friend ReadOnly Property MetaData As IXmlMetaData = New XmlMetaData Implements IStdXml.MetaData
        Friend ReadOnly Property ParentChild As IXmlParentChild = New XmlParentChild Implements IStdXml.ParentChild

        'alle Parameter die geprüft werden müssen, damit einsprechende Fehler geworfen werden um die Verarbeitung sofort zu stoppen
        Private ReadOnly Property ListParameterToCheck As New List(Of IParameterToCheck)

        ''' <summary>
        ''' Load throws on a missing or malformed file before any of the shape checks below run.
        ''' </summary>
        Public Sub New(ByVal xmlFile As String, Optional ByVal xmlRootNode As String = CXmlRoot)

            Dim xmlDoc = New XmlDocument
            xmlDoc.Load(xmlFile)
            'CXmlRoot='Standardparameter'
            Dim nodeRoot = DirectCast(xmlDoc.SelectSingleNode("DPS"), XmlElement)
            ' SelectSingleNode on the document matches only a root element named DPS, so any other
            ' root name ends in the exception at the bottom.
            If nodeRoot IsNot Nothing Then

                Dim nodeList = nodeRoot.SelectNodes(CXmlRoot)
                ' Exactly one Standardparameter element is accepted. Zero or several throw, so the
                ' mapping never depends on which duplicate happens to come first.
                Select Case nodeList.Count
                    Case 0
                        Throw New ApplicationException($"XML hat das falsche Format: Die XML hat unter dem Knoten DPS kein Knoten {CXmlRoot}")
                    Case 1
                        Dim nodeErpStd = DirectCast(nodeList.Item(0), XmlElement)
                        Init(xmlDoc, nodeRoot, nodeErpStd, xmlRootNode)
                    Case Else
                        Throw New ApplicationException($"XML hat das falsche Format: Die XML hat unter dem Knoten DPS mehr als einen Knoten {CXmlRoot}")
                End Select
                nodeList = Nothing
            Else
                Throw New ApplicationException($"XML hat das falsche Format: Der oberste Knoten heißt nicht DPS")
            End If
        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Init is called from the base constructor. An override in a derived class therefore runs
        ''' before that derived class's own constructor body has set its fields. The xmlDoc,
        ''' nodeRoot and xmlRootNode arguments are not read here.
        ''' </summary>
        Friend Overridable Sub Init(ByVal xmlDoc As XmlDocument, ByVal nodeRoot As XmlElement, ByVal nodeErpStd As XmlElement, ByVal xmlRootNode As String) Implements IStdXml.Init


            'für alle parameter, die für die Standardparameter zuständig sind
            '(sind alle parameter von meta und meta ist NIE  in unterschiedlichen verzweigungen vorhanden. bei parentchild gibt es verzweigungen)
            For Each node As XmlElement In nodeErpStd.SelectNodes("parameter")
                'Der Standard-Weg der Datenbeschaffung für die Standard-Tabellen (MetaData, ParentChild. evtl auch weiter)
                'Für die Werte der Standard-Tabellen Muss ein Name im ="Standardparameter" hinterlegt sein
                'Zu dieser Klasse (ERP) gehören die Standard-Tabellen (MetaData, ParentChild. evtl auch weiter)
                'diese werden den Feldern dieser Klasse zugeordnet, damit Fehlermeldungen gezielt ausgegeben werden können
                'anhand dieser Klassen-Felder wird auch die Auswertung der Standarad-Tabellen per Reflection zugeordnet

                Dim pName = ReadNodeAttribute(node, "NAME")

                ' A missing attribute comes back as an empty string from ReadNodeAttribute, which
                ' the next check treats the same as an absent entry.
                Dim pTable = ReadNodeAttribute(node, "TABELLE")
                Dim pField = ReadNodeAttribute(node, "FELD")

                ' An entry lacking NAME, TABELLE or FELD is skipped without error. The matching
                ' descriptor keeps an empty Field, and CheckParametersExistsForPre reports that
                ' later if the descriptor is required.
                If Not String.IsNullOrEmpty(pName) AndAlso Not String.IsNullOrEmpty(pTable) AndAlso Not String.IsNullOrEmpty(pField) Then

                    ' The table name is compared case-insensitively, and tables other than the two
                    ' catalogues are ignored. For example, TABELLE="metadata" NAME="breite"
                    ' FELD="WIDTH" sets MetaData.Breite.Field to "WIDTH".
                    Select Case pTable.ToLower
                        Case "MetaData".ToLower
                            WriteFieldParameterByPropertyName(MetaData, pName, pField)
                        Case "ParentChild".ToLower
                            WriteFieldParameterByPropertyName(ParentChild, pName, pField)
                    End Select
                End If
            Next

        End Sub

        ''' <summary>
        ''' Replaces any earlier extra checks. The entries are copied into this object's own list,
        ''' so later changes to the caller's list do not affect it, but the entry objects themselves
        ''' are shared.
        ''' </summary>
        Friend Sub SetChecklist(lst As List(Of IParameterToCheck))
            ListParameterToCheck.Clear()
            ListParameterToCheck.AddRange(lst)
        End Sub

#End Region



#Region "Lesen der XML-Typen"
#Region "methods to read data"
        'liest die Nodes für alle wichtigen Typen
        Friend Overridable Sub ReadNode(ByVal typ As IXmlType, ByVal mainNode As XmlElement, ByVal xpath As String) Implements IStdXml.ReadNode
            ' The node whose attributes and parameter children describe the row type.
            Dim node As XmlElement
            ' An empty xpath means mainNode itself describes the type.
            If String.IsNullOrEmpty(xpath) Then
                node = mainNode
            Else
                node = DirectCast(mainNode.SelectSingleNode(xpath), XmlElement)
            End If

            ' A path that finds nothing stops processing, and the message names the xpath that
            ' failed.
            If node Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_XmlFormatMissingNode, xpath))
            ' The xpath is stored so that ParameterToCheck.NodeName can later report where a
            ' faulty parameter was configured.
            typ.Xpath = xpath
            'der code der xml-konfiguration muss zu jeden Zeilentyp passen (PA=.. T=.. TT= ..)
            typ.Name = ReadNodeAttribute(node, "NAME")
            ' Without a NAME attribute, the element's own tag name becomes the type name.
            If String.IsNullOrEmpty(typ.Name) Then
                typ.Name = node.Name
            End If
            Dim zeilentyp = ReadNodeAttribute(node, "ZEILENTYP")
            Dim zeilentypId = ReadNodeAttribute(node, "ZEILENTYPID")
            ' An existing Zeilentyp, such as one set by an XmlType constructor, is kept when the
            ' attribute is absent. ZeilentypId, by contrast, is always overwritten and becomes
            ' empty when the attribute is missing.
            If Not String.IsNullOrEmpty(zeilentyp) Then
                typ.Zeilentyp = zeilentyp
            End If
            typ.ZeilentypId = zeilentypId
            ' Parameters are appended and the list is never cleared. Reading into the same typ
            ' twice duplicates entries, and GetParameterByName then returns the first match.
            ReadNodeParameter(typ, node)
        End Sub
        'liest die Parameter eines bestimmten knotens und sucht auch rekursive (auch die untergeordneten knoten)
        Private Sub ReadNodeParameter(ByVal typ As IXmlType, ByVal node As XmlElement, Optional ByVal nodeName As String = Nothing)

            ' Only direct children named parameter are visited. Deeper levels are reached through
            ' the recursive call.
            For Each subNode As XmlElement In node.SelectNodes("parameter")
                ' A parameter element with its own parameter children is treated as a group and
                ' not as a parameter. Apart from NAME, its attributes are ignored.
                If subNode.SelectNodes("parameter").Count > 0 Then
                    Dim subSubNodeName = ReadNodeAttribute(subNode, "NAME")
                    ' An unnamed group passes on the enclosing group's name. In A > (unnamed) > x,
                    ' the leaf x therefore gets NodeName "A".
                    If String.IsNullOrEmpty(subSubNodeName) Then
                        subSubNodeName = nodeName
                    End If
                    ReadNodeParameter(typ, subNode, subSubNodeName)
                Else
                    ' Leaf parameters are created with Required False, so GetParametersToCheck
                    ' never picks them up. They are checked only when they appear in the list
                    ' given to SetChecklist.
                    Dim para As IXmlParameter = New XmlParameter(ReadNodeAttribute(subNode, "TABELLE"),
                            ReadNodeAttribute(subNode, "FELD"),
                            ReadNodeAttribute(subNode, "STANDARDWERT"),
                            ReadNodeAttribute(subNode, "FORMAT"),
                            ReadNodeAttribute(subNode, "OPTION"),
                            ReadNodeAttribute(subNode, "ZEILENTYP"),
                            ReadNodeAttribute(subNode, "ZEILENTYPID"),
                            False,
                            ReadNodeAttribute(subNode, "NAME")
                            )

                    ' Leaves outside any named group keep the default empty NodeName.
                    If Not String.IsNullOrEmpty(nodeName) Then
                        para.NodeName = nodeName
                    End If
                    typ.Parameter.Add(para)

                End If
            Next
        End Sub

        ''' <summary>
        ''' Searches the runtime type's public properties, not only the interface members. The name
        ''' is matched case-insensitively, and only writable properties are considered. If the
        ''' matched property holds Nothing or a value that is not IXmlParameter, the search stops
        ''' without writing anything; if no property matches, the call also has no effect.
        ''' </summary>
        Private Sub WriteFieldParameterByPropertyName(Of T)(ByVal element As T, ByVal name As String, ByVal value As String)

            For Each prop As Reflection.PropertyInfo In element.GetType.GetProperties()
                If prop.CanWrite Then
                    If prop.Name.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                        Dim para = TryCast(prop.GetValue(element), IXmlParameter)
                        If para Is Nothing Then
                            Exit For
                        Else
                            para.Field = value
                            Exit Sub
                        End If
                    End If
                End If
            Next

        End Sub

#End Region

#Region "methods to check"
        ''' <summary>
        ''' Checks are made in order: an empty Table throws before Field is looked at, because the
        ''' Field message includes the table name. The first failing entry stops processing.
        ''' </summary>
        Public Sub CheckParametersExistsForPre() Implements IStdXml.CheckParametersExistsForPre
            Dim checklist = New List(Of IParameterToCheck)
            checklist.AddRange(GetParametersToCheck(New List(Of Object) From {
                    Me.MetaData,
                    Me.ParentChild
            }))
            checklist.AddRange(ListParameterToCheck)

            ' Each list entry is cast to the concrete ParameterToCheck type, so an entry passed to
            ' SetChecklist that only implements the interface throws InvalidCastException here.
            For Each p As ParameterToCheck In checklist
                If String.IsNullOrEmpty(p.Parameter.Table) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.StdXml_Msg_MissingParameterOrTableEmpty, p.NodeName, p.Parameter.Name))
                End If
                If String.IsNullOrEmpty(p.Parameter.Field) Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.StdXml_Msg_MissingAttributeFieldOrEmpty, p.NodeName, p.Parameter.Name, p.Parameter.Table))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Column names are collected once per call, and each parameter is then tested against the
        ''' list for its table.
        ''' </summary>
        Public Sub CheckColumnsExistsForPre(ByVal dtMetaData As DataTable, ByVal dtParentChild As DataTable) Implements IStdXml.CheckColumnsExistsForPre
            Dim columnsMetaData = (From c As DataColumn In dtMetaData.Columns Select c.ColumnName).ToList
            Dim columnsParentChild = (From c As DataColumn In dtParentChild.Columns Select c.ColumnName).ToList

            Dim checklist = New List(Of IParameterToCheck)
            checklist.AddRange(GetParametersToCheck(New List(Of Object) From {
                    Me.MetaData,
                    Me.ParentChild
            }))
            checklist.AddRange(ListParameterToCheck)

            For Each p As ParameterToCheck In checklist
                ' Entries without a table or field are skipped here, because
                ' CheckParametersExistsForPre is the check that reports them.
                If Not String.IsNullOrEmpty(p.Parameter.Table) AndAlso Not String.IsNullOrEmpty(p.Parameter.Field) Then
                    Dim columns = New List(Of String)
                    ' A table other than the two catalogues leaves columns empty, so any such
                    ' parameter fails the Contains test below and throws. For example, Table
                    ' "Artikel" with any field throws.
                    Select Case p.Parameter.Table.ToLower
                        Case "MetaData".ToLower
                            columns = columnsMetaData
                        Case "ParentChild".ToLower
                            columns = columnsParentChild
                    End Select
                    ' Columns are matched case-insensitively, so Field "breite" finds a column
                    ' named "Breite".
                    If Not columns.Contains(p.Parameter.Field, StringComparer.OrdinalIgnoreCase) Then
                        Throw New ApplicationException(String.Format(My.Resources.Language.StdXml_Msg_InParameterColumnNotExistsInTable, p.NodeName, p.Parameter.Name, p.Parameter.Table, p.Parameter.Field))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads every public property of each object and keeps the values that are IXmlParameter
        ''' with Required True. For example, MetaData.MengeManuell is created with Required False
        ''' and so is skipped. Each kept descriptor is reported under CXmlRoot, because catalogue
        ''' fields come from the Standardparameter node.
        ''' </summary>
        Private Function GetParametersToCheck(ByVal classes As List(Of Object)) As List(Of IParameterToCheck)
            Dim lst = New List(Of IParameterToCheck)
            For Each cls In classes
                For Each prop As Reflection.PropertyInfo In cls.GetType.GetProperties()
                    Dim para = TryCast(prop.GetValue(cls), IXmlParameter)
                    If para IsNot Nothing AndAlso para.Required Then
                        lst.Add(New ParameterToCheck(CXmlRoot, para))
                    End If
                Next
            Next
            Return lst
        End Function

#End Region

#End Region


#Region "Reflextion"

        ''' <summary>
        ''' One configured row type: its name, its row-type code and id, the xpath it was read from,
        ''' and its flattened parameter list as filled by ReadNode.
        ''' </summary>
        Friend Class XmlType
            Implements IXmlType
            Public Sub New()
            End Sub
            Public Sub New(ByVal typname As String)
                Zeilentyp = typname
            End Sub
            ''' <summary>
            ''' Copies the row-type code and id from a parameter's TypeName and TypeId. Passing
            ''' Nothing leaves both unset.
            ''' </summary>
            Public Sub New(ByVal para As IXmlParameter)
                If para IsNot Nothing Then
                    Zeilentyp = para.TypeName
                    ZeilentypId = para.TypeId
                End If
            End Sub

            Public Property Name As String Implements IXmlType.Name
            Public Property Zeilentyp As String Implements IXmlType.Zeilentyp
            Public Property ZeilentypId As String Implements IXmlType.ZeilentypId
            Friend Property Xpath As String Implements IXmlType.Xpath
            Public ReadOnly Property Parameter As New List(Of IXmlParameter) Implements IXmlType.Parameter

            ''' <summary>
            ''' Returns the first parameter whose name matches case-insensitively, or Nothing when
            ''' no parameter matches.
            ''' </summary>
            Public Function GetParameterByName(name As String) As IXmlParameter Implements IXmlType.GetParameterByName
                Return (From item In Parameter
                        Where item.Name.Equals(name, StringComparison.OrdinalIgnoreCase)
                       ).FirstOrDefault()

            End Function
        End Class

        ''' <summary>
        ''' Describes where one value lives: a table, a column (Field), an optional default, format
        ''' and options, the row type it belongs to, and whether the pre-checks must verify it.
        ''' </summary>
        Friend Class XmlParameter
            Implements IXmlParameter
            ' parameter, die nur für Standardparameter benötigt werden, es ist keine Excel-Spalte hierfür vorgesehen
            Public Sub New(ByVal table As String, ByVal required As Boolean, <Runtime.CompilerServices.CallerMemberName> Optional ByVal propertyName As String = "")
                ' With CallerMemberName, an omitted name becomes the calling member's name. The
                ' catalogues always pass the name explicitly.
                Name = propertyName
                Me.Table = table
                ' The column stays empty until Init copies a FELD value into it from the
                ' configuration.
                Me.Field = ""
                Me.Required = required
            End Sub
            ''' <summary>
            ''' Full constructor used by ReadNodeParameter. Every value comes from an attribute, and
            ''' missing attributes arrive as empty strings.
            ''' </summary>
            Public Sub New(table As String,
                           field As String,
                           defaultvalue As String,
                           format As String,
                           options As String,
                           typeName As String,
                           typeId As String,
                           ByVal required As Boolean,
                           propertyName As String
                           )
                Name = propertyName
                Me.Table = table
                Me.Field = field
                Me.Defaultvalue = defaultvalue
                Me.Format = format
                Me.Options = options
                Me.TypeName = typeName
                Me.TypeId = typeId
                Me.Required = required
            End Sub

            Public Property Name As String = String.Empty Implements IXmlParameter.Name
            Public Property Table As String = String.Empty Implements IXmlParameter.Table
            Public Property Field As String = String.Empty Implements IXmlParameter.Field
            Public Property Required As Boolean = True Implements IXmlParameter.Required
            Public Property Defaultvalue As String = String.Empty Implements IXmlParameter.Defaultvalue
            Public Property Format As String = String.Empty Implements IXmlParameter.Format
            Public Property Options As String = String.Empty Implements IXmlParameter.Options
            Public Property TypeName As String = String.Empty Implements IXmlParameter.TypeName
            Public Property TypeId As String = String.Empty Implements IXmlParameter.TypeId
            Public Property NodeName As String = String.Empty Implements IXmlParameter.NodeName
        End Class

        ''' <summary>
        ''' Catalogue of MetaData columns. Init maps a configuration entry to a descriptor by
        ''' property name, not by the descriptor's Name. The Required flag passed to each
        ''' constructor decides whether the pre-checks verify that descriptor.
        ''' </summary>
        Friend Class XmlMetaData
            Implements IXmlMetaData

            Private Const CTable = "MetaData"

            ''' <summary>
            ''' Descriptors created with False below are left out of CheckParametersExistsForPre and
            ''' CheckColumnsExistsForPre and may remain unconfigured.
            ''' </summary>
            Public Sub New()

                Me.Dateiname = New XmlParameter(CTable, True, "Dateiname")
                Me.Konfiguration = New XmlParameter(CTable, True, "Konfiguration")

                Me.Zuschnittselement = New XmlParameter(CTable, True, "Zuschnittselement")

                Me.DateitypSwx = New XmlParameter(CTable, True, "DateitypSwx")
                Me.Stuecklistentyp = New XmlParameter(CTable, True, "Stuecklistentyp")
                Me.Stuecklistenexplorer = New XmlParameter(CTable, True, "Stuecklistenexplorer")

                Me.MengeManuell = New XmlParameter(CTable, False, "MengeManuell")

                Me.PANummer = New XmlParameter(CTable, True, "PANummer")
                Me.PNummer = New XmlParameter(CTable, True, "PNummer")


                Me.BMenge = New XmlParameter(CTable, True, "BMenge")
                Me.BMengeVon = New XmlParameter(CTable, True, "BMengeVon")

                Me.Tiefe = New XmlParameter(CTable, True, "Tiefe")
                Me.Breite = New XmlParameter(CTable, True, "Breite")
                Me.Hoehe = New XmlParameter(CTable, True, "Hoehe")

                Me.Laenge = New XmlParameter(CTable, True, "Laenge")
                Me.Dicke = New XmlParameter(CTable, True, "Dicke")

                Me.BreiteLaenge = New XmlParameter(CTable, True, "BreiteLaenge")
                Me.TiefeBreite = New XmlParameter(CTable, True, "TiefeBreite")
                Me.HoeheDicke = New XmlParameter(CTable, True, "HoeheDicke")

                Me.KantenVorBelag = New XmlParameter(CTable, True, "KantenVorBelag")

                Me.KantenEckeVL = New XmlParameter(CTable, True, "KantenEckeVL")
                Me.KantenEckeVR = New XmlParameter(CTable, True, "KantenEckeVR")
                Me.KantenEckeHL = New XmlParameter(CTable, True, "KantenEckeHL")
                Me.KantenEckeHR = New XmlParameter(CTable, True, "KantenEckeHR")

                Me.Beschreibung = New XmlParameter(CTable, True, "Beschreibung")

                Me.Artikelnummer = New XmlParameter(CTable, True, "Artikelnummer")
                ' Zeilentyp and ZeilentypId are optional here but required in the ParentChild
                ' catalogue.
                Me.Zeilentyp = New XmlParameter(CTable, False, "Zeilentyp")

                Me.ZeilentypId = New XmlParameter(CTable, False, "ZeilentypId")

                Me.Artikel = New XmlParameter(CTable, False, "Artikel")

                Me.FertigLaenge = New XmlParameter(CTable, True, "FertigLaenge")
                Me.FertigBreite = New XmlParameter(CTable, True, "FertigBreite")
                Me.FertigDicke = New XmlParameter(CTable, True, "FertigDicke")

                Me.Reihenfolge = New XmlParameter(CTable, False, "Reihenfolge")

                Me.KantenbearbeitungAnfang = New XmlParameter(CTable, False, "KantenbearbeitungAnfang")
                Me.KantenbearbeitungEnde = New XmlParameter(CTable, False, "KantenbearbeitungEnde")
                Me.KantenbearbeitungOben = New XmlParameter(CTable, False, "KantenbearbeitungOben")
                Me.KantenbearbeitungUnten = New XmlParameter(CTable, False, "KantenbearbeitungUnten")
                Me.Kantenreferenz = New XmlParameter(CTable, False, "Kantenreferenz")
                Me.Maserung = New XmlParameter(CTable, False, "Maserung")
                Me.Faserrichtung = New XmlParameter(CTable, False, "Faserrichtung")

            End Sub

            Public Property Dateiname As IXmlParameter Implements IXmlMetaData.Dateiname
            Public Property Konfiguration As IXmlParameter Implements IXmlMetaData.Konfiguration
            Public Property Zuschnittselement As IXmlParameter Implements IXmlMetaData.Zuschnittselement
            Public Property DateitypSwx As IXmlParameter Implements IXmlMetaData.DateitypSwx
            Public Property Stuecklistentyp As IXmlParameter Implements IXmlMetaData.Stuecklistentyp
            Public Property Stuecklistenexplorer As IXmlParameter Implements IXmlMetaData.Stuecklistenexplorer
            Public Property MengeManuell As IXmlParameter Implements IXmlMetaData.MengeManuell
            Public Property PANummer As IXmlParameter Implements IXmlMetaData.PANummer
            Public Property PNummer As IXmlParameter Implements IXmlMetaData.PNummer
            Public Property BMenge As IXmlParameter Implements IXmlMetaData.BMenge
            Public Property BMengeVon As IXmlParameter Implements IXmlMetaData.BMengeVon
            Public Property Tiefe As IXmlParameter Implements IXmlMetaData.Tiefe
            Public Property Breite As IXmlParameter Implements IXmlMetaData.Breite
            Public Property Hoehe As IXmlParameter Implements IXmlMetaData.Hoehe
            Public Property Laenge As IXmlParameter Implements IXmlMetaData.Laenge
            Public Property Dicke As IXmlParameter Implements IXmlMetaData.Dicke
            Public Property BreiteLaenge As IXmlParameter Implements IXmlMetaData.BreiteLaenge
            Public Property TiefeBreite As IXmlParameter Implements IXmlMetaData.TiefeBreite
            Public Property HoeheDicke As IXmlParameter Implements IXmlMetaData.HoeheDicke
            Public Property KantenVorBelag As IXmlParameter Implements IXmlMetaData.KantenVorBelag
            Public Property KantenEckeVL As IXmlParameter Implements IXmlMetaData.KantenEckeVL
            Public Property KantenEckeVR As IXmlParameter Implements IXmlMetaData.KantenEckeVR
            Public Property KantenEckeHL As IXmlParameter Implements IXmlMetaData.KantenEckeHL
            Public Property KantenEckeHR As IXmlParameter Implements IXmlMetaData.KantenEckeHR
            Public Property Beschreibung As IXmlParameter Implements IXmlMetaData.Beschreibung
            Public Property Artikelnummer As IXmlParameter Implements IXmlMetaData.Artikelnummer
            Public Property Zeilentyp As IXmlParameter Implements IXmlMetaData.Zeilentyp
            Public Property ZeilentypId As IXmlParameter Implements IXmlMetaData.ZeilentypId
            Public Property Artikel As IXmlParameter Implements IXmlMetaData.Artikel
            Public Property FertigLaenge As IXmlParameter Implements IXmlMetaData.FertigLaenge
            Public Property FertigBreite As IXmlParameter Implements IXmlMetaData.FertigBreite
            Public Property FertigDicke As IXmlParameter Implements IXmlMetaData.FertigDicke
            Public Property Reihenfolge As IXmlParameter Implements IXmlMetaData.Reihenfolge
            Public Property KantenbearbeitungAnfang As IXmlParameter Implements IXmlMetaData.KantenbearbeitungAnfang
            Public Property KantenbearbeitungEnde As IXmlParameter Implements IXmlMetaData.KantenbearbeitungEnde
            Public Property KantenbearbeitungOben As IXmlParameter Implements IXmlMetaData.KantenbearbeitungOben
            Public Property KantenbearbeitungUnten As IXmlParameter Implements IXmlMetaData.KantenbearbeitungUnten
            Public Property Kantenreferenz As IXmlParameter Implements IXmlMetaData.Kantenreferenz
            Public Property Maserung As IXmlParameter Implements IXmlMetaData.Maserung
            Public Property Faserrichtung As IXmlParameter Implements IXmlMetaData.Faserrichtung
        End Class

        ''' <summary>
        ''' Catalogue of ParentChild columns, filled by Init and checked in the same way as
        ''' XmlMetaData.
        ''' </summary>
        Friend Class XmlParentChild
            Implements IXmlParentChild
            Private Const CTable = "ParentChild"


            Public Sub New()
                Me.Dateiname = New XmlParameter(CTable, True, "Dateiname")
                Me.Konfiguration = New XmlParameter(CTable, True, "Konfiguration")
                Me.Zuschnittselement = New XmlParameter(CTable, True, "Zuschnittselement")


                Me.Position = New XmlParameter(CTable, True, "Position")

                Me.Menge = New XmlParameter(CTable, True, "Menge")


                ' Required in this table, unlike the Zeilentyp descriptor of XmlMetaData.
                Me.Zeilentyp = New XmlParameter(CTable, True, "Zeilentyp")

                Me.PositionAusgabe = New XmlParameter(CTable, True, "PositionAusgabe")
                Me.PositionPosNr = New XmlParameter(CTable, True, "PositionPosNr")
                Me.PositionLfdNr = New XmlParameter(CTable, True, "PositionLfdNr")

                Me.MengeAusgabe = New XmlParameter(CTable, True, "MengeAusgabe")

                Me.TeilzeileNeu = New XmlParameter(CTable, True, "TeilzeileNeu")
                Me.GesamtMenge = New XmlParameter(CTable, True, "GesamtMenge")
                Me.Menge2teEbene = New XmlParameter(CTable, False, "Menge2teEbene")
                ' This descriptor's Name differs from its property name. Init still finds it
                ' through the property name Menge3teEbene, while check messages show the
                ' descriptor's Name.
                Me.Menge3teEbene = New XmlParameter(CTable, False, "Menge3teEbeneMenge")

            End Sub

            Public Property Dateiname As IXmlParameter Implements IXmlParentChild.Dateiname
            Public Property Konfiguration As IXmlParameter Implements IXmlParentChild.Konfiguration
            Public Property Zuschnittselement As IXmlParameter Implements IXmlParentChild.Zuschnittselement
            Public Property Position As IXmlParameter Implements IXmlParentChild.Position
            Public Property Menge As IXmlParameter Implements IXmlParentChild.Menge
            Public Property Zeilentyp As IXmlParameter Implements IXmlParentChild.Zeilentyp
            Public Property PositionAusgabe As IXmlParameter Implements IXmlParentChild.PositionAusgabe
            Public Property PositionPosNr As IXmlParameter Implements IXmlParentChild.PositionPosNr
            Public Property PositionLfdNr As IXmlParameter Implements IXmlParentChild.PositionLfdNr
            Public Property MengeAusgabe As IXmlParameter Implements IXmlParentChild.MengeAusgabe
            Public Property TeilzeileNeu As IXmlParameter Implements IXmlParentChild.TeilzeileNeu
            Public Property GesamtMenge As IXmlParameter Implements IXmlParentChild.GesamtMenge
            Public Property Menge2teEbene As IXmlParameter Implements IXmlParentChild.Menge2teEbene
            Public Property Menge3teEbene As IXmlParameter Implements IXmlParentChild.Menge3teEbene
        End Class

        ''' <summary>
        ''' Pairs a parameter with a location for the pre-check error messages.
        ''' </summary>
        Friend Class ParameterToCheck
            Implements IParameterToCheck
            Public Sub New(ByVal mainNode As String, ByVal type As XmlType, ByVal parameterName As String)
                _mainNode = mainNode
                _type = type
                _Parameter = type.GetParameterByName(parameterName)
                If Parameter Is Nothing Then
                    _Parameter = New StdXml.XmlParameter("", True, parameterName)
                End If
                ' Also marks a parameter found in the type as required, which changes the same
                ' object held in that type's Parameter list.
                Parameter.Required = True
            End Sub

            ''' <summary>
            ''' Used for catalogue descriptors. With no type attached, NodeName is simply mainNode.
            ''' </summary>
            Public Sub New(mainNode As String, para As IXmlParameter)
                _mainNode = mainNode
                _type = Nothing
                _Parameter = para
            End Sub
            Private ReadOnly _type As XmlType
            Private ReadOnly _mainNode As String
            Public ReadOnly Property NodeName As String Implements IParameterToCheck.NodeName
                Get
                    ' For example, mainNode "Standardparameter" and Xpath "Teile" give
                    ' "Standardparameter/Teile". Without a type, mainNode is returned as it
                    ' stands.
                    If Not String.IsNullOrEmpty(_mainNode) AndAlso _type IsNot Nothing Then
                        Return $"{_mainNode}/{_type.Xpath}"
                    ElseIf _type IsNot Nothing Then
                        Return _type.Xpath
                    Else
                        Return _mainNode
                    End If
                End Get
            End Property
            Public ReadOnly Property Parameter As IXmlParameter Implements IParameterToCheck.Parameter

        End Class


#End Region


        ''' <summary>
        ''' Joins one MetaData row with one ParentChild row so that values can be read and written
        ''' through IXmlParameter descriptors without knowing which table holds them.
        ''' </summary>
        Public Class MetaDataParentChild

            Public ReadOnly Property md As DataRow = Nothing
            Public ReadOnly Property pc As DataRow = Nothing

            Public Sub New(ByVal md As DataRow, ByVal pc As DataRow)
                Me._md = md
                Me._pc = pc
            End Sub

            Public ReadOnly Property DpsGuid As String
                Get
                    ' Reads the DPSGUID column directly. A missing md row or a missing column
                    ' throws, unlike the default property below.
                    Return md("DPSGUID").ToString
                End Get
            End Property

            Public ReadOnly Property DpsGuidParent As String
                Get
                    Return pc("DPSGUIDParent").ToString
                End Get
            End Property

            Public ReadOnly Property DpsGuidChild As String
                Get
                    Return pc("DPSGUIDChild").ToString
                End Get
            End Property

            ''' <summary>
            ''' The descriptor's Table decides which row is used: "metadata" uses md and
            ''' "parentchild" uses pc, compared case-insensitively. Any other table, or a Nothing
            ''' descriptor, gives defaultvalue.
            ''' </summary>
            Default Public Property Data(ByVal para As IXmlParameter, Optional defaultvalue As String = "") As String
                Get
                    If para IsNot Nothing Then
                        Dim row As DataRow = Nothing
                        Select Case para.Table.ToLower
                            Case "metadata"
                                row = md
                            Case "parentchild"
                                row = pc
                        End Select
                        If row IsNot Nothing Then
                            Try
                                ' A DBNull cell turns into an empty string and so returns
                                ' defaultvalue. A missing column throws, is caught, and also falls
                                ' through to defaultvalue.
                                Dim ret = row(para.Field).ToString
                                If String.IsNullOrEmpty(ret) Then
                                    Return defaultvalue
                                Else
                                    Return ret
                                End If
                            Catch
                            End Try

                        End If
                    End If
                    Return defaultvalue
                End Get
                Set(value As String)
                    ' A write with a Nothing descriptor or an unknown table changes nothing.
                    If para IsNot Nothing Then
                        Dim row As DataRow = Nothing
                        Select Case para.Table.ToLower
                            Case "metadata"
                                row = md
                            Case "parentchild"
                                row = pc
                        End Select
                        If row IsNot Nothing Then
                            Try
                                ' Errors such as an unknown column or a value the column cannot
                                ' take are swallowed, and the row keeps its previous value.
                                row(para.Field) = value
                            Catch
                            End Try

                        End If
                    End If
                End Set
            End Property

        End Class

        ''' <summary>
        ''' GetAttribute returns an empty string for a missing attribute, so a missing attribute and
        ''' an empty one both produce defaultValue.
        ''' </summary>
        Friend Shared Function ReadNodeAttribute(ByVal node As XmlElement, ByVal attributeName As String, Optional ByVal defaultValue As String = "") As String
            Dim s = defaultValue
            If node.GetAttribute(attributeName).Length > 0 Then
                s = node.GetAttribute(attributeName)
            End If
            If s.Length = 0 Then
                s = defaultValue
            End If
            Return s
        End Function

    End Class

End Namespace
