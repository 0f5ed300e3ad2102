' Fills XmlTypeValmetra objects from the Valmetra layout of the standard XML file, reading each
' node once for itself and once for its parameter/FreieFelder child. After the base Init, Init
' requires exactly one element with the root-node name directly under nodeRoot. For each of seven
' nodes, it reads the node from its path and then the same path with /parameter/FreieFelder
' appended. No checklist is registered. The read-only properties only return the objects Init
' filled, and they are Nothing before that.
Imports System.Xml


Namespace ERP

    ''' <summary>
    ''' Reads the Valmetra layout. Every node carries its own FreieFelder block, which is read into
    ''' AdditionalParameter.
    ''' </summary>
    Friend Class StdXmlValmetra
        Inherits StdXml

#Region "#Constructor"

        ''' <summary>
        ''' Defaults the element name Init searches for to "Valmetra". The other constructor takes
        ''' any name.
        ''' </summary>
        Public Sub New(ByVal xmlFile As String)
            MyBase.New(xmlFile, "Valmetra")
        End Sub

        Public Sub New(ByVal xmlFile As String, ByVal XmlRootNode As String)
            MyBase.New(xmlFile, XmlRootNode)
        End Sub


        Friend Overrides Sub Init(ByVal xmlDoc As XmlDocument, ByVal nodeRoot As XmlElement,
                                  ByVal nodeErpStd As XmlElement, ByVal XmlRootNode As String)
            MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, XmlRootNode)
            ' Only direct children of nodeRoot are matched. Exactly one is accepted: zero throws
            ' the missing-node message, and two or more throw the more-than-one message.
            Dim nodelist As XmlNodeList = nodeRoot.SelectNodes(XmlRootNode)
            Select Case nodelist.Count
                Case 1
                    Dim nodeRequestedStdType As XmlElement = nodelist.Item(0)

                    ' Two ReadNode calls per node: the first fills the node itself, and the second
                    ' fills a new XmlType stored in AdditionalParameter. That object is created
                    ' before the second call, so the call has something to fill.
                    _projektdaten = New XmlTypeValmetra
                    ReadNode(_projektdaten, nodeRequestedStdType, "Projektdaten")
                    _projektdaten.AdditionalParameter = New XmlType
                    ReadNode(_projektdaten.AdditionalParameter, nodeRequestedStdType, "Projektdaten/parameter/FreieFelder")

                    _positionsdaten = New XmlTypeValmetra
                    ' Positionsdaten is nested inside Projektdaten, so its FreieFelder path
                    ' repeats the full chain from Projektdaten.
                    ReadNode(_positionsdaten, nodeRequestedStdType, "Projektdaten/Positionsdaten")
                    _positionsdaten.AdditionalParameter = New XmlType
                    ReadNode(_positionsdaten.AdditionalParameter, nodeRequestedStdType, "Projektdaten/Positionsdaten/parameter/FreieFelder")

                    _teiledaten = New XmlTypeValmetra
                    ReadNode(_teiledaten, nodeRequestedStdType, "Projektdaten/Positionsdaten/Teiledaten")
                    _teiledaten.AdditionalParameter = New XmlType
                    ReadNode(_teiledaten.AdditionalParameter, nodeRequestedStdType,
                             "Projektdaten/Positionsdaten/Teiledaten/parameter/FreieFelder")

                    ' TeiledatenLayer sits beside Teiledaten under Positionsdaten, not inside it,
                    ' while NC below is read from inside Teiledaten.
                    _teiledatenLayer = New XmlTypeValmetra
                    ReadNode(_teiledatenLayer, nodeRequestedStdType, "Projektdaten/Positionsdaten/TeiledatenLayer")
                    _teiledatenLayer.AdditionalParameter = New XmlType
                    ReadNode(_teiledatenLayer.AdditionalParameter, nodeRequestedStdType,
                             "Projektdaten/Positionsdaten/TeiledatenLayer/parameter/FreieFelder")

                    _nc = New XmlTypeValmetra
                    ReadNode(_nc, nodeRequestedStdType, "Projektdaten/Positionsdaten/Teiledaten/NC")
                    _nc.AdditionalParameter = New XmlType
                    ReadNode(_nc.AdditionalParameter, nodeRequestedStdType,
                             "Projektdaten/Positionsdaten/Teiledaten/NC/parameter/FreieFelder")

                    ' Artikelpositionsdaten hangs directly under Projektdaten, whereas
                    ' Sondermaterialdaten below is read from under Positionsdaten.
                    _artikelpositionsdaten = New XmlTypeValmetra
                    ReadNode(_artikelpositionsdaten, nodeRequestedStdType, "Projektdaten/Artikelpositionsdaten")
                    _artikelpositionsdaten.AdditionalParameter = New XmlType
                    ReadNode(_artikelpositionsdaten.AdditionalParameter, nodeRequestedStdType,
                             "Projektdaten/Artikelpositionsdaten/parameter/FreieFelder")

                    _sondermaterialdaten = New XmlTypeValmetra
                    ReadNode(_sondermaterialdaten, nodeRequestedStdType, "Projektdaten/Positionsdaten/Sondermaterialdaten")
                    _sondermaterialdaten.AdditionalParameter = New XmlType
                    ReadNode(_sondermaterialdaten.AdditionalParameter, nodeRequestedStdType,
                             "Projektdaten/Positionsdaten/Sondermaterialdaten/parameter/FreieFelder")

                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, XmlRootNode))
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, XmlRootNode))
            End Select
            nodelist = Nothing
        End Sub

#End Region

#Region "XmlType"

#Region "Projekdaten type"
        ''' <summary>
        ''' Nothing until Init has taken the single-match branch. The same holds for every property
        ''' in this region.
        ''' </summary>
        Friend ReadOnly Property Projektdaten() As XmlTypeValmetra
            Get
                Return Me._projektdaten
            End Get
        End Property

        Private _projektdaten As XmlTypeValmetra
#End Region

#Region "Positionsdaten type"
        Friend ReadOnly Property Positionsdaten() As XmlTypeValmetra
            Get
                Return Me._positionsdaten
            End Get
        End Property

        Private _positionsdaten As XmlTypeValmetra
#End Region

#Region "Teiledaten type"
        Friend ReadOnly Property Teiledaten() As XmlTypeValmetra
            Get
                Return Me._teiledaten
            End Get
        End Property

        Private _teiledaten As XmlTypeValmetra
#End Region

#Region "TeiledatenLayer type"
        Friend ReadOnly Property TeiledatenLayer() As XmlTypeValmetra
            Get
                Return Me._teiledatenLayer
            End Get
        End Property

        Private _teiledatenLayer As XmlTypeValmetra
#End Region

#Region "NC type"
        Friend ReadOnly Property NC() As XmlTypeValmetra
            Get
                Return Me._nc
            End Get
        End Property

        Private _nc As XmlTypeValmetra
#End Region

#Region "Artikelpositionsdaten type"
        Friend ReadOnly Property Artikelpositionsdaten() As XmlTypeValmetra
            Get
                Return Me._artikelpositionsdaten
            End Get
        End Property

        Private _artikelpositionsdaten As XmlTypeValmetra
#End Region

#Region "Sondermaterialdaten type"
        Friend ReadOnly Property Sondermaterialdaten() As XmlTypeValmetra
            Get
                Return Me._sondermaterialdaten
            End Get
        End Property

        Private _sondermaterialdaten As XmlTypeValmetra
#End Region


#End Region

#Region "XmlTypeValmetra"
        ''' <summary>
        ''' Adds one slot to XmlType for the parameters read from a node's FreieFelder child. The
        ''' slot is typed as IXmlType, and Init stores a plain XmlType there for each of the seven
        ''' nodes.
        ''' </summary>
        Friend Class XmlTypeValmetra
            Inherits XmlType

            Public Property AdditionalParameter As IXmlType

        End Class
#End Region
    End Class

End Namespace
