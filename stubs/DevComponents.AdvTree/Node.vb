' Stand-in for DevComponents.AdvTree.Node (DevComponents.AdvTree): a row of the tree with its cells
' (cell 0 is the node's own text) and its child nodes.
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Partial Public Class Node

        Private _expanded As Boolean
        Private _style As ElementStyle

        Public Sub New()
            Cells = New CellCollection(Me)
            Nodes = New NodeCollection(Me)
            Cells.Add(New Cell())
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Nodes As NodeCollection
        Public Property Name As String = ""
        Public Property Tag As Object
        ''' <summary>The data item a bound node was created for.</summary>
        Public Property DataKey As Object
        Public Property Tooltip As String = ""
        Public Property DragDropEnabled As Boolean = True
        Public Property Editable As Boolean = True
        Public Property ImageKey As String = ""
        Public Property ImageIndex As Integer = -1
        Public Property ImageAlignment As eCellPartAlignment = eCellPartAlignment.Default
        Public Property Selectable As Boolean = True

        ''' <summary>The collection that holds this node (a parent's Nodes or the tree's Nodes).</summary>
        Friend Property OwnerCollection As NodeCollection

        Public Property Text As String
            Get
                Return Cells(0).Text
            End Get
            Set(value As String)
                Cells(0).Text = value
            End Set
        End Property

        Public Property Style As ElementStyle
            Get
                Return _style
            End Get
            Set(value As ElementStyle)
                _style = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return If(OwnerCollection Is Nothing, Nothing, OwnerCollection.ParentNode)
            End Get
        End Property

        ''' <summary>The tree that shows this node, Nothing while the node is in no tree.</summary>
        Public ReadOnly Property TreeControl As AdvTree
            Get
                Dim n As Node = Me
                While n.Parent IsNot Nothing
                    n = n.Parent
                End While
                Return If(n.OwnerCollection Is Nothing, Nothing, n.OwnerCollection.Tree)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(OwnerCollection Is Nothing, -1, OwnerCollection.IndexOf(Me))
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return If(Parent Is Nothing, 0, Parent.Level + 1)
            End Get
        End Property

        Public ReadOnly Property NextNode As Node
            Get
                Dim i = Index
                If i < 0 OrElse i + 1 >= OwnerCollection.Count Then Return Nothing
                Return OwnerCollection(i + 1)
            End Get
        End Property

        Public ReadOnly Property PrevNode As Node
            Get
                Dim i = Index
                If i <= 0 Then Return Nothing
                Return OwnerCollection(i - 1)
            End Get
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Dim tree = TreeControl
                Return tree IsNot Nothing AndAlso tree.SelectedNodes.Contains(Me)
            End Get
        End Property

        ''' <summary>The cell last clicked in this node, when the tree selects per cell.</summary>
        Public Property SelectedCell As Cell

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                _expanded = value
                Invalidate()
            End Set
        End Property

        Public Sub Expand()
            Expand(eTreeAction.Code)
        End Sub

        Public Sub Expand(action As eTreeAction)
            Dim tree = TreeControl
            If tree Is Nothing Then
                Expanded = True
            Else
                tree.SetExpanded(Me, True, action)
            End If
        End Sub

        Public Sub Collapse()
            Collapse(eTreeAction.Code)
        End Sub

        Public Sub Collapse(action As eTreeAction)
            Dim tree = TreeControl
            If tree Is Nothing Then
                Expanded = False
            Else
                tree.SetExpanded(Me, False, action)
            End If
        End Sub

        Public Sub Toggle()
            If Expanded Then Collapse(eTreeAction.Code) Else Expand(eTreeAction.Code)
        End Sub

        Public Sub ExpandAll()
            For Each n As Node In Nodes
                n.ExpandAll()
            Next
            Expanded = True
        End Sub

        ''' <summary>Expands every parent so the node is shown, and scrolls it into view.</summary>
        Public Sub EnsureVisible()
            Dim p = Parent
            While p IsNot Nothing
                p.Expanded = True
                p = p.Parent
            End While
            TreeControl?.ScrollIntoView(Me)
        End Sub

        Public Sub Remove()
            OwnerCollection?.Remove(Me)
        End Sub

        Friend Sub Invalidate()
            TreeControl?.Invalidate()
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

End Namespace
