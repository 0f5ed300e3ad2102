' Reads the ControllerMES layout of the standard XML file into XmlType objects. After the base
' Init, Init requires exactly one child of nodeRoot with the root-node name. It fills one XmlType
' per path under it: Header, Header/Model, Header/Row, the Bop, BomL2, BomL3 and BomL5 nodes under
' Row, and the Edge, Contour and Macro nodes under BomL3. Unlike the AMS and productionManager
' layouts, it registers no checklist. The read-only properties only hand out the objects Init
' filled.
Imports System.Xml

Namespace ERP
    Friend Class StdXmlControllerMES
        Inherits StdXml

#Region "#Constructor"

        ''' <summary>
        ''' Defaults the element name Init searches for to "ControllerMES".
        ''' </summary>
        Public Sub New(ByVal xmlFile As String)
            MyBase.New(xmlFile, "ControllerMES")
        End Sub

        Public Sub New(ByVal xmlFile As String, ByVal XmlRootNode As String)
            MyBase.New(xmlFile, XmlRootNode)
        End Sub

        Friend Overrides Sub Init(ByVal xmlDoc As XmlDocument, ByVal nodeRoot As XmlElement,
                                  ByVal nodeErpStd As XmlElement, ByVal XmlRootNode As String)
            MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, XmlRootNode)
            ' Only direct children of nodeRoot with the given name are selected, so nested
            ' elements with the same name do not count.
            Dim nodelist As XmlNodeList = nodeRoot.SelectNodes(XmlRootNode)
            ' One match continues. For example, a file without a ControllerMES element gives Count
            ' 0 and throws the missing-node message, and two give the more-than-one message.
            Select Case nodelist.Count
                Case 1
                    ' The XPath name step selects only elements, which lets the match be held as
                    ' an XmlElement.
                    Dim nodeRequestedStdType As XmlElement = nodelist.Item(0)
                    ' Each path gets its own new XmlType, and ReadNode resolves the path relative
                    ' to the matched element.
                    _header = New XmlType
                    ReadNode(_header, nodeRequestedStdType, "Header")

                    _model = New XmlType
                    ReadNode(_model, nodeRequestedStdType, "Header/Model")

                    _row = New XmlType
                    ReadNode(_row, nodeRequestedStdType, "Header/Row")

                    _bop = New XmlType
                    ReadNode(_bop, nodeRequestedStdType, "Header/Row/Bop")

                    _bomL2 = New XmlType
                    ReadNode(_bomL2, nodeRequestedStdType, "Header/Row/BomL2")

                    _bomL3 = New XmlType
                    ReadNode(_bomL3, nodeRequestedStdType, "Header/Row/BomL3")

                    ' Edge, Contour and Macro are read only from under BomL3. Elements with those
                    ' names under BomL2 or BomL5 are not read here.
                    _edge = New XmlType
                    ReadNode(_edge, nodeRequestedStdType, "Header/Row/BomL3/Edge")

                    _contour = New XmlType
                    ReadNode(_contour, nodeRequestedStdType, "Header/Row/BomL3/Contour")

                    _macro = New XmlType
                    ReadNode(_macro, nodeRequestedStdType, "Header/Row/BomL3/Macro")

                    _bomL5 = New XmlType
                    ReadNode(_bomL5, nodeRequestedStdType, "Header/Row/BomL5")

                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, XmlRootNode))
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, XmlRootNode))
            End Select
            nodelist = Nothing
        End Sub

#End Region

#Region "XmlType"

#Region "Header type"
        ''' <summary>
        ''' Nothing until Init has taken the single-match branch. The same holds for every property
        ''' in this region.
        ''' </summary>
        Friend ReadOnly Property Header() As XmlType
            Get
                Return Me._header
            End Get
        End Property

        Private _header As XmlType
#End Region
#Region "Model type"
        Friend ReadOnly Property Model() As XmlType
            Get
                Return Me._model
            End Get
        End Property

        Private _model As XmlType
#End Region
#Region "Row type"
        Friend ReadOnly Property Row() As XmlType
            Get
                Return Me._row
            End Get
        End Property

        Private _row As XmlType
#End Region
#Region "Bop type"
        Friend ReadOnly Property Bop() As XmlType
            Get
                Return Me._bop
            End Get
        End Property

        Private _bop As XmlType
#End Region
#Region "BomL2 type"
        Friend ReadOnly Property BomL2() As XmlType
            Get
                Return Me._bomL2
            End Get
        End Property

        Private _bomL2 As XmlType
#End Region
#Region "BomL3 type"

        Friend ReadOnly Property BomL3() As XmlType
            Get
                Return Me._bomL3
            End Get
        End Property

        Private _bomL3 As XmlType
#End Region
#Region "BomL5 type"

        Friend ReadOnly Property BomL5 As XmlType
            Get
                Return Me._bomL5
            End Get
        End Property

        Private _bomL5 As XmlType
#End Region
#Region "Edge type"
        Friend ReadOnly Property Edge() As XmlType
            Get
                Return Me._edge
            End Get
        End Property

        Private _edge As XmlType
#End Region
#Region "Contour type"
        Friend ReadOnly Property Contour() As XmlType
            Get
                Return Me._contour
            End Get
        End Property

        Private _contour As XmlType
#End Region
#Region "Macro type"
        Friend ReadOnly Property Macro() As XmlType
            Get
                Return Me._macro
            End Get
        End Property

        Private _macro As XmlType
#End Region
#End Region
    End Class

End Namespace
