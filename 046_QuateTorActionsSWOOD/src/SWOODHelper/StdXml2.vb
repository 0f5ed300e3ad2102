' Loads a DPS XML configuration and turns it into lookup objects that map logical field names to
' columns of two data tables, then reads values from pairs of table rows. The constructors check
' the file's structure, read settings from the chosen output node and the links under SWOODHelper,
' and only then build the preprocessor, document and additional-line link groups, which look up
' their links by name through TableLink. MetaDataParentChild2 wraps one metadata row and one
' parent-child row. Its Data indexer and GetValue overloads use a link's table and field to pick a
' row and column, moving to the parent or to child rows through GUIDs in a shared row list when
' needed. Parameter values may contain %Name% placeholders resolved through these links, and a
' leading "=" formula evaluated by SpreadsheetGear; Sort orders rows by a link value with number
' runs zero-padded.
Imports System.Xml

Namespace SWOODHelper
Partial Friend MustInherit Class StdXml2
    Implements IStdXml2


    ''' <summary>
    ''' Loads the file and requires a root DPS element holding exactly one output node of the given
    ''' element name whose NAME attribute equals outputNodeName, plus exactly one SWOODHelper
    ''' element; any other shape raises ApplicationException. The order is fixed: Init and
    ''' ReadSettings work on the output node first, then ReadTableLink fills the link list, and only
    ''' after that are the three link groups built. Their constructors look up every link by name
    ''' and would get Nothing from an empty list.
    ''' </summary>
    Sub New(xmlFile As String, outputNodeTypeName As String, outputNodeName As String)
        Dim doc As New XmlDocument()
        doc.Load(xmlFile)

        ' SelectSingleNode on the document itself matches only a root element named DPS, so a file
        ' whose root has another name ends in the final Else.
        Dim nodeDPS As XmlElement = doc.SelectSingleNode("DPS")
        If nodeDPS IsNot Nothing Then
            ' The XPath selects direct children of DPS only. For example, arguments "Output" and
            ' "X" give Output[@NAME='X']; a matching element deeper in the tree is not found.
            Dim nodeErp As XmlNodeList = nodeDPS.SelectNodes(String.Format("{0}[@NAME='{1}']", outputNodeTypeName, outputNodeName))
            ' Zero matches and several matches are both rejected, so the configuration must name
            ' the output node uniquely.
            If nodeErp.Count = 0 Then
                Throw New ApplicationException(
                    String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS kein Knoten '{0}' mit dem Attribut '{1}'",
                                  outputNodeTypeName, outputNodeName))
            ElseIf nodeErp.Count > 1 Then
                Throw New ApplicationException(
                    String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS mehr als einen Knoten '{0}' mit dem Attribut '{1}'",
                                  outputNodeTypeName, outputNodeName))
            Else

                ' Init receives the whole document and the matched node before the settings are
                ' read; ReadSettings then appends this node's Einstellung entries to _settings.
                Init(doc, nodeErp.Item(0))
                ReadSettings(nodeErp.Item(0))
                nodeErp = Nothing
            End If

            ' SWOODHelper must also occur exactly once; its Parameter children hold the
            ' name-to-table/field links.
            Dim nodeHelper As XmlNodeList = nodeDPS.SelectNodes("SWOODHelper")
            If nodeHelper.Count = 0 Then
                Throw New ApplicationException(String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS kein Knoten '{0}'", "SWOODHelper"))
            ElseIf nodeHelper.Count > 1 Then
                Throw New ApplicationException(String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS mehr als einen Knoten '{0}", "SWOODHelper"))
            Else
                ReadTableLink(nodeHelper.Item(0))
                ' These three constructors call TableLink, so they must stay after ReadTableLink.
                _Preprocessor = New XmlPreprocessor2(Me)
                _Documents = New XmlDocuments2(Me)
                _AdditionalLines = New XmlAdditionalLines2(Me)
            End If
            nodeHelper = Nothing
        Else
            Throw New ApplicationException("XML hat das falsche Format: Der oberste Knoten heißt nicht DPS")
        End If
    End Sub

    ''' <summary>
    ''' Same validation and link loading as the other constructor, but without an output node. Init
    ''' and ReadSettings are not called, so _settings stays empty and Setting returns an empty
    ''' string for every name.
    ''' </summary>
    Sub New(xmlFile As String)
        Dim doc As New XmlDocument()
        doc.Load(xmlFile)

        Dim nodeDPS As XmlElement = doc.SelectSingleNode("DPS")
        If nodeDPS IsNot Nothing Then
            Dim nodeHelper As XmlNodeList = nodeDPS.SelectNodes("SWOODHelper")
            If nodeHelper.Count = 0 Then
                Throw New ApplicationException(String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS kein Knoten '{0}'", "SWOODHelper"))
            ElseIf nodeHelper.Count > 1 Then
                Throw New ApplicationException(String.Format("XML hat das falsche Format: Die XML hat unter dem Knoten DPS mehr als einen Knoten '{0}", "SWOODHelper"))
            Else
                ReadTableLink(nodeHelper.Item(0))
                _Preprocessor = New XmlPreprocessor2(Me)
                _Documents = New XmlDocuments2(Me)
                _AdditionalLines = New XmlAdditionalLines2(Me)
            End If
            nodeHelper = Nothing
        Else
            Throw New ApplicationException("XML hat das falsche Format: Der oberste Knoten heißt nicht DPS")
        End If
    End Sub

    ''' <summary>
    ''' Named group of parameters read from one XML node by ReadNode; Xpath records the path that
    ''' was used to find that node.
    ''' </summary>
    Friend Class XmlParameterGroup2
        Implements IXmlParameterGroup2

        Public Sub New()
        End Sub

        Public Property Name As String Implements IXmlParameterGroup2.Name
        Friend Property Xpath As String Implements IXmlParameterGroup2.Xpath
        Public ReadOnly Property Parameter As New List(Of IXmlParameter2) Implements IXmlParameterGroup2.Parameter

        ''' <summary>
        ''' Case-insensitive match on Name; when several parameters share a name, the first one
        ''' added wins, and Nothing comes back when none match.
        ''' </summary>
        Public Function GetParameterByName(name As String) As IXmlParameter2 Implements IXmlParameterGroup2.GetParameterByName
            Return Parameter.Where(Function(item) item.Name.Equals(name, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        End Function

    End Class

    ''' <summary>
    ''' One parameter holding a value and a default for each of the four document levels (project,
    ''' assembly, part, multibody); GetValue in MetaDataParentChild2 picks the level that fits the
    ''' current row.
    ''' </summary>
    Friend Class XmlParameter2
        Implements IXmlParameter2

        ''' <summary>
        ''' Arguments come in value/default pairs per level. ReadNodeParameter fills them from the
        ''' attributes PA/SPA, BG/SBG, BT/SBT and MB/SMB and passes False for required.
        ''' </summary>
        Public Sub New(propertyName As String, projectValue As String, projectDefaultvalue As String, assemblyValue As String, assemblyDefaultvalue As String, partValue As String, partDefaultvalue As String, multibodyValue As String, multibodyDefaultvalue As String, required As Boolean)
            _Name = propertyName
            Project.Value = projectValue
            Project.Defaultvalue = projectDefaultvalue
            Assembly.Value = assemblyValue
            Assembly.Defaultvalue = assemblyDefaultvalue
            Part.Value = partValue
            Part.Defaultvalue = partDefaultvalue
            Multibody.Value = multibodyValue
            Multibody.Defaultvalue = multibodyDefaultvalue
            _Required = required
        End Sub

        ''' <summary>
        ''' NodeName stays empty unless the parameter was nested inside a named Parameter group.
        ''' </summary>
        Public Property Name As String = String.Empty Implements IXmlParameter2.Name
        ''' <summary>
        ''' Defaults to True, but the constructor overwrites it with its argument.
        ''' </summary>
        Public Property Required As Boolean = True Implements IXmlParameter2.Required
        Public Property Project As IXmlParameterValue2 = New XmlParameterValue2 Implements IXmlParameter2.Project
        Public Property Assembly As IXmlParameterValue2 = New XmlParameterValue2 Implements IXmlParameter2.Assembly
        Public Property Part As IXmlParameterValue2 = New XmlParameterValue2 Implements IXmlParameter2.Part
        Public Property Multibody As IXmlParameterValue2 = New XmlParameterValue2 Implements IXmlParameter2.Multibody
        Public Property NodeName As String = String.Empty Implements IXmlParameter2.NodeName
    End Class

    ''' <summary>
    ''' Raw value text, which may contain %Name% placeholders and a leading '=', plus the fallback
    ''' used when it resolves to empty.
    ''' </summary>
    Public Class XmlParameterValue2
        Implements IXmlParameterValue2

        Public Sub New()
        End Sub

        Public Sub New(value As String)
            Me.Value = value
        End Sub

        Public Sub New(value As String, defaultvalue As String)
            Me.Value = value
            Me.Defaultvalue = defaultvalue
        End Sub

        Public Property Value As String = String.Empty Implements IXmlParameterValue2.Value
        Public Property Defaultvalue As String = String.Empty Implements IXmlParameterValue2.Defaultvalue
    End Class

    ''' <summary>
    ''' One NAME/VALUE pair from the Einstellungen node, looked up by Setting.
    ''' </summary>
    Public Class XmlParameterSettings2
        Implements IXmlParameterSettings2

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As String)
            Me.Name = name
            Me.Value = value
        End Sub

        Public Property Name As String = String.Empty Implements IXmlParameterSettings2.Name
        Public Property Value As String = String.Empty Implements IXmlParameterSettings2.Value
    End Class

    ''' <summary>
    ''' Fixed codes for the origin of a line, one per document level.
    ''' </summary>
    Friend Class XmlHerkunftZeile2
        Implements IXmlHerkunftZeile2

        Public ReadOnly Property Projekt As String = "PA" Implements IXmlHerkunftZeile2.Projekt
        Public ReadOnly Property Bauteil As String = "BT" Implements IXmlHerkunftZeile2.Bauteil
        Public ReadOnly Property Baugruppe As String = "BG" Implements IXmlHerkunftZeile2.Baugruppe
        Public ReadOnly Property Multibody As String = "MB" Implements IXmlHerkunftZeile2.Multibody
    End Class

    ''' <summary>
    ''' Line type codes. The same literal strings are matched by the GetRowType overloads in
    ''' MetaDataParentChild2 to classify rows, so a code changed here alone no longer agrees with
    ''' that classification.
    ''' </summary>
    Friend Class XmlZeilentyp2
        Implements IXmlZeilentyp2

        Friend ReadOnly Property Projektdaten As String = "PA" Implements IXmlZeilentyp2.Projektdaten
        Friend ReadOnly Property Positionsdaten As String = "P" Implements IXmlZeilentyp2.Positionsdaten
        Friend ReadOnly Property Teiledaten As String = "T" Implements IXmlZeilentyp2.Teiledaten
        Public ReadOnly Property TeiledatenBelaege As String = "TB" Implements IXmlZeilentyp2.TeiledatenBelaege
        Public ReadOnly Property TeiledatenDokumente As String = "TD" Implements IXmlZeilentyp2.TeiledatenDokumente
        Public ReadOnly Property TeiledatenKanten As String = "TK" Implements IXmlZeilentyp2.TeiledatenKanten
        Friend ReadOnly Property TeiledatenLayer As String = "TL" Implements IXmlZeilentyp2.TeiledatenLayer
        Public ReadOnly Property TeiledatenOberflaechen As String = "TO" Implements IXmlZeilentyp2.TeiledatenOberflaechen
        Public ReadOnly Property TeiledatenProfile As String = "TP" Implements IXmlZeilentyp2.TeiledatenProfile
        Public ReadOnly Property TeiledatenProgramme As String = "TC" Implements IXmlZeilentyp2.TeiledatenProgramme
        Public ReadOnly Property TeiledatenReportoptionen As String = "TRO" Implements IXmlZeilentyp2.TeiledatenReportoptionen
        Friend ReadOnly Property TeiledatenTraeger As String = "TT" Implements IXmlZeilentyp2.TeiledatenTraeger
    End Class

    ''' <summary>
    ''' Resolves the Präprozessor.* links once, at construction. A name absent from the SWOODHelper
    ''' section leaves its property Nothing, and the Data indexer treats a Nothing link as "return
    ''' the default".
    ''' </summary>
    Friend Class XmlPreprocessor2
        Implements IXmlPreprocessor2

        Public Sub New(erp As IStdXml2)
            Me.Dateiname = erp.TableLink("Präprozessor.Dateiname")
            Me.Konfigurationsname = erp.TableLink("Präprozessor.Konfigurationsname")
            Me.Zuschnittselement = erp.TableLink("Präprozessor.Zuschnittselement")
            Me.Position = erp.TableLink("Präprozessor.Position")
            Me.Menge = erp.TableLink("Präprozessor.Menge")
            ' Together with Documents.DateitypSWX, this link is what GetRowType reads to classify
            ' each row, and GetChildRows uses its Field directly as a column name.
            Me.Zeilentyp = erp.TableLink("Präprozessor.Zeilentyp")
            Me.PositionAusgabe = erp.TableLink("Präprozessor.PositionAusgabe")
            Me.PositionPosNr = erp.TableLink("Präprozessor.PositionPosNr")
            Me.PositionLfdNr = erp.TableLink("Präprozessor.PositionLfdNr")
            Me.MengeAusgabe = erp.TableLink("Präprozessor.MengeAusgabe")
            Me.GesamtMenge = erp.TableLink("Präprozessor.GesamtMenge")
            Me.Menge2teEbene = erp.TableLink("Präprozessor.Menge2teEbene")
            Me.Menge3teEbene = erp.TableLink("Präprozessor.Menge3teEbene")
            Me.TeilzeileNeu = erp.TableLink("Präprozessor.TeilzeileNeu")
        End Sub

        Public Property Dateiname As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Dateiname
        Public Property Konfigurationsname As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Konfigurationsname
        Public Property Zuschnittselement As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Zuschnittselement
        Public Property Position As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Position
        Public Property Menge As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Menge
        Public Property Zeilentyp As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Zeilentyp
        Public Property PositionAusgabe As IXmlTableLinkItem2 Implements IXmlPreprocessor2.PositionAusgabe
        Public Property PositionPosNr As IXmlTableLinkItem2 Implements IXmlPreprocessor2.PositionPosNr
        Public Property PositionLfdNr As IXmlTableLinkItem2 Implements IXmlPreprocessor2.PositionLfdNr
        Public Property MengeAusgabe As IXmlTableLinkItem2 Implements IXmlPreprocessor2.MengeAusgabe
        Public Property GesamtMenge As IXmlTableLinkItem2 Implements IXmlPreprocessor2.GesamtMenge
        Public Property Menge2teEbene As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Menge2teEbene
        Public Property Menge3teEbene As IXmlTableLinkItem2 Implements IXmlPreprocessor2.Menge3teEbene

        Public Property TeilzeileNeu As IXmlTableLinkItem2 Implements IXmlPreprocessor2.TeilzeileNeu
    End Class

    ''' <summary>
    ''' Resolves the Bauteil.* links. The name prefix also decides how GetValue classifies a link,
    ''' since GetRowType(link) maps "Bauteil" to the part document level.
    ''' </summary>
    Friend Class XmlDocuments2
        Implements IXmlDocuments2

        Public Sub New(erp As IStdXml2)
            Me.Dateiname = erp.TableLink("Bauteil.Dateiname")
            Me.Konfiguration = erp.TableLink("Bauteil.Konfigurationsname")
            Me.Zuschnittselement = erp.TableLink("Bauteil.Zuschnittselement")

            Me.HerkunftZeile = erp.TableLink("Bauteil.HerkunftZeile")
            Me.DateitypSWX = erp.TableLink("Bauteil.DateitypSWX")
            Me.Stuecklistentyp = erp.TableLink("Bauteil.Stuecklistentyp")
            Me.Beschreibung = erp.TableLink("Bauteil.Beschreibung")

            Me.PNummer = erp.TableLink("Bauteil.PNummer")
            Me.BMenge = erp.TableLink("Bauteil.BMenge")
            Me.BMengeVon = erp.TableLink("Bauteil.BMengeVon")

            Me.Laenge = erp.TableLink("Bauteil.Laenge")
            Me.Dicke = erp.TableLink("Bauteil.Dicke")
            Me.Breite = erp.TableLink("Bauteil.Breite")
            Me.Tiefe = erp.TableLink("Bauteil.Tiefe")
            Me.Hoehe = erp.TableLink("Bauteil.Hoehe")
            Me.BreiteLaenge = erp.TableLink("Bauteil.BreiteLaenge")
            Me.TiefeBreite = erp.TableLink("Bauteil.TiefeBreite")
            Me.HoeheDicke = erp.TableLink("Bauteil.HoeheDicke")

            Me.Artikelnummer = erp.TableLink("Bauteil.Artikelnummer")

            Me.Stuecklistenexplorer = erp.TableLink("Bauteil.Stuecklistenexplorer")
            Me.KantenVorBelag = erp.TableLink("Bauteil.KantenVorBelag")
            Me.KantenEckeVL = erp.TableLink("Bauteil.KantenEckeVL")
            Me.KantenEckeVR = erp.TableLink("Bauteil.KantenEckeVR")
            Me.KantenEckeHL = erp.TableLink("Bauteil.KantenEckeHL")
            Me.KantenEckeHR = erp.TableLink("Bauteil.KantenEckeHR")

            ' These two read the Präprozessor entries, so they return the same link objects as
            ' Preprocessor.Position and Preprocessor.Menge.
            Me.Position = erp.TableLink("Präprozessor.Position")
            Me.Menge = erp.TableLink("Präprozessor.Menge")
        End Sub

        Public Property Dateiname As IXmlTableLinkItem2 Implements IXmlDocuments2.Dateiname
        Public Property Konfiguration As IXmlTableLinkItem2 Implements IXmlDocuments2.Konfiguration
        Public Property Zuschnittselement As IXmlTableLinkItem2 Implements IXmlDocuments2.Zuschnittselement

        Public Property HerkunftZeile As IXmlTableLinkItem2 Implements IXmlDocuments2.HerkunftZeile
        Public Property DateitypSWX As IXmlTableLinkItem2 Implements IXmlDocuments2.DateitypSWX
        Public Property Stuecklistentyp As IXmlTableLinkItem2 Implements IXmlDocuments2.Stuecklistentyp
        Public Property Beschreibung As IXmlTableLinkItem2 Implements IXmlDocuments2.Beschreibung

        Public Property PNummer As IXmlTableLinkItem2 Implements IXmlDocuments2.PNummer
        Public Property BMenge As IXmlTableLinkItem2 Implements IXmlDocuments2.BMenge
        Public Property BMengeVon As IXmlTableLinkItem2 Implements IXmlDocuments2.BMengeVon
        Public Property Laenge As IXmlTableLinkItem2 Implements IXmlDocuments2.Laenge
        Public Property Dicke As IXmlTableLinkItem2 Implements IXmlDocuments2.Dicke
        Public Property Breite As IXmlTableLinkItem2 Implements IXmlDocuments2.Breite
        Public Property Tiefe As IXmlTableLinkItem2 Implements IXmlDocuments2.Tiefe
        Public Property Hoehe As IXmlTableLinkItem2 Implements IXmlDocuments2.Hoehe
        Public Property BreiteLaenge As IXmlTableLinkItem2 Implements IXmlDocuments2.BreiteLaenge
        Public Property TiefeBreite As IXmlTableLinkItem2 Implements IXmlDocuments2.TiefeBreite
        Public Property HoeheDicke As IXmlTableLinkItem2 Implements IXmlDocuments2.HoeheDicke
        Public Property Artikelnummer As IXmlTableLinkItem2 Implements IXmlDocuments2.Artikelnummer

        Public Property Stuecklistenexplorer As IXmlTableLinkItem2 Implements IXmlDocuments2.Stuecklistenexplorer
        Public Property KantenVorBelag As IXmlTableLinkItem2 Implements IXmlDocuments2.KantenVorBelag
        Public Property KantenEckeVL As IXmlTableLinkItem2 Implements IXmlDocuments2.KantenEckeVL
        Public Property KantenEckeVR As IXmlTableLinkItem2 Implements IXmlDocuments2.KantenEckeVR
        Public Property KantenEckeHL As IXmlTableLinkItem2 Implements IXmlDocuments2.KantenEckeHL
        Public Property KantenEckeHR As IXmlTableLinkItem2 Implements IXmlDocuments2.KantenEckeHR

        Public Property Position As IXmlTableLinkItem2 Implements IXmlDocuments2.Position
        Public Property Menge As IXmlTableLinkItem2 Implements IXmlDocuments2.Menge
    End Class

    ''' <summary>
    ''' Links used for additional lines. All but the last come from Kanten.* entries, so
    ''' GetRowType(link) treats them as edge lines (TK), while Programme.Maschine counts as a
    ''' program line (TC).
    ''' </summary>
    Friend Class XmlAdditionalLines2
        Implements IXmlAdditionalLines2

        Public Sub New(erp As IStdXml2)
            Me.Zeilentyp = erp.TableLink("Kanten.Zeilentyp")
            ' The Field of this link is used as a metadata column when GetChildRows filters
            ' children by an id.
            Me.ZeilentypID = erp.TableLink("Kanten.ZeilentypID")
            Me.Artikel = erp.TableLink("Kanten.Artikel")
            Me.FertigLaenge = erp.TableLink("Kanten.FertigLaenge")
            Me.FertigBreite = erp.TableLink("Kanten.FertigBreite")
            Me.FertigDicke = erp.TableLink("Kanten.FertigDicke")
            Me.Kanten_Reihenfolge = erp.TableLink("Kanten.Reihenfolge")
            Me.Kanten_Referenz = erp.TableLink("Kanten.Referenz")

            Me.Kanten_KantenbearbeitungAnfang = erp.TableLink("Kanten.KantenbearbeitungAnfang")
            Me.Kanten_KantenbearbeitungEnde = erp.TableLink("Kanten.KantenbearbeitungEnde")
            Me.Kanten_KantenbearbeitungOben = erp.TableLink("Kanten.KantenbearbeitungOben")
            Me.Kanten_KantenbearbeitungUnten = erp.TableLink("Kanten.KantenbearbeitungUnten")
            Me.Programme_Maschine = erp.TableLink("Programme.Maschine")
        End Sub

        Public Property Zeilentyp As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Zeilentyp
        Public Property ZeilentypID As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.ZeilentypID
        Public Property Artikel As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Artikel
        Public Property FertigLaenge As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.FertigLaenge
        Public Property FertigBreite As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.FertigBreite
        Public Property FertigDicke As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.FertigDicke
        Public Property Kanten_Reihenfolge As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_Reihenfolge
        Public Property Kanten_Referenz As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_Referenz
        Public Property Kanten_KantenbearbeitungAnfang As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_KantenbearbeitungAnfang
        Public Property Kanten_KantenbearbeitungEnde As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_KantenbearbeitungEnde
        Public Property Kanten_KantenbearbeitungOben As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_KantenbearbeitungOben
        Public Property Kanten_KantenbearbeitungUnten As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Kanten_KantenbearbeitungUnten
        Public Property Programme_Maschine As IXmlTableLinkItem2 Implements IXmlAdditionalLines2.Programme_Maschine
    End Class

    ''' <summary>
    ''' Maps a logical name to a table and a column. A table text other than MetaData or ParentChild
    ''' becomes Undefined, which makes Data and GetValue ignore the link and fall back to their
    ''' default.
    ''' </summary>
    Public Class XmlTableLinkItem2
        Implements IXmlTableLinkItem2

        Sub New(name As String, table As String, field As String)
            Me.Name = name
            ' ToLower on both sides makes the table name case-insensitive, so "metadata" and
            ' "METADATA" both select MetaData.
            Select Case table.ToLower
                Case "MetaData".ToLower
                    Me.Table = TableEnum.MetaData
                Case "ParentChild".ToLower
                    Me.Table = TableEnum.ParentChild
                Case Else
                    Me.Table = TableEnum.Undefined
            End Select
            Me.Field = field
        End Sub

        Public Property Name As String Implements IXmlTableLinkItem2.Name
        Public Property Table As TableEnum Implements IXmlTableLinkItem2.Table
        Public Property Field As String Implements IXmlTableLinkItem2.Field

        ''' <summary>
        ''' Removes the word Attribute from Field and parses the rest with Val, which reads leading
        ''' digits. "Attribute12" gives 12, an empty Field gives 0, and a remainder without a
        ''' leading number also gives 0.
        ''' </summary>
        Public Function Attribute() As Integer Implements IXmlTableLinkItem2.Attribute
            If String.IsNullOrEmpty(Field) Then Return 0
            Return CInt(Val(Field.Replace("Attribute", "")))
        End Function
    End Class

    ''' <summary>
    ''' Filled only by ReadSettings; it stays empty when the single-argument constructor is used.
    ''' </summary>
    Private _settings As New List(Of IXmlParameterSettings2)

    ''' <summary>
    ''' Created by a field initialiser, so it exists before the constructor body runs. Preprocessor,
    ''' Documents and AdditionalLines stay Nothing until a constructor reaches its SWOODHelper
    ''' branch.
    ''' </summary>
    Friend ReadOnly Property HerkunftZeile As IXmlHerkunftZeile2 = New XmlHerkunftZeile2 Implements IStdXml2.HerkunftZeile
    Friend ReadOnly Property Zeilentyp As IXmlZeilentyp2 = New XmlZeilentyp2
    Friend ReadOnly Property Preprocessor As IXmlPreprocessor2 Implements IStdXml2.Preprocessor
    Friend ReadOnly Property Documents As IXmlDocuments2 Implements IStdXml2.Documents
    Friend ReadOnly Property AdditionalLines As IXmlAdditionalLines2 Implements IStdXml2.AdditionalLines

    ''' <summary>
    ''' Case-insensitive lookup using the invariant culture. With duplicate names the first entry
    ''' read wins, and an unknown name yields an empty string rather than Nothing.
    ''' </summary>
    Friend Function Setting(name As String) As String Implements IStdXml2.Setting
        Dim result As IXmlParameterSettings2 = _settings.Where(Function(s) s.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault

        If result Is Nothing Then
            Return String.Empty
        Else
            Return result.Value
        End If
    End Function

    ''' <summary>
    ''' Fills paraGroup from the node at xpath below mainNode, or from mainNode itself when xpath is
    ''' empty. A missing node raises ApplicationException, with the message taken from the language
    ''' resource. The group name is the node's NAME attribute or, when that is empty or absent, the
    ''' element name.
    ''' </summary>
    Friend Overridable Sub ReadNode(paraGroup As IXmlParameterGroup2, mainNode As XmlElement, xpath As String) Implements IStdXml2.ReadNode
        Dim node As XmlElement
        If String.IsNullOrEmpty(xpath) Then
            node = mainNode
        Else
            node = mainNode.SelectSingleNode(xpath)
        End If

        If node Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_XmlFormatMissingNode, xpath))

        paraGroup.Xpath = xpath
        paraGroup.Name = ReadNodeAttribute(node, "NAME")
        If String.IsNullOrEmpty(paraGroup.Name) Then
            paraGroup.Name = node.Name
        End If
        ReadNodeParameter(paraGroup, node)
    End Sub

    ''' <summary>
    ''' Walks Parameter children recursively and flattens them into typ.Parameter. A Parameter that
    ''' has its own Parameter children is a group: its NAME, or the name inherited from the level
    ''' above if its own is empty, is passed down and stored as NodeName on each leaf. Example:
    ''' &lt;Parameter NAME="Kante"&gt;&lt;Parameter NAME="Farbe" BT="x"/&gt;&lt;/Parameter&gt; adds
    ''' one parameter Farbe with NodeName Kante and part value x; the group itself is not added.
    ''' </summary>
    Private Sub ReadNodeParameter(typ As IXmlParameterGroup2, node As XmlElement, Optional nodeName As String = Nothing)
        For Each nodePara As XmlElement In node.SelectNodes("Parameter")
            If nodePara.SelectNodes("Parameter").Count > 0 Then
                Dim subNodeName As String = ReadNodeAttribute(nodePara, "NAME")
                If String.IsNullOrEmpty(subNodeName) Then subNodeName = nodeName
                ReadNodeParameter(typ, nodePara, subNodeName)
            Else
                Dim para As New XmlParameter2(ReadNodeAttribute(nodePara, "NAME"),
                                              ReadNodeAttribute(nodePara, "PA"),
                                              ReadNodeAttribute(nodePara, "SPA"),
                                              ReadNodeAttribute(nodePara, "BG"),
                                              ReadNodeAttribute(nodePara, "SBG"),
                                              ReadNodeAttribute(nodePara, "BT"),
                                              ReadNodeAttribute(nodePara, "SBT"),
                                              ReadNodeAttribute(nodePara, "MB"),
                                              ReadNodeAttribute(nodePara, "SMB"), False)
                ' Leaves directly under the node passed to ReadNode get no NodeName, since
                ' nodeName is Nothing on the first call.
                If Not String.IsNullOrEmpty(nodeName) Then para.NodeName = nodeName
                typ.Parameter.Add(para)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads each Einstellung below the Einstellungen child as a NAME/VALUE pair; a missing
    ''' Einstellungen node adds nothing. Entries are appended, never replaced, so Setting sees the
    ''' first of any duplicates.
    ''' </summary>
    Private Sub ReadSettings(nodeErp As XmlElement)
        If nodeErp IsNot Nothing Then
            Dim nodeSettings As XmlElement = nodeErp.SelectSingleNode("Einstellungen")
            If nodeSettings IsNot Nothing Then
                For Each nodeSetting As XmlElement In nodeSettings.SelectNodes("Einstellung")
                    Dim sp As New XmlParameterSettings2(nodeSetting.GetAttribute("NAME"), nodeSetting.GetAttribute("VALUE"))
                    _settings.Add(sp)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Public view of the link list filled by ReadTableLink; entries keep file order, and duplicate
    ''' names are kept.
    ''' </summary>
    Public ReadOnly Property tableLinkItems As New List(Of XmlTableLinkItem2)

    ''' <summary>
    ''' Each Parameter child of SWOODHelper becomes one link from its NAME, TABELLE and FELD
    ''' attributes. GetAttribute returns an empty string for an absent attribute, so an item without
    ''' TABELLE is Undefined and one without FELD has an empty Field.
    ''' </summary>
    Private Sub ReadTableLink(nodeSwoodHelper As XmlElement)

        If nodeSwoodHelper IsNot Nothing Then
            For Each nodeSetting As XmlElement In nodeSwoodHelper.SelectNodes("Parameter")
                Dim ti As New XmlTableLinkItem2(nodeSetting.GetAttribute("NAME"), nodeSetting.GetAttribute("TABELLE"), nodeSetting.GetAttribute("FELD"))
                _tableLinkItems.Add(ti)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first link whose name matches case-insensitively, or Nothing. The link-group
    ''' constructors and the placeholder loop in GetValue rely on Nothing for unknown names.
    ''' </summary>
    Public Function TableLink(name As String) As IXmlTableLinkItem2 Implements IStdXml2.TableLink
        Return _tableLinkItems.Where(Function(itm) itm.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Returns defaultValue when the attribute is absent or empty, since GetAttribute yields an
    ''' empty string in both cases; otherwise it returns the attribute text.
    ''' </summary>
    Friend Shared Function ReadNodeAttribute(node As XmlElement, attributeName As String, Optional defaultValue As String = "") As String
        Dim result As String = defaultValue
        If node.GetAttribute(attributeName).Length > 0 Then
            result = node.GetAttribute(attributeName)
        End If
        If result.Length = 0 Then result = defaultValue
        Return result
    End Function

    ''' <summary>
    ''' Pairs one metadata row (md) and one parent-child row (pc) with the configuration that maps
    ''' link names to their columns. Rows are related through DPSGUID in md and
    ''' DPSGUIDParent/DPSGUIDChild in pc. Methods that move to a parent or to children search the
    ''' list of all wrappers passed in as mdpcList.
    ''' </summary>
    Public Class MetaDataParentChild2
#Region " Properties "

        Public ReadOnly Property md As DataRow
        Public ReadOnly Property pc As DataRow
        Public ReadOnly Property Erp As IStdXml2

        ''' <summary>
        ''' Empty when md is Nothing; this is the GUID that children compare their DpsGuidParent
        ''' against.
        ''' </summary>
        Public ReadOnly Property DpsGuid As String
            Get
                If md Is Nothing Then Return String.Empty
                Return md("DPSGUID").ToString
            End Get
        End Property

        Public ReadOnly Property DpsGuidParent As String
            Get
                ' pc carries both GUIDs of the parent-child link, so a row without pc reports
                ' empty parent and child GUIDs.
                If pc Is Nothing Then Return String.Empty
                Return pc("DPSGUIDParent").ToString
            End Get
        End Property

        Public ReadOnly Property DpsGuidChild As String
            Get
                If pc Is Nothing Then Return String.Empty
                Return pc("DPSGUIDChild").ToString
            End Get
        End Property

        ''' <summary>
        ''' Reads the column named by link.Field in md or pc, chosen by link.Table. It returns
        ''' defaultvalue when the link is Nothing, Undefined or has no field, when the chosen row is
        ''' Nothing, when the cell converts to an empty string (including DBNull), or when the read
        ''' throws, for example on a missing column.
        ''' </summary>
        Default Public Property Data(link As IXmlTableLinkItem2, Optional defaultvalue As String = "") As String
            Get
                If link IsNot Nothing AndAlso link.Table <> TableEnum.Undefined AndAlso Not String.IsNullOrEmpty(link.Field) Then
                    Dim tablerow As DataRow = Nothing
                    Select Case link.Table
                        Case TableEnum.MetaData
                            tablerow = md
                        Case TableEnum.ParentChild
                            tablerow = pc
                    End Select
                    If tablerow IsNot Nothing Then
                        Try
                            Dim value As String = tablerow(link.Field).ToString
                            If String.IsNullOrEmpty(value) Then
                                Return defaultvalue
                            Else
                                Return value
                            End If
                        Catch

                        End Try
                    End If
                End If
                Return defaultvalue
            End Get
            Set(value As String)
                ' Same checks as the getter. The value is written only for a usable link and an
                ' existing row, and a write that throws is caught, so no error reaches the caller.
                If link IsNot Nothing AndAlso link.Table <> TableEnum.Undefined AndAlso Not String.IsNullOrEmpty(link.Field) Then
                    Dim tablerow As DataRow = Nothing
                    Select Case link.Table
                        Case TableEnum.MetaData
                            tablerow = md
                        Case TableEnum.ParentChild
                            tablerow = pc
                    End Select
                    If tablerow IsNot Nothing Then
                        Try
                            tablerow(link.Field) = value
                        Catch

                        End Try
                    End If
                End If
            End Set
        End Property


#End Region

#Region " New "
        ''' <summary>
        ''' md or pc may be Nothing; the GUID properties and Data then return empty strings or
        ''' defaults.
        ''' </summary>
        Public Sub New(md As DataRow, pc As DataRow, erp As IStdXml2)
            Me.md = md
            Me.pc = pc
            Me._Erp = erp
        End Sub

#End Region

        ''' <summary>
        ''' Picks the level of para that applies to this row and resolves that level's value. A
        ''' document row uses its own level. A P/T row whose DateitypSWX is not 1, 2 or 3 takes its
        ''' parent's level through GetDocumentRowType, and uses the part value if that is still
        ''' unclear. An additional line uses its parent's level. Preprocessor rows, unknown line
        ''' types and a Nothing para give an empty string.
        ''' </summary>
        Public Function GetValue(mdpcList As List(Of MetaDataParentChild2), para As IXmlParameter2) As String
            If Not para Is Nothing Then
                Dim currentRowType As MetaDataParentChild2.RowType = GetRowType()
                If currentRowType.Group = RowType.GroupEnum.Document Then
                    Select Case currentRowType.Row
                        Case RowType.RowEnum.Project
                            Return GetValue(mdpcList, para.Project)
                        Case RowType.RowEnum.Assembly
                            Return GetValue(mdpcList, para.Assembly)
                        Case RowType.RowEnum.Part
                            Return GetValue(mdpcList, para.Part)
                        Case RowType.RowEnum.Multibody
                            Return GetValue(mdpcList, para.Multibody)
                        Case RowType.RowEnum.none
                            ' P/T row with an unrecognised file type: its level is taken from the
                            ' parent row instead.
                            currentRowType = GetDocumentRowType(mdpcList)
                            Select Case currentRowType.Row
                                Case RowType.RowEnum.Project
                                    Return GetValue(mdpcList, para.Project)
                                Case RowType.RowEnum.Assembly
                                    Return GetValue(mdpcList, para.Assembly)
                                Case RowType.RowEnum.Part
                                    Return GetValue(mdpcList, para.Part)
                                Case RowType.RowEnum.Multibody
                                    Return GetValue(mdpcList, para.Multibody)
                                Case Else
                                    Return GetValue(mdpcList, para.Part)
                            End Select
                    End Select
                End If
                ' Reached only for rows outside the document group, since every document case
                ' above returns. For an additional line whose parent is missing or is not a
                ' project, assembly, part or multibody row, no case matches and the method returns
                ' an empty string.
                If currentRowType.Group = RowType.GroupEnum.AdditionalLine Then
                    currentRowType = GetDocumentRowType(mdpcList)
                    Select Case currentRowType.Row
                        Case RowType.RowEnum.Project
                            Return GetValue(mdpcList, para.Project)
                        Case RowType.RowEnum.Assembly
                            Return GetValue(mdpcList, para.Assembly)
                        Case RowType.RowEnum.Part
                            Return GetValue(mdpcList, para.Part)
                        Case RowType.RowEnum.Multibody
                            Return GetValue(mdpcList, para.Multibody)
                    End Select
                End If
            End If

            Return String.Empty
        End Function


        ''' <summary>
        ''' Expands a parameter value. Each %Name% whose name is a known link is replaced by that
        ''' link's value for this row, and %% becomes a single %; then a result starting with = is
        ''' evaluated as a formula. An empty result falls back to Defaultvalue. Example:
        ''' "%Bauteil.Laenge% mm" with a length cell of 600 gives "600 mm", and
        ''' "=%Bauteil.Laenge%*2" becomes "=600*2" and then "1200".
        ''' </summary>
        Public Function GetValue(mdpcList As List(Of MetaDataParentChild2), paravalue As IXmlParameterValue2) As String
            If paravalue Is Nothing Then
                Return String.Empty
            Else
                Dim value As String = String.Empty
                If Not String.IsNullOrEmpty(paravalue.Value) Then
                    value = paravalue.Value
                    If value.Contains("%") Then
                        ' ft holds the index of the currently open %, or -1 when none is open. The
                        ' string changes length as placeholders are replaced, so the loop bound is
                        ' read again on each pass.
                        Dim ft As Integer = -1
                        Dim t As Integer = 0
                        While t <= value.Length - 1
                            If value.Substring(t, 1).Equals("%") Then
                                If ft = -1 Then
                                    ft = t
                                Else
                                    Dim v As String = value.Substring(ft, t - ft)
                                    ' Two adjacent % signs: the first is cut out, and t is stepped
                                    ' back so that the surviving % is skipped by t += 1 rather
                                    ' than opening a new placeholder. "a%%b" becomes "a%b", and at
                                    ' the end of the string "a%%" becomes "a%".
                                    If t - ft = 1 Then
                                        If t < value.Length - 1 Then
                                            value = value.Substring(0, ft) & value.Substring(t)
                                        Else
                                            value = value.Substring(0, ft + 1)
                                        End If
                                        t -= 1
                                        ft = -1
                                    Else
                                        ' v runs from the opening % up to, but not including, the
                                        ' closing one, so removing % leaves the bare link name.
                                        Dim fieldName As String = v.Replace("%", "")
                                        Dim link As IXmlTableLinkItem2 = Erp.TableLink(fieldName)
                                        If link IsNot Nothing Then
                                            ' The parameter's own default is passed down, but the
                                            ' link overload returns it only when the link has no
                                            ' usable table or field. An empty cell still comes
                                            ' back as an empty string and is handled by the check
                                            ' after the loop.
                                            Dim para As String = GetValue(mdpcList, link, paravalue.Defaultvalue)
                                            If t < value.Length - 1 Then
                                                value = value.Substring(0, ft) & para & value.Substring(t + 1)
                                            Else
                                                value = value.Substring(0, ft) & para
                                            End If

                                            ' Moves t to the last character of the inserted text,
                                            ' so the next pass continues right after it. Inserted
                                            ' text is never scanned again, so a % inside a cell
                                            ' value stays literal. Example: "%X%abc" with X giving
                                            ' "12" becomes "12abc", and t ends at 1, then 2 after
                                            ' the increment.
                                            t = ft + para.Length - 1
                                            ft = -1
                                        Else
                                            ' Unknown name: this % becomes the opening of the next
                                            ' placeholder. In "50%x%Bauteil.Laenge%" the text "%x"
                                            ' stays literal and Bauteil.Laenge is still resolved;
                                            ' an unmatched % at the end is left unchanged.
                                            ft = t
                                        End If
                                    End If
                                End If
                            End If
                            t += 1
                        End While
                    End If
                    ' The formula is evaluated after placeholder expansion, so it can use cell
                    ' values; errors from the evaluation surface as ApplicationException.
                    If value.StartsWith("=") Then
                        value = ResolveFormula(value)
                    End If
                End If
                ' Defaultvalue also covers an empty Value, a Value whose placeholders all resolved
                ' to empty, and a formula that evaluated to an empty string.
                If String.IsNullOrEmpty(value) Then
                    If Not String.IsNullOrEmpty(paravalue.Defaultvalue) Then Return paravalue.Defaultvalue
                End If
                Return value
            End If
        End Function

        ''' <summary>
        ''' Reads the cell named by link for this row, moving to a related row when the link belongs
        ''' to another kind of line. The current row's kind comes from its line type and
        ''' DateitypSWX; the link's kind comes from the prefix of its name. Returns the cell text,
        ''' or an empty string when no row is found, the column is absent or the cell is empty.
        ''' defaultvalue is returned only when the link itself is Nothing, Undefined or has no
        ''' field.
        ''' </summary>
        Public Function GetValue(mdpcList As List(Of MetaDataParentChild2), link As IXmlTableLinkItem2, defaultvalue As String) As String
            If link IsNot Nothing AndAlso link.Table <> TableEnum.Undefined AndAlso Not String.IsNullOrEmpty(link.Field) Then

                Dim tablerow As DataRow = Nothing
                ' The row's own kind is read through the same Data indexer, so when the Zeilentyp
                ' or DateitypSWX link is missing the code is empty and the row counts as
                ' unclassified.
                Dim wertrow As MetaDataParentChild2.RowType = GetRowType(Me.Data(Erp.Preprocessor.Zeilentyp, ""), Me.Data(_Erp.Documents.DateitypSWX, ""))
                Dim linkrow As MetaDataParentChild2.RowType = GetRowType(link)

                ' Zusatzzeilen K
                If wertrow.Group = RowType.GroupEnum.AdditionalLine AndAlso linkrow.Group = RowType.GroupEnum.Document Then
                    Dim sRow As MetaDataParentChild2 = GetParentRow(mdpcList)

                    If sRow IsNot Nothing Then
                        Select Case link.Table
                            Case TableEnum.MetaData
                                tablerow = sRow.md
                            Case TableEnum.ParentChild
                                tablerow = sRow.pc
                        End Select
                    End If
                Else
                    ' Baum oder Position
                    If wertrow.Group = RowType.GroupEnum.Document OrElse wertrow.Group = RowType.GroupEnum.AdditionalLine Then
                        ' The link targets a different kind of additional line, for example a
                        ' Beläge link (TB) read from a part row or from an edge line. The search
                        ' starts at this row when it is a document, or at its parent when it is
                        ' itself an additional line. It then takes the first child whose line type
                        ' equals the link's code, following mdpcList order.
                        If linkrow.Group = RowType.GroupEnum.AdditionalLine AndAlso Not wertrow.Zeilentyp.Equals(linkrow.Zeilentyp) Then

                            Dim startRow As MetaDataParentChild2 = Nothing

                            If wertrow.Group = RowType.GroupEnum.Document Then startRow = Me
                            If wertrow.Group = RowType.GroupEnum.AdditionalLine Then startRow = GetParentRow(mdpcList)

                            Dim childList As List(Of MetaDataParentChild2) = Nothing
                            If startRow IsNot Nothing Then childList = startRow.GetChildRows(mdpcList, linkrow.Zeilentyp)
                            If Not childList Is Nothing AndAlso childList.Count > 0 Then
                                Select Case link.Table
                                    Case TableEnum.MetaData
                                        tablerow = childList.First.md
                                    Case TableEnum.ParentChild
                                        tablerow = childList.First.pc
                                End Select
                            End If
                        Else
                            ' Same kind of line, or a document link read from a document row: the
                            ' cell comes from this row.
                            Select Case link.Table
                                Case TableEnum.MetaData
                                    tablerow = md
                                Case TableEnum.ParentChild
                                    tablerow = pc
                            End Select
                        End If
                    Else
                        ' Rows that are neither documents nor additional lines, such as
                        ' preprocessor or unclassified rows, always read their own md or pc.
                        Select Case link.Table
                            Case TableEnum.MetaData
                                tablerow = md
                            Case TableEnum.ParentChild
                                tablerow = pc
                        End Select
                    End If
                End If
                ' Columns.Contains avoids an exception for a field the chosen table lacks. Unlike
                ' the Data getter, a missing column yields an empty string here, not the caller's
                ' default.
                If tablerow IsNot Nothing AndAlso
                    tablerow.Table.Columns.Contains(link.Field) AndAlso
                    Not String.IsNullOrEmpty(tablerow(link.Field).ToString) Then

                    Return tablerow(link.Field).ToString
                End If
                Return String.Empty
            End If

            If Not String.IsNullOrEmpty(defaultvalue) Then
                Return defaultvalue
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Evaluates the formula, without its leading =, on the first worksheet of a new workbook
        ''' in a workbook set created with the de-DE culture. A Nothing result or an error value
        ''' raises ApplicationException. Every exception, including those raised here, is rethrown
        ''' as a new ApplicationException carrying only the message.
        ''' </summary>
        Private Function ResolveFormula(formula As String) As String
            Try
                ' Using disposes the workbook set also when an exception leaves the block.
                Using workbookset As SpreadsheetGear.IWorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet(New System.Globalization.CultureInfo("de-DE"))
                    Dim workbook As SpreadsheetGear.IWorkbook = workbookset.Workbooks.Add()
                    Dim worksheet As SpreadsheetGear.IWorksheet = workbook.Worksheets(0)
                    If formula.StartsWith("=") Then
                        formula = formula.Substring(1)
                    End If

                    Dim myValueObj As Object
                    myValueObj = CType(worksheet, SpreadsheetGear.ISheet).EvaluateValue(formula)
                    If myValueObj Is Nothing Then
                        Throw New ApplicationException(String.Format("Fehler in der Formel: {0}", formula))
                    End If

                    If TypeOf myValueObj Is SpreadsheetGear.ValueError Then
                        Dim myError As SpreadsheetGear.ValueError = CType(myValueObj, SpreadsheetGear.ValueError)
                        Throw New ApplicationException(String.Format("Fehler in der Formel: #{0}?", myError))
                    End If

                    Return myValueObj.ToString
                End Using


            Catch ex As Exception
                Throw New ApplicationException(ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Returns the first row in mdpcList whose DpsGuid equals this row's DpsGuidParent, using
        ''' an ordinal, case-sensitive comparison; Nothing when there is no such row.
        ''' </summary>
        Private Function GetParentRow(mdpcList As List(Of MetaDataParentChild2)) As MetaDataParentChild2
            Dim parentGuid As String = DpsGuidParent
            Return mdpcList.Where(Function(item) item.DpsGuid.Equals(parentGuid)).Select(Function(item) item).FirstOrDefault
        End Function

        ''' <summary>
        ''' Children of this row with a given line type: rows whose parent GUID equals this row's
        ''' GUID and whose pc holds that line type, compared case-insensitively, in the column named
        ''' by the preprocessor's Zeilentyp link. When zeilentypId is given, the metadata column
        ''' named by AdditionalLines.ZeilentypID must match as well. Rows without pc are skipped,
        ''' and the result keeps mdpcList order.
        ''' </summary>
        Friend Function GetChildRows(mdpcList As List(Of MetaDataParentChild2), zeilentyp As String, Optional zeilentypId As String = Nothing) As List(Of MetaDataParentChild2)
            Dim guid As String = DpsGuid
            Return mdpcList.Where(Function(item) item.pc IsNot Nothing AndAlso item.pc(Erp.Preprocessor.Zeilentyp.Field).ToString.Equals(zeilentyp, StringComparison.OrdinalIgnoreCase) AndAlso
            (zeilentypId Is Nothing OrElse item.md(Erp.AdditionalLines.ZeilentypID.Field).ToString.Equals(zeilentypId, StringComparison.OrdinalIgnoreCase)) AndAlso
            item.DpsGuidParent.Equals(guid)).Select(Function(item) item).ToList
        End Function

        ''' <summary>
        ''' All rows whose parent GUID equals this row's GUID, of any line type, in list order.
        ''' </summary>
        Friend Function GetChildRows(mdpcList As List(Of MetaDataParentChild2)) As List(Of MetaDataParentChild2)
            Dim guid As String = DpsGuid
            Return mdpcList.Where(Function(item) item.DpsGuidParent.Equals(guid)).Select(Function(item) item).ToList
        End Function

#Region " Type "

        ''' <summary>
        ''' Classifies a link by the part of its name before the first dot. For example,
        ''' "Kanten.Artikel" gives an additional line of type TK and "Bauteil.Dicke" a part
        ''' document. The document prefixes share the code "P,T", which is never compared, because
        ''' GetValue compares codes only when the link is an additional line. An unknown prefix
        ''' leaves Group None and Row none, so GetValue reads such a link from the current row.
        ''' </summary>
        Private Function GetRowType(link As IXmlTableLinkItem2) As MetaDataParentChild2.RowType
            Dim ft() As String = link.Name.Split("."c)
            Dim linkrow As String = ft.FirstOrDefault
            Dim row As New MetaDataParentChild2.RowType

            Select Case linkrow
                Case "Präprozessor"
                    row.Group = RowType.GroupEnum.Preprocessor
                    row.Row = RowType.RowEnum.Preprocessor
                    row.Zeilentyp = ""
                Case "Produktionsauftrag"
                    row.Group = RowType.GroupEnum.Document
                    row.Row = RowType.RowEnum.Project
                    row.Zeilentyp = "PA"
                Case "Baugruppe"
                    row.Group = RowType.GroupEnum.Document
                    row.Row = RowType.RowEnum.Assembly
                    row.Zeilentyp = "P,T"
                Case "Bauteil"
                    row.Group = RowType.GroupEnum.Document
                    row.Row = RowType.RowEnum.Part
                    row.Zeilentyp = "P,T"
                Case "Multibody"
                    row.Group = RowType.GroupEnum.Document
                    row.Row = RowType.RowEnum.Multibody
                    row.Zeilentyp = "P,T"
                Case "Beläge"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Laminate
                    row.Zeilentyp = "TB"
                Case "Dokumente"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Dokuments
                    row.Zeilentyp = "TD"
                Case "Kanten"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Edges
                    row.Zeilentyp = "TK"
                Case "Layer"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Layer
                    row.Zeilentyp = "TL"
                Case "Oberflächen"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Surfaces
                    row.Zeilentyp = "TO"
                Case "Profile"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Profiles
                    row.Zeilentyp = "TP"
                Case "Programme"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Programms
                    row.Zeilentyp = "TC"
                Case "Reportoptionen"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Reportoptions
                    row.Zeilentyp = "TRO"
                Case "Träger"
                    row.Group = RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Stock
                    row.Zeilentyp = "TT"
            End Select
            Return row
        End Function

        ''' <summary>
        ''' Classifies this row from its own Zeilentyp and DateitypSWX cells.
        ''' </summary>
        Friend Function GetRowType() As MetaDataParentChild2.RowType
            Return GetRowType(Me.Data(Erp.Preprocessor.Zeilentyp, ""), Me.Data(Erp.Documents.DateitypSWX, ""))
        End Function

        ''' <summary>
        ''' Returns this row's type when it is one of the four document levels; otherwise it returns
        ''' the parent's type, looking up one level only. Without a parent, the row's own type comes
        ''' back unchanged. This lets additional lines and unresolved P/T rows borrow their parent's
        ''' level.
        ''' </summary>
        Friend Function GetDocumentRowType(mdpcList As List(Of MetaDataParentChild2)) As MetaDataParentChild2.RowType
            Dim typ As MetaDataParentChild2.RowType = GetRowType(Me.Data(Erp.Preprocessor.Zeilentyp, ""), Me.Data(Erp.Documents.DateitypSWX, ""))
            If typ.Row <> RowType.RowEnum.Project AndAlso
                typ.Row <> RowType.RowEnum.Assembly AndAlso
                typ.Row <> RowType.RowEnum.Part AndAlso
                typ.Row <> RowType.RowEnum.Multibody Then
                Dim parentRow As MetaDataParentChild2 = GetParentRow(mdpcList)
                If parentRow IsNot Nothing Then typ = parentRow.GetRowType
            End If
            Return typ
        End Function

        ''' <summary>
        ''' Maps a line-type code to group and level. PA is the project. P and T are documents whose
        ''' level comes from DateitypSWX: "1" part, "2" assembly, "3" multibody, and any other value
        ''' leaves Row none. The T-prefixed codes are the additional-line kinds. Any other code,
        ''' including an empty one, leaves Group None and Row none; matching is exact and
        ''' case-sensitive, unlike in GetChildRows.
        ''' </summary>
        Private Function GetRowType(zeilentyp As String, dateitypSWX As String) As MetaDataParentChild2.RowType
            Dim row As New MetaDataParentChild2.RowType
            row.Zeilentyp = zeilentyp
            Select Case zeilentyp
                Case "PA"
                    row.Group = RowType.GroupEnum.Document
                    row.Row = RowType.RowEnum.Project
                Case "P", "T"
                    row.Group = RowType.GroupEnum.Document
                    Select Case dateitypSWX
                        Case "1"
                            row.Row = RowType.RowEnum.Part
                        Case "2"
                            row.Row = RowType.RowEnum.Assembly
                        Case "3"
                            row.Row = RowType.RowEnum.Multibody
                    End Select
                Case "TB"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Laminate
                Case "TD"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Dokuments
                Case "TK"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Edges
                Case "TL"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Layer
                Case "TO"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Surfaces
                Case "TP"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Profiles
                Case "TC"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Programms
                Case "TRO"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Reportoptions
                Case "TT"
                    row.Group = MetaDataParentChild2.RowType.GroupEnum.AdditionalLine
                    row.Row = RowType.RowEnum.Stock
            End Select

            Return row
        End Function

        ''' <summary>
        ''' Result of classification. Zeilentyp keeps the raw code, Group separates preprocessor,
        ''' document and additional lines, and Row names the specific kind. A new instance has Group
        ''' None and Row none.
        ''' </summary>
        Friend Class RowType
            Public Enum GroupEnum
                None
                Preprocessor
                Document
                AdditionalLine
            End Enum

            Public Enum RowEnum
                none
                Preprocessor
                Project
                Assembly
                Part
                Multibody
                Laminate
                Dokuments
                Edges
                Layer
                Surfaces
                Profiles
                Programms
                Reportoptions
                Stock
            End Enum

            Public Property Zeilentyp As String
            Public Property Group As GroupEnum
            Public Property Row As RowEnum
        End Class

#End Region

        ''' <summary>
        ''' Orders rows by a link's value, after padding each run of digits so that numbers of up to
        ''' five digits compare by value.
        ''' </summary>
        Friend Class Sort
            Implements IComparer(Of MetaDataParentChild2)

            Private ReadOnly _compareTableLinkItem As IXmlTableLinkItem2 = Nothing

            Public Sub New()
            End Sub

            Public Sub New(compareTableLinkItem As IXmlTableLinkItem2)
                _compareTableLinkItem = compareTableLinkItem
            End Sub

            Public Function Compare(x As MetaDataParentChild2, y As MetaDataParentChild2) As Integer Implements IComparer(Of MetaDataParentChild2).Compare
                If x Is Nothing Then
                    If y Is Nothing Then
                        ' If x is null and y is null, they're
                        ' equal.
                        Return 0
                    Else
                        ' If x is null and y is not null, y
                        ' is greater.
                        Return -1
                    End If
                Else
                    ' If x is not null...
                    If y Is Nothing Then
                        ' ...and y is null, x is greater.
                        Return 1
                    Else
                        ' ...and y is not null, compare the
                        ' sortable values of both rows.
                        Dim compareTableLinkItem As IXmlTableLinkItem2 = Me._compareTableLinkItem
                        ' The fallback link comes from x's configuration; y's configuration is not
                        ' consulted.
                        If compareTableLinkItem Is Nothing Then compareTableLinkItem = x.Erp.Preprocessor.PositionAusgabe

                        ' Both values go through ToComparableString and are then compared with
                        ' String.CompareTo, which is culture-sensitive. A missing or empty value
                        ' becomes an empty string and sorts before non-empty ones.
                        Return ToComparableString(x.Data(compareTableLinkItem)).CompareTo(ToComparableString(y.Data(compareTableLinkItem)))
                    End If
                End If
            End Function


            ''' <summary>
            ''' Splits on dots and, within each segment, left-pads every run of digits to five
            ''' characters with zeros, keeping other characters in place. "1.10" becomes
            ''' "00001.00010" and "1.9" becomes "00001.00009", so 1.9 sorts before 1.10; "A12b"
            ''' becomes "A00012b". Longer runs are not shortened, so numeric order holds only for
            ''' runs of up to five digits.
            ''' </summary>
            Private Function ToComparableString(input As String) As String
                Dim ft() As String = input.Split("."c)
                Dim joinchar = "."
                Return String.Join(joinchar, ft.Select(Function(txt)
                                                           Dim result = ""
                                                           Dim number = ""
                                                           For Each ch As Char In txt
                                                               Select Case ch
                                                                   Case CChar("0"), CChar("1"), CChar("2"), CChar("3"), CChar("4"), CChar("5"), CChar("6"), CChar("7"), CChar("8"), CChar("9")
                                                                       number = number & ch
                                                                   Case Else
                                                                       If Not String.IsNullOrEmpty(number) Then
                                                                           ' A digit run is flushed as soon as a non-digit
                                                                           ' appears, so letters between numbers stay in place.
                                                                           result = result & number.PadLeft(5, "0"c)
                                                                           number = ""
                                                                       End If
                                                                       result = result & ch
                                                               End Select
                                                           Next
                                                           ' Flushes a run that ends the segment, such as the
                                                           ' "10" in "B10".
                                                           If Not String.IsNullOrEmpty(number) Then result = result & number.PadLeft(5, "0"c)

                                                           Return result
                                                       End Function
                                               ))
            End Function

        End Class
    End Class

End Class
End Namespace
