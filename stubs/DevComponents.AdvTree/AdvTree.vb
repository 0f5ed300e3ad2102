' Stand-in for DevComponents.AdvTree.AdvTree (DevComponents.AdvTree): a tree with columns, painted on
' a plain WinForms Control with its own scroll bars. It shows nodes and their cells (text, check box, image, hosted
' control), binds to a list through DataSource and ParentFieldNames, selects one or several nodes,
' expands and collapses, edits cells in place, drags and drops nodes and raises the events of the
' real control.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    <ToolboxItem(True)>
    Partial Public Class AdvTree
        Inherits Control
        Implements ISupportInitialize

        Private Const Indent As Integer = 16
        Private Const MinColumnWidth As Integer = 8

        Private _dataSource As Object
        Private _boundList As IBindingList
        Private _primary As Node
        Private _suppressSelection As Integer
        Private _initializing As Boolean
        Private _mouseDownPoint As Point
        Private _mouseDownNode As Node
        Private _dropMarker As Rectangle = Rectangle.Empty
        Private _lastTipTarget As Object
        Private ReadOnly _tip As New ToolTip()
        Private WithEvents _editor As TextBox
        Private _editCell As Cell
        Private WithEvents _vScroll As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}
        Private WithEvents _hScroll As New HScrollBar With {.Dock = DockStyle.Bottom, .Visible = False}

        Public Event DataNodeCreated As EventHandler(Of DataNodeEventArgs)
        Public Event DataSourceChanged As EventHandler
        Public Event SelectionChanged As EventHandler
        Public Event NodeClick As EventHandler(Of TreeNodeMouseEventArgs)
        Public Event NodeDoubleClick As EventHandler(Of TreeNodeMouseEventArgs)
        Public Event BeforeExpand As EventHandler(Of AdvTreeNodeCancelEventArgs)
        Public Event AfterExpand As EventHandler(Of AdvTreeNodeEventArgs)
        Public Event BeforeCollapse As EventHandler(Of AdvTreeNodeCancelEventArgs)
        Public Event AfterCollapse As EventHandler(Of AdvTreeNodeEventArgs)
        Public Event BeforeCheck As EventHandler(Of AdvTreeCellBeforeCheckEventArgs)
        Public Event AfterCheck As EventHandler(Of AdvTreeCellEventArgs)
        Public Event BeforeCellEdit As EventHandler(Of CellEditEventArgs)
        Public Event AfterCellEdit As EventHandler(Of CellEditEventArgs)
        Public Event BeforeNodeDragStart As EventHandler(Of AdvTreeNodeCancelEventArgs)
        Public Event NodeDragFeedback As EventHandler(Of TreeDragFeedbackEventArgs)
        Public Event BeforeNodeDrop As EventHandler(Of TreeDragDropEventArgs)
        Public Event AfterNodeDrop As EventHandler(Of TreeDragDropEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            Nodes = New NodeCollection(Me, True)
            SelectedNodes = New NodeCollection(Me, False)
            Columns = New ColumnHeaderCollection(Me)
            Styles = New ElementStyleCollection()
            BackgroundStyle = New ElementStyle()
            AddHandler SelectedNodes.Changed, AddressOf SelectedNodes_Changed
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
            BackColor = SystemColors.Window
        End Sub

#Region "Properties"
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Nodes As NodeCollection
        <Browsable(False)>
        Public ReadOnly Property SelectedNodes As NodeCollection
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Columns As ColumnHeaderCollection
        Public ReadOnly Property Styles As ElementStyleCollection
        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public Property NodeStyle As ElementStyle
        Public Property ColumnStyleNormal As ElementStyle
        ''' <summary>
        ''' Stored but never drawn in this stub, so no lines join parents to their children; AdvTree
        ''' draws its node connector lines with it.
        ''' </summary>
        Public Property NodesConnector As NodeConnector
        Public Property ImageList As ImageList
        Public Property CheckBoxImageChecked As Image
        Public Property CheckBoxImageUnChecked As Image
        Public Property ParentFieldNames As String = ""
        Public Property PathSeparator As String = "\"
        Public Property LicenseKey As String = ""
        Public Property MultiSelect As Boolean
        ''' <summary>
        ''' Never checked in this stub: Ctrl and Shift clicks can select nodes under different
        ''' parents, which AdvTree's SameParent rule does not allow.
        ''' </summary>
        Public Property MultiSelectRule As eMultiSelectRule = eMultiSelectRule.SameParent
        Public Property SelectionPerCell As Boolean
        Public Property SelectionBoxStyle As eSelectionStyle = eSelectionStyle.HighlightCells
        ''' <summary>
        ''' Never read in this stub: a selected node's whole row is highlighted even when this is
        ''' False, whereas AdvTree then highlights only the node's own content.
        ''' </summary>
        Public Property FullRowSelect As Boolean = True
        Public Property CellEdit As Boolean
        Public Property DragDropEnabled As Boolean = True
        Public Property DragDropNodeCopyEnabled As Boolean = True
        Public Property GridRowLines As Boolean
        Public Property GridColumnLines As Boolean = True
        Public Property GridLinesColor As Color = Color.Empty
        Public Property PaintDragDropInsertMarker As Boolean = True
        Public Property ColumnsVisible As Boolean = True
        ''' <summary>The node under the mouse pointer, Nothing over empty space.</summary>
        <Browsable(False)>
        Public ReadOnly Property MouseOverNode As Node

        <Browsable(False)>
        Public ReadOnly Property IsCellEditing As Boolean
            Get
                Return _editor IsNot Nothing AndAlso _editor.Visible
            End Get
        End Property

        ''' <summary>The list the nodes are built from; an IBindingList is followed as it changes.</summary>
        <Browsable(False)>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If _boundList IsNot Nothing Then RemoveHandler _boundList.ListChanged, AddressOf BoundList_ListChanged
                _dataSource = value
                _boundList = TryCast(If(TypeOf value Is IListSource, DirectCast(value, IListSource).GetList(), value), IBindingList)
                If _boundList IsNot Nothing Then AddHandler _boundList.ListChanged, AddressOf BoundList_ListChanged
                OnDataSourceChanged(EventArgs.Empty)
            End Set
        End Property

        <Browsable(False)>
        Public Property SelectedNode As Node
            Get
                If _primary IsNot Nothing AndAlso SelectedNodes.Contains(_primary) Then Return _primary
                Return If(SelectedNodes.Count > 0, SelectedNodes(0), Nothing)
            End Get
            Set(value As Node)
                SelectNode(value, eTreeAction.Code)
            End Set
        End Property

        Private ReadOnly Property RowHeight As Integer
            Get
                Return Math.Max(18, Font.Height + 5)
            End Get
        End Property

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return If(ColumnsVisible AndAlso Columns.Count > 0, RowHeight + 2, 0)
            End Get
        End Property
#End Region

#Region "Methods"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            EndCellEditing(True)
            Invalidate()
        End Sub

        ''' <summary>
        ''' Empty in this stub, so every change between BeginUpdate and EndUpdate still repaints and
        ''' lays out at once; AdvTree holds off layout and painting until EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            Invalidate()
        End Sub

        ''' <summary>Rebuilds the nodes from DataSource, so they show the items' current values.</summary>
        Public Overridable Sub RefreshItems()
            BuildFromDataSource()
        End Sub

        Protected Overridable Sub OnDataSourceChanged(e As EventArgs)
            RaiseEvent DataSourceChanged(Me, e)
            BuildFromDataSource()
        End Sub

        Public Sub SelectNode(node As Node, action As eTreeAction)
            If Not AllowNodeSelect(node, action) Then Return
            _suppressSelection += 1
            Try
                SelectedNodes.Clear()
                If node IsNot Nothing Then SelectedNodes.Add(node)
            Finally
                _suppressSelection -= 1
            End Try
            _primary = node
            If node IsNot Nothing Then node.EnsureVisible()
            OnSelectionChanged()
        End Sub

        Public Sub ExpandAll()
            For Each n As Node In AllNodes(Nodes)
                If n.HasChildNodes Then n.Expanded = True
            Next
            UpdateScroll()
        End Sub

        Public Sub CollapseAll()
            For Each n As Node In AllNodes(Nodes)
                n.Expanded = False
            Next
            UpdateScroll()
        End Sub

        ''' <summary>The cell at a point of the control, Nothing outside every cell.</summary>
        Public Function GetCellAt(x As Integer, y As Integer) As Cell
            Dim node = GetNodeAt(y)
            If node Is Nothing Then Return Nothing
            Dim ci = GetColumnAt(x)
            If ci < 0 OrElse ci >= node.Cells.Count Then Return Nothing
            Return node.Cells(ci)
        End Function

        Public Function GetNodeAt(x As Integer, y As Integer) As Node
            Return GetNodeAt(y)
        End Function

        Public Function GetNodeAt(y As Integer) As Node
            Dim rows = VisibleRows()
            If y < HeaderHeight OrElse y >= ViewSize.Height Then Return Nothing
            Dim i = (y - HeaderHeight - Offset.Y) \ RowHeight
            If i < 0 OrElse i >= rows.Count Then Return Nothing
            Return rows(i)
        End Function

        ''' <summary>Starts editing the cell, as a double click or F2 does.</summary>
        Public Sub EditCell(cell As Cell, action As eTreeAction)
            BeginCellEdit(cell, action)
        End Sub

        Public Sub EndCellEditing(cancel As Boolean)
            If Not IsCellEditing Then Return
            Dim cell = _editCell
            Dim text = _editor.Text
            _editor.Visible = False
            _editCell = Nothing
            If cancel OrElse cell Is Nothing Then Return
            Dim e As New CellEditEventArgs(cell, eTreeAction.Keyboard, text)
            RaiseEvent AfterCellEdit(Me, e)
            If e.Cancel Then Return
            WriteBack(cell, e.NewText)
            cell.Text = e.NewText
        End Sub

        Friend Sub SetExpanded(node As Node, expand As Boolean, action As eTreeAction)
            If node.Expanded = expand Then Return
            Dim ce As New AdvTreeNodeCancelEventArgs(action, node)
            If expand Then RaiseEvent BeforeExpand(Me, ce) Else RaiseEvent BeforeCollapse(Me, ce)
            If ce.Cancel Then Return
            node.Expanded = expand
            If expand Then RaiseEvent AfterExpand(Me, New AdvTreeNodeEventArgs(action, node)) Else RaiseEvent AfterCollapse(Me, New AdvTreeNodeEventArgs(action, node))
            UpdateScroll()
        End Sub

        Friend Sub ScrollIntoView(node As Node)
            Dim i = VisibleRows().IndexOf(node)
            If i < 0 Then Return
            UpdateScroll()
            Dim top = i * RowHeight
            Dim visibleHeight = ViewSize.Height - HeaderHeight
            Dim y = -Offset.Y
            If top < y Then
                ScrollTo(_vScroll, top)
            ElseIf top + RowHeight > y + visibleHeight Then
                ScrollTo(_vScroll, top + RowHeight - visibleHeight)
            End If
            Invalidate()
        End Sub

        Friend Sub AutoSizeColumn(column As ColumnHeader)
            Dim ci = Columns.IndexOf(column)
            If ci < 0 Then Return
            Dim w = TextRenderer.MeasureText(column.Text, Font).Width + 8
            For Each n As Node In AllNodes(Nodes)
                If ci < n.Cells.Count Then
                    Dim cw = TextRenderer.MeasureText(n.Cells(ci).Text, Font).Width + 8
                    If ci = 0 Then cw += (n.Level + 1) * Indent + 20
                    w = Math.Max(w, cw)
                End If
            Next
            column.Width.Absolute = Math.Max(w, column.MinimumWidth)
            UpdateScroll()
        End Sub
#End Region

#Region "Data binding"
        Private Sub BoundList_ListChanged(sender As Object, e As ListChangedEventArgs)
            ' A change to one item's property only repaints here, so its cells keep their old text
            ' until the nodes are rebuilt; AdvTree refreshes the changed node's cells from the
            ' item.
            If e.ListChangedType = ListChangedType.ItemChanged AndAlso e.PropertyDescriptor IsNot Nothing Then
                Invalidate()
                Return
            End If
            BuildFromDataSource()
        End Sub

        Private Function GetItems() As IEnumerable
            Dim ds = _dataSource
            If TypeOf ds Is IListSource Then ds = DirectCast(ds, IListSource).GetList()
            Return TryCast(ds, IEnumerable)
        End Function

        Private Shared Function GetFieldValue(item As Object, field As String) As Object
            If item Is Nothing OrElse String.IsNullOrEmpty(field) Then Return Nothing
            Dim prop = TypeDescriptor.GetProperties(item).Find(field, True)
            If prop Is Nothing Then Return Nothing
            Dim v = prop.GetValue(item)
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Function

        ''' <summary>Builds one node per item, nests them by ParentFieldNames ("Key, Parent") and
        ''' raises DataNodeCreated for each, in list order. Selected items stay selected.</summary>
        Private Sub BuildFromDataSource()
            EndCellEditing(True)
            Dim selectedKeys = SelectedNodes.Where(Function(n) n.DataKey IsNot Nothing).Select(Function(n) n.DataKey).ToList()
            Dim primaryKey = SelectedNode?.DataKey
            _suppressSelection += 1
            Dim created As New List(Of Node)
            Try
                SelectedNodes.Clear()
                For Each n As Node In AllNodes(Nodes)
                    For Each c As Cell In n.Cells
                        If c.HostedControl IsNot Nothing Then c.HostedControl.Visible = False
                    Next
                Next
                Nodes.Clear()
                Dim items = GetItems()
                If items IsNot Nothing Then
                    Dim fields = If(ParentFieldNames, "").Split(","c).Select(Function(s) s.Trim()).ToArray()
                    Dim keyField = If(fields.Length > 1, fields(0), "")
                    Dim parentField = If(fields.Length > 1, fields(1), "")
                    Dim byKey As New Dictionary(Of Object, Node)
                    For Each item In items
                        Dim node As New Node With {.DataKey = item}
                        For ci = 0 To Math.Max(Columns.Count, 1) - 1
                            If ci > 0 Then node.Cells.Add(New Cell())
                            If ci < Columns.Count Then
                                Dim v = GetFieldValue(item, Columns(ci).DataFieldName)
                                node.Cells(ci).Text = If(v Is Nothing, "", v.ToString())
                                If TypeOf v Is Boolean Then node.Cells(ci).Checked = CBool(v)
                            Else
                                node.Text = item.ToString()
                            End If
                        Next
                        created.Add(node)
                        If keyField.Length > 0 Then
                            Dim key = GetFieldValue(item, keyField)
                            If key IsNot Nothing AndAlso Not byKey.ContainsKey(key) Then byKey.Add(key, node)
                        End If
                    Next
                    For Each node In created
                        Dim parentKey = If(parentField.Length > 0, GetFieldValue(node.DataKey, parentField), Nothing)
                        Dim parent As Node = Nothing
                        If parentKey IsNot Nothing AndAlso byKey.TryGetValue(parentKey, parent) AndAlso parent IsNot node Then
                            parent.Nodes.Add(node)
                        Else
                            Nodes.Add(node)
                        End If
                    Next
                    For Each node In created
                        RaiseEvent DataNodeCreated(Me, New DataNodeEventArgs(node, node.DataKey))
                    Next
                End If
                For Each node In created
                    If selectedKeys.Contains(node.DataKey) Then SelectedNodes.Add(node)
                    If node.DataKey Is primaryKey Then _primary = node
                Next
            Finally
                _suppressSelection -= 1
            End Try
            If SelectedNodes.Count <> selectedKeys.Count Then OnSelectionChanged()
            UpdateScroll()
            Invalidate()
        End Sub

        ''' <summary>An edited cell of a bound node writes its text back to the item's field.</summary>
        Private Sub WriteBack(cell As Cell, text As String)
            Dim node = cell.Parent
            If node Is Nothing OrElse node.DataKey Is Nothing Then Return
            Dim ci = node.Cells.IndexOf(cell)
            If ci < 0 OrElse ci >= Columns.Count OrElse String.IsNullOrEmpty(Columns(ci).DataFieldName) Then Return
            Dim prop = TypeDescriptor.GetProperties(node.DataKey).Find(Columns(ci).DataFieldName, True)
            If prop Is Nothing OrElse prop.IsReadOnly Then Return
            Try
                prop.SetValue(node.DataKey, If(prop.PropertyType Is GetType(String), text, prop.Converter.ConvertFromString(text)))
            Catch ex As Exception
            End Try
        End Sub
#End Region

#Region "Layout"
        Friend Shared Iterator Function AllNodes(collection As NodeCollection) As IEnumerable(Of Node)
            For Each n As Node In collection.ToList()
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function

        Private Function VisibleRows() As List(Of Node)
            Dim rows As New List(Of Node)
            AddVisible(Nodes, rows)
            Return rows
        End Function

        Private Shared Sub AddVisible(collection As NodeCollection, rows As List(Of Node))
            For Each n As Node In collection
                If Not n.Visible Then Continue For
                rows.Add(n)
                If n.Expanded Then AddVisible(n.Nodes, rows)
            Next
        End Sub

        ''' <summary>Left edge and width of each column (one column of full width when there are none).</summary>
        Private Function ColumnBounds() As List(Of Rectangle)
            Dim result As New List(Of Rectangle)
            If Columns.Count = 0 Then
                result.Add(New Rectangle(0, 0, Math.Max(ViewSize.Width, 50), 0))
                Return result
            End If
            Dim x = 0
            Dim fixedWidth = Columns.Where(Function(c) c.Visible AndAlso Not c.StretchToFill).Sum(Function(c) Math.Max(c.Width.Absolute, MinColumnWidth))
            For Each c As ColumnHeader In Columns
                If Not c.Visible Then
                    result.Add(Rectangle.Empty)
                    Continue For
                End If
                Dim w = Math.Max(c.Width.Absolute, Math.Max(c.MinimumWidth, MinColumnWidth))
                If c.StretchToFill Then w = Math.Max(w, ViewSize.Width - fixedWidth)
                result.Add(New Rectangle(x, 0, w, 0))
                x += w
            Next
            Return result
        End Function

        Private Function GetColumnAt(x As Integer) As Integer
            Dim bounds = ColumnBounds()
            Dim px = x - Offset.X
            For i = 0 To bounds.Count - 1
                If bounds(i).Width > 0 AndAlso px >= bounds(i).Left AndAlso px < bounds(i).Right Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The scroll position as the offset of the content (zero or negative).</summary>
        Private ReadOnly Property Offset As Point
            Get
                Return New Point(If(_hScroll.Visible, -_hScroll.Value, 0), If(_vScroll.Visible, -_vScroll.Value, 0))
            End Get
        End Property

        ''' <summary>The client area without the scroll bars.</summary>
        Private ReadOnly Property ViewSize As Size
            Get
                Return New Size(ClientSize.Width - If(_vScroll.Visible, _vScroll.Width, 0), ClientSize.Height - If(_hScroll.Visible, _hScroll.Height, 0))
            End Get
        End Property

        Private Shared Sub ScrollTo(bar As ScrollBar, value As Integer)
            bar.Value = Math.Max(bar.Minimum, Math.Min(value, bar.Maximum - bar.LargeChange + 1))
        End Sub

        ''' <summary>Shows the scroll bars the content needs and sets their ranges.</summary>
        Private Sub UpdateScroll()
            If _initializing Then Return
            Dim contentHeight = HeaderHeight + VisibleRows().Count * RowHeight
            Dim bounds = ColumnBounds()
            Dim contentWidth = If(Columns.Count = 0, 0, bounds.Max(Function(b) b.Right))
            Dim needV = contentHeight > ClientSize.Height
            Dim needH = contentWidth > ClientSize.Width - If(needV, _vScroll.Width, 0)
            If needH AndAlso Not needV Then needV = contentHeight > ClientSize.Height - _hScroll.Height
            SetBar(_vScroll, needV, contentHeight - HeaderHeight, ClientSize.Height - HeaderHeight - If(needH, _hScroll.Height, 0), RowHeight)
            SetBar(_hScroll, needH, contentWidth, ClientSize.Width - If(needV, _vScroll.Width, 0), 20)
            Invalidate()
        End Sub

        Private Shared Sub SetBar(bar As ScrollBar, visible As Boolean, content As Integer, view As Integer, smallChange As Integer)
            If Not visible Then
                bar.Value = 0
                bar.Visible = False
                Return
            End If
            bar.Minimum = 0
            bar.Maximum = Math.Max(0, content)
            bar.LargeChange = Math.Max(1, view)
            bar.SmallChange = smallChange
            If bar.Value > Math.Max(0, bar.Maximum - bar.LargeChange + 1) Then bar.Value = Math.Max(0, bar.Maximum - bar.LargeChange + 1)
            bar.Visible = True
        End Sub

        Private Sub Scroll_ValueChanged(sender As Object, e As EventArgs) Handles _vScroll.ValueChanged, _hScroll.ValueChanged
            EndCellEditing(False)
            Invalidate()
        End Sub

        Private Function RowRectangle(rowIndex As Integer) As Rectangle
            Return New Rectangle(0, HeaderHeight + rowIndex * RowHeight + Offset.Y, ViewSize.Width, RowHeight)
        End Function

        Private Function GlyphRectangle(node As Node, row As Rectangle, col0 As Rectangle) As Rectangle
            Return New Rectangle(col0.Left + Offset.X + node.Level * Indent + 3, row.Top + (row.Height - 9) \ 2, 9, 9)
        End Function

        Private Function CheckBoxRectangle(cell As Cell, cellRect As Rectangle) As Rectangle
            Dim size = 13
            Dim x = cellRect.Left + 2
            If cell.CheckBoxAlignment = eCellPartAlignment.MiddleCenter Then x = cellRect.Left + (cellRect.Width - size) \ 2
            Return New Rectangle(x, cellRect.Top + (cellRect.Height - size) \ 2, size, size)
        End Function

        ''' <summary>The rectangle of a cell's content (after indentation, glyph and image in column 0).</summary>
        Private Function CellRectangle(node As Node, ci As Integer, row As Rectangle, bounds As List(Of Rectangle)) As Rectangle
            Dim b = bounds(ci)
            Dim r As New Rectangle(b.Left + Offset.X, row.Top, b.Width, row.Height)
            If ci = 0 Then
                Dim offset = node.Level * Indent + Indent
                If NodeImage(node) IsNot Nothing Then offset += 18
                r = New Rectangle(r.Left + offset, r.Top, Math.Max(0, r.Width - offset), r.Height)
            End If
            Return r
        End Function

        Private Function NodeImage(node As Node) As Image
            If ImageList Is Nothing Then Return Nothing
            If Not String.IsNullOrEmpty(node.ImageKey) AndAlso ImageList.Images.ContainsKey(node.ImageKey) Then Return ImageList.Images(node.ImageKey)
            If node.ImageIndex >= 0 AndAlso node.ImageIndex < ImageList.Images.Count Then Return ImageList.Images(node.ImageIndex)
            Return Nothing
        End Function
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim rows = VisibleRows()
            Dim bounds = ColumnBounds()
            Dim lineColor = If(GridLinesColor.IsEmpty, SystemColors.ControlLight, GridLinesColor)
            Dim hosted As New HashSet(Of Control)
            For i = 0 To rows.Count - 1
                Dim row = RowRectangle(i)
                If row.Bottom < HeaderHeight OrElse row.Top > ViewSize.Height Then Continue For
                PaintRow(g, rows(i), row, bounds, hosted)
                If GridRowLines Then
                    Using p As New Pen(lineColor)
                        g.DrawLine(p, row.Left, row.Bottom - 1, row.Right, row.Bottom - 1)
                    End Using
                End If
            Next
            ' Hosted controls of rows that are not shown are hidden.
            For Each c As Control In Controls
                If c IsNot _editor AndAlso c IsNot _vScroll AndAlso c IsNot _hScroll AndAlso Not hosted.Contains(c) Then c.Visible = False
            Next
            If GridColumnLines AndAlso Columns.Count > 0 Then
                Using p As New Pen(lineColor)
                    For Each b In bounds
                        If b.Width > 0 Then g.DrawLine(p, b.Right + Offset.X - 1, HeaderHeight, b.Right + Offset.X - 1, HeaderHeight + rows.Count * RowHeight + Offset.Y)
                    Next
                End Using
            End If
            If Not _dropMarker.IsEmpty Then
                Using p As New Pen(Color.Black, 2)
                    If _dropMarker.Height = 0 Then
                        g.DrawLine(p, _dropMarker.Left, _dropMarker.Top, _dropMarker.Right, _dropMarker.Top)
                    Else
                        g.DrawRectangle(p, _dropMarker)
                    End If
                End Using
            End If
            PaintHeader(g, bounds)
        End Sub

        Private Sub PaintHeader(g As Graphics, bounds As List(Of Rectangle))
            If HeaderHeight = 0 Then Return
            g.FillRectangle(SystemBrushes.Control, 0, 0, ViewSize.Width, HeaderHeight)
            For ci = 0 To Columns.Count - 1
                Dim b = bounds(ci)
                If b.Width = 0 Then Continue For
                Dim r As New Rectangle(b.Left + Offset.X, 0, b.Width, HeaderHeight)
                ControlPaint.DrawBorder3D(g, r, Border3DStyle.Etched)
                TextRenderer.DrawText(g, Columns(ci).Text, Font, Rectangle.Inflate(r, -3, 0), SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            Next
        End Sub

        Private Function StyleOf(node As Node) As ElementStyle
            Return If(node.Style, NodeStyle)
        End Function

        Private Sub PaintRow(g As Graphics, node As Node, row As Rectangle, bounds As List(Of Rectangle), hosted As HashSet(Of Control))
            Dim style = StyleOf(node)
            Dim selected = SelectedNodes.Contains(node)
            If style IsNot Nothing AndAlso Not style.BackColor.IsEmpty Then
                Using b As New SolidBrush(style.BackColor)
                    g.FillRectangle(b, row)
                End Using
            End If
            If selected AndAlso Not (SelectionPerCell AndAlso node.SelectedCell IsNot Nothing) Then
                g.FillRectangle(If(Focused, SystemBrushes.Highlight, SystemBrushes.ControlLight), row)
            End If
            For ci = 0 To bounds.Count - 1
                If bounds(ci).Width = 0 OrElse ci >= node.Cells.Count Then Continue For
                Dim cell = node.Cells(ci)
                Dim r = CellRectangle(node, ci, row, bounds)
                If ci = 0 Then
                    If node.HasChildNodes Then
                        Dim glyph = GlyphRectangle(node, row, bounds(0))
                        g.FillRectangle(SystemBrushes.Window, glyph)
                        g.DrawRectangle(SystemPens.ControlDark, glyph)
                        g.DrawLine(SystemPens.ControlText, glyph.Left + 2, glyph.Top + 4, glyph.Right - 2, glyph.Top + 4)
                        If Not node.Expanded Then g.DrawLine(SystemPens.ControlText, glyph.Left + 4, glyph.Top + 2, glyph.Left + 4, glyph.Bottom - 2)
                    End If
                    Dim img = NodeImage(node)
                    If img IsNot Nothing Then g.DrawImage(img, New Rectangle(r.Left - 18, r.Top + (r.Height - 16) \ 2, 16, 16))
                End If
                If selected AndAlso SelectionPerCell AndAlso node.SelectedCell Is cell Then
                    g.FillRectangle(If(Focused, SystemBrushes.Highlight, SystemBrushes.ControlLight), r)
                End If
                PaintCell(g, node, cell, ci, r, selected, hosted)
            Next
        End Sub

        Private Sub PaintCell(g As Graphics, node As Node, cell As Cell, ci As Integer, r As Rectangle, selected As Boolean, hosted As HashSet(Of Control))
            If cell.HostedControl IsNot Nothing Then
                Dim c = cell.HostedControl
                If c.Parent IsNot Me Then Controls.Add(c)
                Dim cr = Rectangle.Inflate(r, -1, -1)
                If c.Bounds <> cr Then c.Bounds = cr
                c.Visible = r.Top >= HeaderHeight AndAlso r.Bottom <= ViewSize.Height
                hosted.Add(c)
                Return
            End If
            Dim x = r.Left + 2
            If cell.CheckBoxVisible Then
                Dim cb = CheckBoxRectangle(cell, r)
                ' The tree's check box images are drawn over a plain check box.
                ControlPaint.DrawCheckBox(g, cb, If(cell.Checked, ButtonState.Checked, ButtonState.Normal) Or If(cell.Enabled, ButtonState.Normal, ButtonState.Inactive) Or ButtonState.Flat)
                Dim img = If(cell.Checked, CheckBoxImageChecked, CheckBoxImageUnChecked)
                If img IsNot Nothing Then g.DrawImage(img, cb)
                x = cb.Right + 3
            End If
            Dim cellImage = cell.Images.Image
            If cellImage Is Nothing AndAlso ImageList IsNot Nothing AndAlso cell.Images.ImageIndex >= 0 AndAlso cell.Images.ImageIndex < ImageList.Images.Count Then cellImage = ImageList.Images(cell.Images.ImageIndex)
            Dim button = TryCast(cell.HostedItem, ButtonItem)
            If cellImage Is Nothing AndAlso button IsNot Nothing Then cellImage = button.Image
            If cellImage IsNot Nothing Then
                Dim size = If(button IsNot Nothing AndAlso Not button.ImageFixedSize.IsEmpty, button.ImageFixedSize, New Size(Math.Min(16, cellImage.Width), Math.Min(16, cellImage.Height)))
                g.DrawImage(cellImage, New Rectangle(x, r.Top + (r.Height - size.Height) \ 2, size.Width, size.Height))
                x += size.Width + 3
            End If
            If String.IsNullOrEmpty(cell.Text) Then Return
            Dim style = If(cell.StyleNormal, If(ci < Columns.Count, Styles(Columns(ci).StyleNormal), Nothing))
            If style Is Nothing Then style = If(StyleOf(node), ColumnStyleNormal)
            Dim color = ForeColor
            If style IsNot Nothing AndAlso Not style.TextColor.IsEmpty Then color = style.TextColor
            If node.Style IsNot Nothing AndAlso Not node.Style.TextColor.IsEmpty Then color = node.Style.TextColor
            If selected AndAlso Focused AndAlso (Not SelectionPerCell OrElse node.SelectedCell Is cell) Then color = SystemColors.HighlightText
            If Not cell.Enabled Then color = SystemColors.GrayText
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix
            Dim tr As New Rectangle(x, r.Top, Math.Max(0, r.Right - x - 2), r.Height)
            If style IsNot Nothing AndAlso style.TextAlignment = eStyleTextAlignment.Far Then
                flags = flags Or TextFormatFlags.Right
                tr.Width -= style.MarginRight
            ElseIf style IsNot Nothing AndAlso style.TextAlignment = eStyleTextAlignment.Center Then
                flags = flags Or TextFormatFlags.HorizontalCenter
            End If
            TextRenderer.DrawText(g, cell.Text.Split({vbCr, vbLf}, StringSplitOptions.None)(0), Font, tr, color, flags)
        End Sub
#End Region

#Region "Mouse and keyboard"
        Private Sub SelectedNodes_Changed(sender As Object, e As EventArgs)
            OnSelectionChanged()
        End Sub

        Private Sub OnSelectionChanged()
            Invalidate()
            If _suppressSelection = 0 Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            EndCellEditing(False)
            Dim node = GetNodeAt(e.Y)
            _mouseDownNode = Nothing
            _mouseDownPoint = e.Location
            ' A click on the column header finds no node and stops here, so this stub cannot
            ' resize columns by dragging a header edge as AdvTree can.
            If node Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim rowIndex = VisibleRows().IndexOf(node)
            Dim row = RowRectangle(rowIndex)
            Dim bounds = ColumnBounds()
            If node.HasChildNodes AndAlso Rectangle.Inflate(GlyphRectangle(node, row, bounds(0)), 3, 3).Contains(e.Location) Then
                SetExpanded(node, Not node.Expanded, eTreeAction.Mouse)
                Return
            End If
            Dim ci = GetColumnAt(e.X)
            If ci < 0 AndAlso Columns.Count = 0 Then ci = 0
            Dim cell = If(ci >= 0 AndAlso ci < node.Cells.Count, node.Cells(ci), Nothing)
            If cell IsNot Nothing AndAlso cell.CheckBoxVisible AndAlso cell.Enabled AndAlso Rectangle.Inflate(CheckBoxRectangle(cell, CellRectangle(node, ci, row, bounds)), 2, 2).Contains(e.Location) Then
                ToggleCheck(cell, eTreeAction.Mouse)
                Return
            End If
            If cell IsNot Nothing AndAlso cell.HostedItem IsNot Nothing Then cell.HostedItem.RaiseClick()
            _mouseDownNode = node
            node.SelectedCell = cell
            If MultiSelect AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then
                _primary = node
                If SelectedNodes.Contains(node) Then SelectedNodes.Remove(node) Else SelectedNodes.Add(node)
            ElseIf MultiSelect AndAlso (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso SelectedNode IsNot Nothing Then
                Dim rows = VisibleRows()
                Dim a = rows.IndexOf(SelectedNode)
                Dim b = rows.IndexOf(node)
                _suppressSelection += 1
                Try
                    SelectedNodes.Clear()
                    For i = Math.Min(a, b) To Math.Max(a, b)
                        SelectedNodes.Add(rows(i))
                    Next
                Finally
                    _suppressSelection -= 1
                End Try
                _primary = node
                OnSelectionChanged()
            ElseIf Not SelectedNodes.Contains(node) OrElse SelectedNodes.Count = 1 Then
                If SelectedNode IsNot node OrElse SelectedNodes.Count <> 1 Then SelectNode(node, eTreeAction.Mouse) Else Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim node = GetNodeAt(e.Y)
            If node IsNot Nothing AndAlso node Is _mouseDownNode Then
                If SelectedNodes.Count > 1 AndAlso (ModifierKeys And (Keys.Control Or Keys.Shift)) = Keys.None Then SelectNode(node, eTreeAction.Mouse)
                RaiseEvent NodeClick(Me, New TreeNodeMouseEventArgs(node, e.Button, 1, e.X, e.Y))
            End If
            _mouseDownNode = Nothing
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim node = GetNodeAt(e.Y)
            If node Is Nothing Then Return
            RaiseEvent NodeDoubleClick(Me, New TreeNodeMouseEventArgs(node, e.Button, 2, e.X, e.Y))
            Dim cell = GetCellAt(e.X, e.Y)
            If cell IsNot Nothing AndAlso Not cell.CheckBoxVisible Then BeginCellEdit(cell, eTreeAction.Mouse)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim node = GetNodeAt(e.Y)
            _MouseOverNode = node
            Dim tipTarget As Object = Nothing
            Dim tipText = ""
            If e.Y < HeaderHeight Then
                Dim ci = GetColumnAt(e.X)
                If ci >= 0 Then tipTarget = Columns(ci) : tipText = Columns(ci).Tooltip
            ElseIf node IsNot Nothing Then
                Dim cell = GetCellAt(e.X, e.Y)
                If cell IsNot Nothing AndAlso Not String.IsNullOrEmpty(cell.Tooltip) Then
                    tipTarget = cell : tipText = cell.Tooltip
                Else
                    tipTarget = node : tipText = node.Tooltip
                End If
            End If
            If tipTarget IsNot _lastTipTarget Then
                _lastTipTarget = tipTarget
                _tip.SetToolTip(Me, If(tipText, ""))
            End If
            If e.Button = MouseButtons.Left AndAlso _mouseDownNode IsNot Nothing AndAlso DragDropEnabled AndAlso
               (Math.Abs(e.X - _mouseDownPoint.X) > SystemInformation.DragSize.Width OrElse Math.Abs(e.Y - _mouseDownPoint.Y) > SystemInformation.DragSize.Height) Then
                Dim dragNode = _mouseDownNode
                _mouseDownNode = Nothing
                StartDrag(dragNode)
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _MouseOverNode = Nothing
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim rows = VisibleRows()
            Dim node = SelectedNode
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    If rows.Count = 0 Then Return
                    Dim i = If(node Is Nothing, -1, rows.IndexOf(node))
                    i = If(e.KeyCode = Keys.Up, Math.Max(0, i - 1), Math.Min(rows.Count - 1, i + 1))
                    SelectNode(rows(i), eTreeAction.Keyboard)
                    e.Handled = True
                Case Keys.Left
                    If node Is Nothing Then Return
                    If node.Expanded Then
                        SetExpanded(node, False, eTreeAction.Keyboard)
                    ElseIf node.Parent IsNot Nothing Then
                        SelectNode(node.Parent, eTreeAction.Keyboard)
                    End If
                    e.Handled = True
                Case Keys.Right
                    If node IsNot Nothing AndAlso node.HasChildNodes Then SetExpanded(node, True, eTreeAction.Keyboard)
                    e.Handled = True
                Case Keys.F2
                    If node IsNot Nothing Then BeginCellEdit(If(node.SelectedCell, node.Cells(0)), eTreeAction.Keyboard)
                    e.Handled = True
                Case Keys.Space
                    Dim cell = node?.SelectedCell
                    If cell IsNot Nothing AndAlso cell.CheckBoxVisible AndAlso cell.Enabled Then ToggleCheck(cell, eTreeAction.Keyboard) : e.Handled = True
            End Select
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If _vScroll.Visible Then ScrollTo(_vScroll, _vScroll.Value - Math.Sign(e.Delta) * 3 * RowHeight)
        End Sub

        Private Sub ToggleCheck(cell As Cell, action As eTreeAction)
            Dim be As New AdvTreeCellBeforeCheckEventArgs(action, cell, If(cell.Checked, CheckState.Unchecked, CheckState.Checked))
            RaiseEvent BeforeCheck(Me, be)
            If be.Cancel Then Return
            cell.Checked = Not cell.Checked
            RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(action, cell))
        End Sub
#End Region

#Region "Cell editing"
        Private Sub BeginCellEdit(cell As Cell, action As eTreeAction)
            Dim node = cell?.Parent
            If node Is Nothing OrElse Not CellEdit OrElse Not cell.Editable OrElse Not node.Editable OrElse Not cell.Enabled Then Return
            Dim ci = node.Cells.IndexOf(cell)
            If ci < Columns.Count AndAlso Not Columns(ci).Editable Then Return
            Dim be As New CellEditEventArgs(cell, action, cell.Text)
            RaiseEvent BeforeCellEdit(Me, be)
            If be.Cancel Then Return
            Dim rowIndex = VisibleRows().IndexOf(node)
            If rowIndex < 0 Then Return
            If _editor Is Nothing Then
                _editor = New TextBox With {.BorderStyle = BorderStyle.FixedSingle, .Visible = False}
                Controls.Add(_editor)
            End If
            _editCell = cell
            _editor.Bounds = CellRectangle(node, ci, RowRectangle(rowIndex), ColumnBounds())
            _editor.Text = cell.Text
            _editor.Visible = True
            _editor.Focus()
            _editor.SelectAll()
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs) Handles _editor.KeyDown
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                e.SuppressKeyPress = True
                EndCellEditing(False)
                Focus()
            ElseIf e.KeyCode = Keys.Escape Then
                e.Handled = True
                e.SuppressKeyPress = True
                EndCellEditing(True)
                Focus()
            End If
        End Sub

        Private Sub Editor_Leave(sender As Object, e As EventArgs) Handles _editor.Leave
            EndCellEditing(False)
        End Sub
#End Region

#Region "Drag and drop"
        ''' <summary>What a drag carries: the tree it started in and the dragged nodes.</summary>
        Friend Class DragData
            Public Source As AdvTree
            Public Nodes As Node()
        End Class

        Private Sub StartDrag(node As Node)
            If Not node.DragDropEnabled Then Return
            Dim ce As New AdvTreeNodeCancelEventArgs(eTreeAction.Mouse, node)
            RaiseEvent BeforeNodeDragStart(Me, ce)
            If ce.Cancel Then Return
            Dim dragged = If(SelectedNodes.Contains(node), SelectedNodes.Where(Function(n) n.DragDropEnabled).ToArray(), {node})
            If Not dragged.Contains(node) Then dragged = {node}.Concat(dragged).ToArray()
            Dim data As New DataObject()
            data.SetData(GetType(DragData).FullName, New DragData With {.Source = Me, .Nodes = dragged})
            DoDragDrop(data, DragDropEffects.Move Or DragDropEffects.Copy)
            _dropMarker = Rectangle.Empty
            Invalidate()
        End Sub

        Private Shared Function GetDragData(e As DragEventArgs) As DragData
            If e.Data Is Nothing OrElse Not e.Data.GetDataPresent(GetType(DragData).FullName) Then Return Nothing
            Return TryCast(e.Data.GetData(GetType(DragData).FullName), DragData)
        End Function

        ''' <summary>Where a drop at a point goes: the new parent (Nothing for the root) and the index
        ''' of the sibling it goes after (-1 for first). Upper quarter of a row: before the node;
        ''' lower quarter: after it; middle: as its last child; below all rows: last at the root.</summary>
        Private Function DropTarget(clientPoint As Point, ByRef parent As Node, ByRef insertPosition As Integer) As Boolean
            Dim node = GetNodeAt(clientPoint.Y)
            If node Is Nothing Then
                parent = Nothing
                insertPosition = Nodes.Count - 1
                Dim rows = VisibleRows()
                _dropMarker = New Rectangle(0, HeaderHeight + rows.Count * RowHeight + Offset.Y, ViewSize.Width, 0)
                Return True
            End If
            Dim row = RowRectangle(VisibleRows().IndexOf(node))
            Dim dy = clientPoint.Y - row.Top
            If dy < row.Height \ 4 Then
                parent = node.Parent
                insertPosition = node.Index - 1
                _dropMarker = New Rectangle(row.Left, row.Top, row.Width, 0)
            ElseIf dy > row.Height * 3 \ 4 Then
                parent = node.Parent
                insertPosition = node.Index
                _dropMarker = New Rectangle(row.Left, row.Bottom, row.Width, 0)
            Else
                parent = node
                insertPosition = node.Nodes.Count - 1
                _dropMarker = Rectangle.Inflate(row, -1, -1)
            End If
            Return True
        End Function

        Private Shared Function IsInside(node As Node, ancestor As Node) As Boolean
            Dim p = node
            While p IsNot Nothing
                If p Is ancestor Then Return True
                p = p.Parent
            End While
            Return False
        End Function

        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            MyBase.OnDragOver(e)
            Dim data = GetDragData(e)
            e.Effect = DragDropEffects.None
            If data Is Nothing Then Return
            Dim parent As Node = Nothing
            Dim pos As Integer
            DropTarget(PointToClient(New Point(e.X, e.Y)), parent, pos)
            If parent IsNot Nothing AndAlso data.Source Is Me AndAlso data.Nodes.Any(Function(n) IsInside(parent, n)) Then
                _dropMarker = Rectangle.Empty
            Else
                Dim fe As New TreeDragFeedbackEventArgs(parent, data.Nodes(0), pos)
                RaiseEvent NodeDragFeedback(Me, fe)
                If fe.AllowDrop Then
                    ' This stub copies whenever the nodes come from another tree whose
                    ' DragDropNodeCopyEnabled is set, and always moves within one tree, whatever
                    ' keys are held; AdvTree copies a node when Ctrl is held during the drag.
                    e.Effect = If(data.Source IsNot Me AndAlso data.Source.DragDropNodeCopyEnabled, DragDropEffects.Copy, DragDropEffects.Move) And e.AllowedEffect
                Else
                    _dropMarker = Rectangle.Empty
                End If
            End If
            If Not PaintDragDropInsertMarker Then _dropMarker = Rectangle.Empty
            Invalidate()
        End Sub

        Protected Overrides Sub OnDragLeave(e As EventArgs)
            MyBase.OnDragLeave(e)
            _dropMarker = Rectangle.Empty
            Invalidate()
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            MyBase.OnDragDrop(e)
            _dropMarker = Rectangle.Empty
            Invalidate()
            Dim data = GetDragData(e)
            If data Is Nothing OrElse e.Effect = DragDropEffects.None Then Return
            Dim parent As Node = Nothing
            Dim pos As Integer
            DropTarget(PointToClient(New Point(e.X, e.Y)), parent, pos)
            DropNodes(data.Nodes, parent, pos, e.Effect = DragDropEffects.Copy)
        End Sub

        ''' <summary>Drops nodes under a parent (Nothing for the root) after the sibling at
        ''' insertPosition, raising BeforeNodeDrop first; a handler can cancel and place them itself.</summary>
        Public Sub DropNodes(dragged As Node(), parent As Node, insertPosition As Integer, isCopy As Boolean)
            Dim de As New TreeDragDropEventArgs(eTreeAction.Mouse, dragged, dragged(0).Parent, parent, insertPosition) With {.IsCopy = isCopy}
            RaiseEvent BeforeNodeDrop(Me, de)
            If de.Cancel Then Return
            Dim target = If(parent Is Nothing, Nodes, parent.Nodes)
            Dim index = insertPosition + 1
            For Each n In dragged
                If n.OwnerCollection Is target AndAlso n.Index < index Then index -= 1
                ' The dragged Node objects themselves are inserted, even when isCopy is True;
                ' AdvTree inserts copies of the nodes for a copy drop.
                target.Insert(Math.Max(0, Math.Min(index, target.Count)), n)
                index += 1
            Next
            RaiseEvent AfterNodeDrop(Me, de)
            UpdateScroll()
        End Sub
#End Region

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateScroll()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            UpdateScroll()
        End Sub

    End Class

End Namespace
