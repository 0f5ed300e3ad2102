' Stand-in for Aga.Controls' tree list (Aga.Controls.Tree.TreeViewAdv, TreeNodeAdv,
' TreeNodeAdvMouseEventArgs): the model's nodes as rows of a ListView in details view, one row a
' node under an expanded parent, indented by level; each column shows the text of the node
' controls set on it, the first column the node's icon.
Imports System.Collections.ObjectModel
Imports Aga.Controls.Tree.NodeControls

Namespace Aga.Controls.Tree

    Public Class TreeNodeAdv
        Public Property Tag As Object
        Public Property IsExpanded As Boolean
        Public ReadOnly Property Level As Integer
        Public ReadOnly Property Children As New Collection(Of TreeNodeAdv)

        Friend Sub New(tag As Object, level As Integer)
            Me.Tag = tag
            Me.Level = level
        End Sub
    End Class

    Public Class TreeNodeAdvMouseEventArgs
        Inherits MouseEventArgs
        Public Property Node As TreeNodeAdv

        Public Sub New(args As MouseEventArgs)
            MyBase.New(args.Button, args.Clicks, args.X, args.Y, args.Delta)
        End Sub
    End Class

    Public Class TreeViewAdv
        Inherits Control

        Private ReadOnly _list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .HideSelection = False, .MultiSelect = False}
        Private ReadOnly _images As New ImageList
        Private _model As TreeModel
        Private ReadOnly _roots As New List(Of TreeNodeAdv)

        Public ReadOnly Property Columns As New Collection(Of TreeColumn)
        Public ReadOnly Property NodeControls As New Collection(Of NodeControl)
        Public Property UseColumns As Boolean
        ''' <summary>
        ''' Stored but never read in this stub, so no tooltips appear; Aga's TreeViewAdv falls back
        ''' to this provider for the tooltip text of node controls.
        ''' </summary>
        Public Property DefaultToolTipProvider As Object
        ''' <summary>
        ''' DragDropMarkColor and LineColor are never drawn in this stub, which shows neither drop
        ''' marks nor tree lines; Aga's TreeViewAdv paints both in these colours.
        ''' </summary>
        Public Property DragDropMarkColor As Color
        Public Property LineColor As Color

        Public Event NodeMouseDoubleClick As EventHandler(Of TreeNodeAdvMouseEventArgs)

        Public Sub New()
            _list.SmallImageList = _images
            Controls.Add(_list)
            AddHandler _list.MouseDoubleClick, Sub(s, e)
                                                   Dim item = _list.GetItemAt(e.X, e.Y)
                                                   If item IsNot Nothing Then RaiseEvent NodeMouseDoubleClick(Me, New TreeNodeAdvMouseEventArgs(e) With {.Node = CType(item.Tag, TreeNodeAdv)})
                                               End Sub
        End Sub

        Public Property FullRowSelect As Boolean
            Get
                Return _list.FullRowSelect
            End Get
            Set(value As Boolean)
                _list.FullRowSelect = value
            End Set
        End Property

        Public Property BorderStyle As BorderStyle
            Get
                Return _list.BorderStyle
            End Get
            Set(value As BorderStyle)
                _list.BorderStyle = value
            End Set
        End Property

        ''' <summary>Setting a model shows its top-level nodes, collapsed.</summary>
        Public Property Model As TreeModel
            Get
                Return _model
            End Get
            Set(value As TreeModel)
                ' The model is read only once, here: nodes the model adds, removes or changes
                ' later are not shown until Model is set again, whereas Aga's TreeViewAdv follows
                ' the model's change events.
                _model = value
                _roots.Clear()
                If value IsNot Nothing Then _roots.AddRange(value.Nodes.Select(Function(n) Wrap(n, 0)))
                ShowRows()
            End Set
        End Property

        Private Shared Function Wrap(node As Node, level As Integer) As TreeNodeAdv
            Dim t As New TreeNodeAdv(node, level)
            For Each c In node.Nodes
                t.Children.Add(Wrap(c, level + 1))
            Next
            Return t
        End Function

        Public Property SelectedNode As TreeNodeAdv
            Get
                Return If(_list.SelectedItems.Count = 0, Nothing, CType(_list.SelectedItems(0).Tag, TreeNodeAdv))
            End Get
            Set(value As TreeNodeAdv)
                For Each item As ListViewItem In _list.Items
                    item.Selected = item.Tag Is value
                Next
            End Set
        End Property

        Public Sub ExpandAll()
            Dim expand As Action(Of IEnumerable(Of TreeNodeAdv)) = Nothing
            expand = Sub(nodes)
                         For Each n In nodes
                             n.IsExpanded = True
                             expand(n.Children)
                         Next
                     End Sub
            expand(_roots)
            ShowRows()
        End Sub

        ''' <summary>The columns shown: the tree's columns, or one column for all node controls.</summary>
        Private Function ShownColumns() As List(Of TreeColumn)
            If UseColumns AndAlso Columns.Count > 0 Then Return Columns.ToList
            Return New List(Of TreeColumn) From {Nothing}
        End Function

        Private Sub ShowRows()
            Dim selected = SelectedNode
            Dim cols = ShownColumns()
            _list.BeginUpdate()
            _list.Items.Clear()
            _list.Columns.Clear()
            _images.Images.Clear()
            For Each c In cols
                _list.Columns.Add(If(c Is Nothing, "", c.Header), If(c Is Nothing, Math.Max(Width - 4, 50), c.Width))
            Next
            Dim add As Action(Of IEnumerable(Of TreeNodeAdv)) = Nothing
            add = Sub(nodes)
                      For Each n In nodes
                          Dim texts = cols.Select(Function(c) String.Join(" ", NodeControls.OfType(Of NodeTextBox).Where(Function(nc) c Is Nothing OrElse nc.ParentColumn Is c).Select(Function(nc) Convert.ToString(nc.GetValue(n.Tag))).Where(Function(t) t <> ""))).ToArray
                          Dim item As New ListViewItem(texts) With {.Tag = n, .IndentCount = n.Level}
                          Dim icon = NodeControls.OfType(Of NodeIcon).Select(Function(nc) TryCast(nc.GetValue(n.Tag), Image)).FirstOrDefault(Function(i) i IsNot Nothing)
                          If icon IsNot Nothing Then
                              _images.Images.Add(icon)
                              item.ImageIndex = _images.Images.Count - 1
                          End If
                          _list.Items.Add(item)
                          item.Selected = n Is selected
                          If n.IsExpanded Then add(n.Children)
                      Next
                  End Sub
            add(_roots)
            _list.EndUpdate()
        End Sub

    End Class

End Namespace
