' Reads the productionManager layout into XmlType objects. Order, Order/Entity and
' Order/Entity/Layer are each read as a single node, and Images gets one entry per Order/Image
' element. Init first runs the base Init and then requires exactly one child of nodeRoot with the
' root-node name. It reads everything relative to that child and finally registers a check for the
' Typ parameter of the entity.
Imports System.Collections.Generic
Imports System.Xml


Namespace ERP

    Friend Class StdXmlProductionManager
        Inherits StdXml

#Region "#Constructor"

        Public Sub New(ByVal xmlFile As String)
            MyBase.New(xmlFile, "productionManager")
        End Sub

        Public Sub New(ByVal xmlFile As String, ByVal XmlRootNode As String)
            MyBase.New(xmlFile, XmlRootNode)
        End Sub

        Friend Overrides Sub Init(ByVal xmlDoc As XmlDocument, ByVal nodeRoot As XmlElement,
                                  ByVal nodeErpStd As XmlElement, ByVal XmlRootNode As String)
            MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, XmlRootNode)
            Dim nodelist As XmlNodeList = nodeRoot.SelectNodes(XmlRootNode)
            ' Exactly one matching child is required: zero throws the missing-node message, and
            ' two or more throw the more-than-one message.
            Select Case nodelist.Count
                Case 1
                    Dim nodeRequestedStdType As XmlElement = nodelist.Item(index:=0)
                    _order = New XmlType
                    ReadNode(_order, nodeRequestedStdType, "Order")

                    _entity = New XmlType
                    ReadNode(_entity, nodeRequestedStdType, "Order/Entity")

                    _entityLayer = New XmlType
                    ReadNode(_entityLayer, nodeRequestedStdType, "Order/Entity/Layer")

                    ' Kept as a list because Order may hold several Image elements. With none, the
                    ' list stays empty rather than Nothing.
                    _images = New List(Of XmlType) 'multiple nodes named Image

                    For Each node1 As XmlElement In nodeRequestedStdType.SelectNodes("Order/Image")
                        Dim oXmlType As New XmlType
                        ' Each Image element is passed as the node itself with an empty path, so
                        ' every entry is read from its own element, in document order.
                        ReadNode(oXmlType, node1, "")
                        If oXmlType IsNot Nothing Then
                            _images.Add(oXmlType)
                        End If
                    Next

                    'Check parameters
                    Dim checklist As New List(Of IParameterToCheck) From {
                        New ParameterToCheck(XmlRootNode, _entity, "Typ")}
                    ' The check is built with the _entity object filled above. Moving it before
                    ' that ReadNode would hand it Nothing.
                    SetChecklist(checklist)

                Case 0
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, XmlRootNode))
                Case Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, XmlRootNode))
            End Select
            nodelist = Nothing
        End Sub

#End Region

#Region "XmlType"

#Region "Order type"
        Friend ReadOnly Property Order As XmlType
            Get
                Return Me._order
            End Get
        End Property

        Private _order As XmlType
#End Region
#Region "Entity type"
        Friend ReadOnly Property Entity As XmlType
            Get
                Return Me._entity
            End Get
        End Property

        Private _entity As XmlType
#End Region
#Region "Entity Layer type"
        Friend ReadOnly Property EntityLayer As XmlType
            Get
                Return Me._entityLayer
            End Get
        End Property

        Private _entityLayer As XmlType
#End Region
#Region "Entity Image type"

        ''' <summary>
        ''' Returns the list object itself, so entries a caller adds or removes are visible through
        ''' this property.
        ''' </summary>
        Friend ReadOnly Property Images As List(Of XmlType)
            Get
                Return Me._images
            End Get
        End Property

        Private _images As List(Of XmlType)
#End Region

#End Region
    End Class

End Namespace
