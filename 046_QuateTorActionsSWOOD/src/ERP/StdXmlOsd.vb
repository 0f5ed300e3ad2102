' Loads an XML export description into a fixed tree of typed sections. The tree has project data,
' position data below it, and part data below that, and each level has its own child sections. The
' three read-only section properties stay empty until Init runs. Init runs the base
' initialization, checks that the root node is unique, then reads every section at a fixed path
' through ReadNode. ReadNode gathers a section's parameter definitions and tags the section with
' the lowest version tier among them, using VersionCompare for the ordering.
Imports System.Xml
Imports QuateTor.Interfaces


Namespace ERP

    Friend Class StdXmlOsd
        Inherits StdXml

        ''' <summary>
        ''' Uses "ERP-OSD" as the root element name; the second constructor lets a caller choose
        ''' another name.
        ''' </summary>
        Public Sub New(xmlFile As String)
            MyBase.New(xmlFile, "ERP-OSD")
        End Sub

        Public Sub New(xmlFile As String, XmlRootNode As String)
            MyBase.New(xmlFile, XmlRootNode)
        End Sub


        ''' <summary>
        ''' Section holder that adds the element name and the version tier that ReadNode works out
        ''' from the section's parameters.
        ''' </summary>
        Friend Class XmlTypeOsd : Inherits XmlType
            Public Sub New()
            End Sub
            Public Sub New(typename As String)
                MyBase.New(typename)
            End Sub

            ''' <summary>
            ''' Builds a section from a single parameter and takes over that parameter's version
            ''' tier.
            ''' </summary>
            Public Sub New(para As XmlParameterOsd)
                MyBase.New(para)
                Me.Version = para.Version
            End Sub
            Public Property Version As OsdPost.VersionEnum
            ''' <summary>
            ''' ReadNode fills this with the XML element name, for example "Kantenskizze-Furnier".
            ''' </summary>
            Public Name As String = String.Empty

        End Class

        ''' <summary>
        ''' One parameter definition whose version tier is parsed from the text of its VERSION
        ''' attribute.
        ''' </summary>
        Friend Class XmlParameterOsd
            Inherits XmlParameter

            Public Sub New(table As String, field As String, defaultvalue As String, format As String, options As String, typeName As String, typeId As String, required As Boolean, name As String, version As String)
                MyBase.New(table, field, defaultvalue, format, options, typeName, typeId, required, name)
                Me.Version = OsdPost.VersionEnum.Version_7_3_2_S
                ' Matching ignores case, so "xl" gives XL and "XXL" gives XXL; any other text,
                ' including an empty attribute or "S", falls back to S.
                Select Case version.ToUpper()
                    Case "XL"
                        Me.Version = OsdPost.VersionEnum.Version_7_3_2_XL
                    Case "XXL"
                        Me.Version = OsdPost.VersionEnum.Version_7_3_2_XXL
                    Case Else
                        Me.Version = OsdPost.VersionEnum.Version_7_3_2_S
                End Select
            End Sub

            Public Property Version As OsdPost.VersionEnum
        End Class


#Region "OSD Standard Classes"

        ''' <summary>
        ''' Project section; Init attaches its single child section after reading it.
        ''' </summary>
        Friend Class XmlTypeOsdProjektdaten : Inherits XmlTypeOsd
            Public Sub New()
            End Sub
            Public Sub New(typename As String)
                MyBase.New(typename)
            End Sub

            Property Projektinfo As XmlTypeOsd
        End Class


        ''' <summary>
        ''' Position section; Init fills its four child sections, each read from its own element
        ''' under Positionsdaten.
        ''' </summary>
        Friend Class XmlTypeOsdPositionsdaten : Inherits XmlTypeOsd
            Public Sub New()
            End Sub
            Public Sub New(typename As String)
                MyBase.New(typename)
            End Sub

            Property Belagsdaten As XmlTypeOsd
            Property Fremdleistung As XmlTypeOsd
            Property Sollstunden As XmlTypeOsd
            Property Endberechnung As XmlTypeOsd
        End Class

        ''' <summary>
        ''' Part section, whose children are edge sketches, veneer and direction, free fields, NC
        ''' destination and work steps.
        ''' </summary>
        Friend Class XmlTypeOsdTeiledaten : Inherits XmlTypeOsd
            Public Sub New()
            End Sub
            Public Sub New(typename As String)
                MyBase.New(typename)
            End Sub

            ''' <summary>
            ''' Six edge sketch sections, one for each side of the part.
            ''' </summary>
            Property KantenskizzeKantelinks As XmlTypeOsd
            Property KantenskizzeKanterechts As XmlTypeOsd
            Property KantenskizzeKanteoben As XmlTypeOsd
            Property KantenskizzeKanteunten As XmlTypeOsd
            Property KantenskizzeKantevorn As XmlTypeOsd
            Property KantenskizzeKantehinten As XmlTypeOsd

            Property KantenskizzeFurnier As XmlTypeOsd
            Property KantenskizzeRichtung As XmlTypeOsd

            Property FreieFelder As XmlTypeOsd
            Property NcDestination As XmlTypeOsd
            Property Arbeitsgaenge As XmlTypeOsd

        End Class

#End Region


        ''' <summary>
        ''' Holds Nothing until Init has finished, and each Init call replaces it with a newly read
        ''' tree.
        ''' </summary>
        Friend ReadOnly Property Projektdaten() As XmlTypeOsdProjektdaten
            Get
                Return _projektdaten
            End Get
        End Property
        Private _projektdaten As XmlTypeOsdProjektdaten
        Friend ReadOnly Property Positionsdaten() As XmlTypeOsdPositionsdaten
            Get
                Return _positionsdaten
            End Get
        End Property
        Private _positionsdaten As XmlTypeOsdPositionsdaten

        Friend ReadOnly Property Teiledaten() As XmlTypeOsdTeiledaten
            Get
                Return _teiledaten
            End Get
        End Property
        Private _teiledaten As XmlTypeOsdTeiledaten


        'Initialize() < liest XML-Datei >
        Friend Overrides Sub Init(xmlDoc As Xml.XmlDocument, nodeRoot As Xml.XmlElement, nodeErpStd As Xml.XmlElement, XmlRootNode As String)
            ' After base initialization, the root element must appear exactly once under nodeRoot;
            ' zero or several matches stop loading with a localized message.
            MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, XmlRootNode)

            Dim nodeList As XmlNodeList = nodeRoot.SelectNodes(XmlRootNode)
            Select Case nodeList.Count
                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, XmlRootNode))
                Case 1
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, XmlRootNode))
            End Select

            ' Every section path below is resolved relative to this single match.
            Dim elementNode As XmlElement = nodeList.Item(0)


            'Initialize elementNode

            '   Projektdaten 
            _projektdaten = ReadNode(New XmlTypeOsdProjektdaten(ZeilentypProjektdaten), elementNode, "Projektdaten")
            ' The parent object has to be assigned before its child property is set, or this line
            ' would fail on Nothing.
            _projektdaten.Projektinfo = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Projektinfo")


            '-------------------------------------------------------------------------------------------------------------------------
            '   Positionsdaten 
            _positionsdaten = ReadNode(New XmlTypeOsdPositionsdaten(ZeilentypPositionsdaten), elementNode, "Projektdaten/Positionsdaten")
            ' Child paths repeat the full path from the root element, so renaming a parent element
            ' in the XML means changing every path beneath it.
            _positionsdaten.Belagsdaten = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Belagsdaten")
            _positionsdaten.Fremdleistung = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Fremdleistung")
            _positionsdaten.Sollstunden = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Sollstunden")
            _positionsdaten.Endberechnung = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Endberechnung")


            '-------------------------------------------------------------------------------------------------------------------------
            '   Teiledaten 
            _teiledaten = ReadNode(New XmlTypeOsdTeiledaten(ZeilentypTeiledaten), elementNode, "Projektdaten/Positionsdaten/Teiledaten")
            ' No section is optional: if any one of these elements is missing, ReadNode throws and
            ' the whole load fails.
            _teiledaten.KantenskizzeKantelinks = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantelinks")
            _teiledaten.KantenskizzeKanterechts = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanterechts")
            _teiledaten.KantenskizzeKanteoben = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanteoben")
            _teiledaten.KantenskizzeKanteunten = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kanteunten")
            _teiledaten.KantenskizzeKantevorn = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantevorn")
            _teiledaten.KantenskizzeKantehinten = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Kantehinten")
            _teiledaten.KantenskizzeFurnier = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Furnier")
            _teiledaten.KantenskizzeRichtung = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Kantenskizze-Richtung")
            _teiledaten.FreieFelder = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Freie-Felder")
            _teiledaten.NcDestination = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/NC-Destination")
            _teiledaten.Arbeitsgaenge = ReadNode(New XmlTypeOsd, elementNode, "Projektdaten/Positionsdaten/Teiledaten/Arbeitsgaenge")

            nodeList = Nothing
        End Sub


        ''' <summary>
        ''' Liest die Daten aus dem xml-Doc in die entsprechenden strukturen im Speicher
        ''' </summary>
        Private Overloads Function ReadNode(typ As XmlTypeOsd, mainNode As XmlElement, xpath As String) As XmlTypeOsd
            ' Only the first match is used, so a duplicated section element raises no error and
            ' its later copies are ignored.
            Dim node As XmlElement = mainNode.SelectSingleNode(xpath)
            If node Is Nothing Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_XmlFormatMissingNode, xpath))
            End If

            Dim version As String = ReadNodeAttribute(node, "VERSION", "")

            typ.Xpath = xpath

            ' Starts at the highest tier so that each parameter can only lower it; a section with
            ' no parameters stays at XXL.
            Dim nodeVersion As OsdPost.VersionEnum = OsdPost.VersionEnum.Version_7_3_2_XXL
            Dim nodeZeileTyp As String = StdXml.ReadNodeAttribute(node, "ZEILENTYP", "")
            Dim nodeZeileTypID As String = StdXml.ReadNodeAttribute(node, "ZEILENTYPID", "")
            ' A non-empty ZEILENTYP attribute overrides the row type given at construction, while
            ' ZEILENTYPID always replaces the id, even with an empty string.
            If Not String.IsNullOrEmpty(nodeZeileTyp) Then
                typ.Zeilentyp = nodeZeileTyp
            End If
            typ.ZeilentypId = nodeZeileTypID
            typ.Name = node.Name


            ' The relative path picks only parameter elements inside this section's own parameter
            ' element, so parameters of child sections are neither collected here nor counted in
            ' this section's tier.
            For Each sNode As XmlElement In node.SelectNodes("parameter/parameter")
                Dim tbl As String = StdXml.ReadNodeAttribute(sNode, "TABELLE", "")
                Dim fld As String = StdXml.ReadNodeAttribute(sNode, "FELD", "")
                Dim defaultvalue As String = StdXml.ReadNodeAttribute(sNode, "STANDARDWERT", "")
                Dim format As String = StdXml.ReadNodeAttribute(sNode, "FORMAT", "")
                Dim options As String = StdXml.ReadNodeAttribute(sNode, "OPTION", "")
                Dim typeName As String = StdXml.ReadNodeAttribute(sNode, "ZEILENTYP", "")
                Dim typeId As String = StdXml.ReadNodeAttribute(sNode, "ZEILENTYPID", "")
                Dim name As String = StdXml.ReadNodeAttribute(sNode, "NAME", "")
                Dim pVersion As String = StdXml.ReadNodeAttribute(sNode, "VERSION", "")

                ' Every parameter read here is created as not required.
                Dim t As New XmlParameterOsd(tbl, fld, defaultvalue, format, options, typeName, typeId, False, name, pVersion)
                typ.Parameter.Add(t)
                ' Keeps the lowest tier seen. Example: parameters XL, S, XXL starting from XXL;
                ' Compare(XXL, XL) is 1, giving XL; Compare(XL, S) is 1, giving S; Compare(S, XXL)
                ' is -1, so the result stays S.
                If VersionCompare(nodeVersion, t.Version) = 1 Then
                    nodeVersion = t.Version
                End If
            Next
            typ.Version = nodeVersion
            Return typ
        End Function


        ''' <summary>
        ''' Orders the tiers S &lt; XL &lt; XXL and returns 0 when they are equal, 1 when x ranks
        ''' above y, and -1 otherwise. Example: (XL, S) gives 1 and (XL, XXL) gives -1.
        ''' </summary>
        Private Function VersionCompare(x As OsdPost.VersionEnum, y As OsdPost.VersionEnum) As Integer
            If y = x Then Return 0
            Select Case x
                Case OsdPost.VersionEnum.Version_7_3_2_S
                    ' Equality has already been handled, so S is lower than any other y.
                    Return -1
                Case OsdPost.VersionEnum.Version_7_3_2_XL
                    If y = OsdPost.VersionEnum.Version_7_3_2_S Then
                        Return 1
                    Else
                        Return -1
                    End If
                Case OsdPost.VersionEnum.Version_7_3_2_XXL
                    ' Equality has already been handled, so XXL is above S and XL.
                    Return 1
                ' A value outside the three tiers ranks above every y that differs from it.
                Case Else
                    Return 1
            End Select
        End Function

    End Class

End Namespace
