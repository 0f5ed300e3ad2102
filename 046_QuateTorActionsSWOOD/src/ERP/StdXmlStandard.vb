' Loads a bill-of-materials XML document whose single root node holds three nested levels:
' production order, positions and components. Init fills each level with one XmlType read through
' the base class's ReadNode, plus a list of XmlType entries built from that level's other child
' elements. These lists come from ReadZusatz, which skips the "parameter" element and the next
' nested level. All level fields and MainNodeName stay Nothing until Init has run.
Imports System.Collections.Generic
Imports System.Xml

Namespace ERP
Friend Class StdXmlStandard
    Inherits StdXml
    ''' <summary>
    ''' Uses a fixed root node name when the caller gives none.
    ''' </summary>
    Public Sub New(xmlFile As String)
        MyBase.New(xmlFile, "DPSSWOOD-BOM")
    End Sub
    Public Sub New(xmlFile As String, XmlRoot As String)
        MyBase.New(xmlFile, XmlRoot)
    End Sub
#Region "Eigenschaften"

    Private _productionOrder As XmlType
    Friend ReadOnly Property ProductionOrder As XmlType
        Get
            Return _productionOrder
        End Get
    End Property

    ''' <summary>
    ''' Holds one entry per extra child element of the production order node, in document order.
    ''' </summary>
    Private _productionOrderAddition As List(Of XmlType)
    Friend ReadOnly Property ProductionOrderAddition As List(Of XmlType)
        Get
            Return _productionOrderAddition
        End Get
    End Property

    Private _position As XmlType
    Friend ReadOnly Property Position As XmlType
        Get
            Return _position
        End Get
    End Property

    Private _positionAddition As List(Of XmlType)
    Friend ReadOnly Property PositionAddition As List(Of XmlType)
        Get
            Return _positionAddition
        End Get
    End Property

    Private _component As XmlType
    Friend ReadOnly Property Component As XmlType
        Get
            Return _component
        End Get
    End Property

    Private _componentAddition As List(Of XmlType)
    Friend ReadOnly Property ComponentAddition As List(Of XmlType)
        Get
            Return _componentAddition
        End Get
    End Property

    ''' <summary>
    ''' Set from the root node's NAME attribute, or from its element name when that attribute is
    ''' missing or empty.
    ''' </summary>
    Private _mainNodeName As String
    Friend ReadOnly Property MainNodeName As String
        Get
            Return _mainNodeName
        End Get
    End Property

#End Region
#Region "Methoden"

    Friend Overrides Sub Init(xmlDoc As XmlDocument, nodeRoot As XmlElement, nodeErpStd As XmlElement, xmlRootNode As String)
        MyBase.Init(xmlDoc, nodeRoot, nodeErpStd, xmlRootNode)

        ' Exactly one root node must match; zero or several matches raise an ApplicationException
        ' with a localized message naming the path.
        Dim mainNodeList As XmlNodeList = nodeRoot.SelectNodes(xmlRootNode)
        Select Case mainNodeList.Count
            Case 0
                Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMissingNode, xmlRootNode))
            Case 1
                Dim mainNode As XmlElement = CType(mainNodeList.Item(0), XmlElement)

                _mainNodeName = mainNode.GetAttribute("NAME")
                If String.IsNullOrEmpty(_mainNodeName) Then _mainNodeName = mainNode.Name

                ' Each level is read by a path relative to the root node, so the deeper levels
                ' repeat their parent path.
                _productionOrder = New XmlType : ReadNode(_productionOrder, mainNode, "Produktionsauftrag")
                ' SelectSingleNode takes only the first matching element. Excluding the next
                ' nested level keeps it from also showing up as an addition of its parent.
                _productionOrderAddition = New List(Of XmlType) : ReadZusatz(_productionOrderAddition, mainNode.SelectSingleNode("Produktionsauftrag"), New List(Of String) From {"parameter", "Positionen"})

                _position = New XmlType : ReadNode(_position, mainNode, "Produktionsauftrag/Positionen")
                _positionAddition = New List(Of XmlType) : ReadZusatz(_positionAddition, mainNode.SelectSingleNode("Produktionsauftrag/Positionen"), New List(Of String) From {"parameter", "Komponenten"})

                _component = New XmlType : ReadNode(_component, mainNode, "Produktionsauftrag/Positionen/Komponenten")
                _componentAddition = New List(Of XmlType) : ReadZusatz(_componentAddition, mainNode.SelectSingleNode("Produktionsauftrag/Positionen/Komponenten"), New List(Of String) From {"parameter"})
            Case Else
                Throw New ApplicationException(String.Format(My.Resources.Language.Postprocessor_Msg_WrongXmlFormatMoreThanOneNode, xmlRootNode))
        End Select

        mainNodeList = Nothing

    End Sub

    ''' <summary>
    ''' Walks only the element children of node and skips any whose name is in ignorelist, ignoring
    ''' case. Each remaining element is read with an empty path and appended. For children A,
    ''' parameter and B, two entries are added in order: A, then B. A null node or one with no
    ''' children leaves the list unchanged.
    ''' </summary>
    Private Sub ReadZusatz(xmlTypeList As List(Of XmlType), node As XmlNode, ignorelist As List(Of String))
        If node IsNot Nothing AndAlso node.HasChildNodes Then
            For Each childNode As XmlNode In node.ChildNodes
                Dim childElement As XmlElement = TryCast(childNode, XmlElement)
                If childElement IsNot Nothing AndAlso Not ignorelist.Contains(childElement.Name, StringComparer.OrdinalIgnoreCase) Then
                    Dim xmlType As New XmlType
                    ReadNode(xmlType, childElement, "")
                    xmlTypeList.Add(xmlType)
                End If
            Next
        End If
    End Sub

#End Region
End Class
End Namespace
