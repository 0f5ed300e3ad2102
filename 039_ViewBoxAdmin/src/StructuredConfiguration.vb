' Shows a structured-class definition as an editable grid and writes every edit back into the
' object model. Rows come from a DataTable viewed through a DataView sorted on an order value:
' three fixed setting rows (Visible, Icon, Key), then one row per main-class column. Grid columns
' are an alias column plus one button column per StructuredClassItem, and each button column's Tag
' holds its item. The cells of the class columns are not filled from the table. CellValueNeeded
' reads them from the items and CellValuePushed, the menu handlers and the field dialog write to
' them. SelectedObject must be set first, because every handler reads the table, the column Tags
' or the selected StructuredClass it builds; mouse and drag handlers reorder rows by rewriting the
' order values, and each model change raises Changed.
Imports ViewBox.Interface
Imports ViewBox.Structured
Imports System.ComponentModel

Public Class StructuredConfiguration
    ''' <summary>
    ''' Kind of a grid row, stored in the CRowType table column. The values start at 1, and a
    ''' freshly typed user row has DBNull in CRowType; CellValueChanged uses that DBNull to spot
    ''' such a row.
    ''' </summary>
    Private Enum RowType
        StructuredClassColumn = 1
        Visible = 2
        Key = 3
        Icon = 4
    End Enum

#Region "Event"
    ''' <summary>
    ''' Raised after each change this control makes to the selected object's classes, columns or
    ''' settings, so a host can react to edits.
    ''' </summary>
    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)
#End Region
    ''' <summary>
    ''' Holds whatever was passed to SelectedObject; the handlers TryCast it to StructuredClass and
    ''' act only on that type.
    ''' </summary>
    Private _selectedObject As Object

    ''' <summary>
    ''' Column names of the backing DataTable: row kind, the main-class column object a row stands
    ''' for, the text shown in the alias column, and the Double sort key the DataView orders by.
    ''' </summary>
    Private Const CRowType = "DPSStructRowType"
    Private Const CStructuredClassColumn = "DPSStructuredClassColumn"
    Private Const CAlias = "DPSStructColumnAlias"
    Private Const CRowOrder = "DPSStructRowOrder"

#Region "Drag/Drop"
    ''' <summary>
    ''' Drag state shared by MouseDown, MouseMove, DragOver, DragLeave, DragDrop and RowPostPaint.
    ''' An empty rectangle means no drag may start, -1 means no drop target, and -99 in
    ''' _rowTop/_rowBottom means no insertion line is drawn on that side.
    ''' </summary>
    Private _mouseDownRectangle As Rectangle
    Private _rowIndexFromMouseDown As Integer
    Private _rowIndexOfItemUnderMouseToDrop As Integer = -1
    Private Const _insertionIndicatorHeight As Integer = 2
    Private _rowTop As Integer = -99
    Private _rowBottom As Integer = -99
#End Region

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Me.DgvClasses1.AutoGenerateColumns = False

        ' Formatting with an empty argument removes the placeholder; if the resource text has
        ' spaces on both sides of it, a double space is left, and Replace collapses it for the
        ' plain caption.
        tsbDeleteClass.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteClass, "").Replace("  ", " ")
        tsbAddClass.Text = My.Resources.Language.StructuredConfiguration_Msg_AddClass
        cmsDeleteColumn.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteColumn, "").Replace("  ", " ")
        cmsDeleteClass.Text = My.Resources.Language.StructuredConfiguration_Msg_DeleteClass
        cmsAddClass.Text = My.Resources.Language.StructuredConfiguration_Msg_AddClass

    End Sub
    ''' <summary>
    ''' Commits a pending cell edit and passes on the grid's result, so a caller can flush typed
    ''' aliases before saving.
    ''' </summary>
    Public Function EndEdit() As Boolean
        Return DgvClasses1.EndEdit
    End Function
    ''' <summary>
    ''' The getter returns the stored object. The setter rebuilds the entire grid, columns and rows,
    ''' from the given object.
    ''' </summary>
    Public Property SelectedObject As IViewBox
        Get
            Return _selectedObject
        End Get
        Set(value As IViewBox)
            ' Any IViewBox that is not a StructuredClass gets the Else branch, which unbinds the
            ' grid and leaves it without columns.
            Dim clss = TryCast(value, StructuredClass)
            _selectedObject = value

            Me.DgvClasses1.SuspendLayout()
            ' Clearing drops the previous class columns and their Tags, so no column points to an
            ' item of the old object.
            Me.DgvClasses1.Columns.Clear()
            Me.DgvClasses1.AutoGenerateColumns = False

            If clss IsNot Nothing Then
                ' The model is refreshed before Classes and MainClass are read below.
                clss.RefreshStructured()

                Dim dt = New DataTable
                dt.Columns.Add(CStructuredClassColumn, GetType(StructuredClassColumn))
                dt.Columns.Add(CRowType, GetType(RowType))
                dt.Columns.Add(CAlias, GetType(String))
                dt.Columns.Add(CRowOrder, GetType(Double))
                ' cnt hands out consecutive order values: 0 Visible, 1 Icon, 2 Key, then 3, 4, …
                ' for the main-class columns. Other handlers assume the fixed rows stay at grid
                ' indexes 0 to 2 (CellFormatting, MouseDown, DragOver).
                Dim cnt As Integer = 0
                Dim dr = dt.NewRow
                dr(CStructuredClassColumn) = Nothing
                dr(CRowType) = RowType.Visible
                dr(CAlias) = My.Resources.Language.StructuredConfiguration_Row_Visible
                dr(CRowOrder) = cnt
                cnt += 1
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(CStructuredClassColumn) = Nothing
                dr(CRowType) = RowType.Icon
                dr(CAlias) = My.Resources.Language.StructuredConfiguration_Row_Icon
                dr(CRowOrder) = cnt
                cnt += 1
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(CStructuredClassColumn) = Nothing
                dr(CRowType) = RowType.Key
                dr(CAlias) = My.Resources.Language.StructuredConfiguration_Row_Key
                dr(CRowOrder) = cnt
                cnt += 1
                dt.Rows.Add(dr)

                ' Each main-class column, in its Order, becomes one row that keeps a reference to
                ' the column object; the alias cell shows the column's Name.
                For Each col As StructuredClassColumn In clss.MainClass.Columns.OrderBy(Function(c) c.Order)
                    dr = dt.NewRow
                    dr(CStructuredClassColumn) = col
                    dr(CRowType) = RowType.StructuredClassColumn
                    dr(CAlias) = col.Name
                    dr(CRowOrder) = cnt
                    cnt += 1
                    dt.Rows.Add(dr)
                Next
                ' Alias column at index 0, bound to CAlias and frozen. CellValueChanged handles
                ' edits only in column 0, and MouseDown starts drags from it.
                Dim ic As Integer = Me.DgvClasses1.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = My.Resources.Language.StructuredConfiguration_Col_Alias, _
                                                                                   .DataPropertyName = CAlias, _
                                                                                   .Frozen = True, _
                                                                                   .SortMode = DataGridViewColumnSortMode.NotSortable})
                ' Main class first, because True sorts before False in descending order, then by
                ' Order and Name; only the main-class column is frozen.
                For Each cls As StructuredClassItem In clss.Classes.OrderByDescending(Function(c) c.IsMainClass).ThenBy(Function(c) c.Order).ThenBy(Function(c) c.Name)
                    ic = Me.DgvClasses1.Columns.Add(New DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn() With {.HeaderText = cls.Name, _
                                                                                                                           .Frozen = cls.IsMainClass,
                                                                                                                           .SortMode = DataGridViewColumnSortMode.NotSortable,
                                                                                                                           .TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left,
                                                                                                                           .ImagePosition = DevComponents.DotNetBar.eImagePosition.Left,
                                                                                                                           .UseColumnTextForButtonValue = False,
                                                                                                                           .Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled,
                                                                                                                           .ColorTable = DevComponents.DotNetBar.eButtonColor.Flat,
                                                                                                                           .FlatStyle = FlatStyle.Flat})
                    ' The paint and click handlers hang on each column object, so every new column
                    ' must be wired on its own. The Tag set next is how all other handlers map a
                    ' grid column to its StructuredClassItem.
                    Dim b As DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn = Me.DgvClasses1.Columns(ic)
                    AddHandler b.BeforeCellPaint, AddressOf Me.DgvClasses1_BeforeCellPaint
                    AddHandler b.Click, AddressOf Me.DgvClasses1_ButtonClick
                    Me.DgvClasses1.Columns(ic).Tag = cls
                Next
                ' Sorting the view on CRowOrder makes grid row order follow the order values;
                ' DragDrop reorders rows just by rewriting them.
                Dim dv As New DataView(dt)
                dv.Sort = CRowOrder
                Me.DgvClasses1.DataSource = dv

                ' Indexes 0, 1 and 2 are the Visible, Icon and Key rows, because their order
                ' values 0 to 2 sort first.
                Me.DgvClasses1.Item(0, 0).ToolTipText = My.Resources.Language.StructuredConfiguration_colChecked_Tooltip
                Me.DgvClasses1.Item(0, 1).ToolTipText = My.Resources.Language.StructuredConfiguration_colIconColumn_Tooltip
                Me.DgvClasses1.Item(0, 2).ToolTipText = My.Resources.Language.StructuredConfiguration_colKeyColumn_Tooltip

                ' Per-cell setup. In the Visible row, each class column gets a checkbox cell in
                ' place of its button cell; the alias column has no Tag, so sci is Nothing and its
                ' text cell stays. The main class's checkbox is read-only. Icon and Key rows only
                ' get tooltips, in every column including the alias column.
                For Each c As DataGridViewColumn In Me.DgvClasses1.Columns
                    Dim sci = TryCast(c.Tag, StructuredClassItem)
                    For Each row As DataGridViewRow In Me.DgvClasses1.Rows
                        If Not row.IsNewRow Then
                            Dim typ = (TryCast(row.DataBoundItem, DataRowView)?.Row)(CRowType)
                            If typ = RowType.Visible Then
                                If sci IsNot Nothing Then
                                    Dim cch As New DataGridViewCheckBoxCell
                                    cch.ThreeState = False
                                    cch.FalseValue = False
                                    cch.TrueValue = True
                                    cch.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    cch.ToolTipText = My.Resources.Language.StructuredConfiguration_colChecked_Tooltip
                                    Me.DgvClasses1.Item(c.Index, row.Index) = cch
                                    If sci.IsMainClass Then
                                        cch.ReadOnly = True
                                    End If
                                End If
                            ElseIf typ = RowType.StructuredClassColumn Then
                            ElseIf typ = RowType.Icon Then
                                Me.DgvClasses1.Item(c.Index, row.Index).ToolTipText = My.Resources.Language.StructuredConfiguration_colIconColumn_Tooltip
                            ElseIf typ = RowType.Key Then
                                Me.DgvClasses1.Item(c.Index, row.Index).ToolTipText = My.Resources.Language.StructuredConfiguration_colKeyColumn_Tooltip
                            End If
                        End If
                    Next
                Next
                ' Sizes each column once to its content now that cells exist; later content
                ' changes do not resize.
                For Each col As DataGridViewColumn In Me.DgvClasses1.Columns
                    OptimizeColSize(col)
                Next
            Else
                Me.DgvClasses1.DataSource = Nothing
            End If
            Me.DgvClasses1.ResumeLayout()
        End Set
    End Property
    ''' <summary>
    ''' Measures the width AllCells would give, then fixes that width with a floor. Example: content
    ''' needing 60 pixels gives 100 with the default minsize, content needing 180 keeps 180.
    ''' </summary>
    Private Sub OptimizeColSize(col As DataGridViewColumn, Optional minsize As Integer = 100)
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Dim w As Double = col.Width
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        If w < minsize Then w = minsize
        col.Width = w
    End Sub
    Public Overrides Sub Refresh()

        MyBase.Refresh()
    End Sub
    ''' <summary>
    ''' Cancels every data error, so a bad value is dropped without the grid's default error dialog.
    ''' </summary>
    Private Sub DgvClasses1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DgvClasses1.DataError
        e.Cancel = True
    End Sub
    Private Sub DgvClasses1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DgvClasses1.CellEnter
        ' DirectCast on a missing Tag gives Nothing, so the alias column, like the main-class
        ' column, leaves Delete Class disabled.
        Dim clss = DirectCast(DgvClasses1.Columns(e.ColumnIndex).Tag, StructuredClassItem)
        tsbDeleteClass.Enabled = clss IsNot Nothing AndAlso Not clss.IsMainClass
    End Sub

    ''' <summary>
    ''' Supplies the value shown in a class cell from the column's StructuredClassItem, not from the
    ''' DataTable: Enabled for Visible, IconColumn for Icon, KeyColumn for Key, and the mapped field
    ''' for column rows. The bound row is only read for indexes below the grid's last displayed row,
    ''' and any exception from reading it is swallowed. Without a row, or with DBNull as row kind,
    ''' no value is set.
    ''' </summary>
    Private Sub DgvClasses1_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles DgvClasses1.CellValueNeeded
        Dim clss = TryCast(DgvClasses1.Columns(e.ColumnIndex).Tag, StructuredClassItem)
        Dim r As DataRow = Nothing
        If e.RowIndex < DgvClasses1.Rows.GetLastRow(DataGridViewElementStates.Displayed) Then
            Try
                r = (TryCast(DgvClasses1.Rows(e.RowIndex).DataBoundItem, DataRowView)?.Row)
            Catch ex As Exception
            End Try
        End If
        If r Is Nothing OrElse IsDBNull(r(CRowType)) Then Exit Sub
        If clss IsNot Nothing AndAlso r IsNot Nothing Then
            Select Case r(CRowType)
                Case RowType.Visible
                    e.Value = clss.Enabled
                Case RowType.Icon
                    e.Value = clss.IconColumn
                Case RowType.Key
                    e.Value = clss.KeyColumn
                Case RowType.StructuredClassColumn
                    Dim scc As StructuredClassColumn = DirectCast(r(CStructuredClassColumn), StructuredClassColumn)
                    If scc IsNot Nothing Then
                        ' Rows reference main-class column objects; every class item has its own
                        ' StructuredClassColumn with the same Guid, and this match finds the
                        ' item's counterpart.
                        Dim val = clss.Columns.Where(Function(c) c.Guid.Equals(scc.Guid)).FirstOrDefault
                        If val IsNot Nothing Then e.Value = val.Field
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A button click opens field selection by running the context-menu handler, which works on the
    ''' first selected cell.
    ''' </summary>
    Private Sub DgvClasses1_ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf DgvClasses1.CurrentCell Is DevComponents.DotNetBar.Controls.DataGridViewButtonXCell Then cmsSelectField.PerformClick()
    End Sub

    ''' <summary>
    ''' The image lives on the column, not the cell, so it is cleared first and set again for each
    ''' cell painted: Columns_16x when the mapping comes from a field, Connections_16x for any other
    ''' origin, none when nothing is mapped. Row lookup and the exception guard work as in
    ''' CellValueNeeded.
    ''' </summary>
    Private Sub DgvClasses1_BeforeCellPaint(sender As Object, e As DevComponents.DotNetBar.Controls.BeforeCellPaintEventArgs)
        Dim col = TryCast(sender, DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn)
        If col Is Nothing Then Exit Sub
        col.Image = Nothing

        Dim cls = TryCast(DgvClasses1.Columns(e.ColumnIndex).Tag, StructuredClassItem)
        Dim r As DataRow = Nothing
        If e.RowIndex < DgvClasses1.Rows.GetLastRow(DataGridViewElementStates.Displayed) Then
            'Collection was modified; enumeration operation may not execute.
            Try
                r = (TryCast(DgvClasses1.Rows(e.RowIndex).DataBoundItem, DataRowView)?.Row)
            Catch ex As Exception
            End Try
        End If
        If r Is Nothing OrElse cls Is Nothing OrElse IsDBNull(r(CRowType)) Then Exit Sub
        Select Case r(CRowType)
            Case RowType.Key
                If Not String.IsNullOrEmpty(cls.KeyColumn) Then
                    If cls.KeyColumnOrigin = StructuredClassColumn.OriginEnum.Field Then
                        col.Image = My.Resources.Columns_16x
                    Else
                        col.Image = My.Resources.Connections_16x
                    End If
                End If
            Case RowType.Icon
                If Not String.IsNullOrEmpty(cls.IconColumn) Then
                    If cls.IconColumnOrigin = StructuredClassColumn.OriginEnum.Field Then
                        col.Image = My.Resources.Columns_16x
                    Else
                        col.Image = My.Resources.Connections_16x
                    End If
                End If
            ' Column rows show the origin icon of this class's own column with the row's Guid, not
            ' of the main-class object held in the row.
            Case RowType.StructuredClassColumn
                Dim scc As StructuredClassColumn = TryCast(r(CStructuredClassColumn), StructuredClassColumn)
                Dim val As StructuredClassColumn
                If scc IsNot Nothing Then val = cls.Columns.Where(Function(c) c.Guid.Equals(scc.Guid)).FirstOrDefault
                If val IsNot Nothing AndAlso Not String.IsNullOrEmpty(val.Field) Then
                    If val.Origin = StructuredClassColumn.OriginEnum.Field Then
                        col.Image = My.Resources.Columns_16x
                    Else
                        col.Image = My.Resources.Connections_16x
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only alias edits touch the model. A row with DBNull row kind was just typed by the user: it
    ''' gets a new StructuredClassColumn with a fresh Guid, named by the alias. The main class
    ''' receives that object and each other class a blank column with the same Guid. An existing row
    ''' only renames the main-class column. Changed is raised for an edit in any column.
    ''' </summary>
    Private Sub DgvClasses1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DgvClasses1.CellValueChanged
        If e.ColumnIndex = 0 Then
            Dim r As DataRow = (TryCast(DgvClasses1.Rows(e.RowIndex).DataBoundItem, DataRowView)?.Row)
            Dim mc = TryCast(Me.SelectedObject, StructuredClass)
            If IsDBNull(r(CRowType)) Then
                Dim gu = System.Guid.NewGuid
                Dim scc As New StructuredClassColumn(gu.ToString)
                scc.Name = r(CAlias).ToString
                r(CRowType) = RowType.StructuredClassColumn
                r(CStructuredClassColumn) = scc
                ' The new row's order value is its current grid index.
                r(CRowOrder) = e.RowIndex
                For Each c As StructuredClassItem In mc.Classes
                    If c.IsMainClass Then
                        ' Appends after the existing columns: a main class with 4 columns gives
                        ' the new one Order 4.
                        scc.Order = c.Columns.Count
                        c.Columns.Add(scc)
                    Else
                        c.Columns.Add(New StructuredClassColumn(scc.Guid))
                    End If
                Next
                ' Commits the row edits made above in the table.
                TryCast(DgvClasses1.DataSource, DataView).Table.AcceptChanges()
            Else
                Dim scc As StructuredClassColumn = DirectCast(r(CStructuredClassColumn), StructuredClassColumn)
                If scc IsNot Nothing Then
                    For Each c As StructuredClassItem In mc.Classes
                        If c.IsMainClass Then
                            Dim val = c.Columns.Where(Function(cc) cc.Guid.Equals(scc.Guid)).FirstOrDefault
                            If val IsNot Nothing Then val.Name = r(CAlias).ToString
                        End If
                    Next
                End If

            End If
        End If
        RaiseEvent Changed(Me, New EventArgs())
    End Sub
    ''' <summary>
    ''' Writes an edited class cell back into its item: the checkbox value to Enabled, the Icon and
    ''' Key values to their settings, and a column-row value to the Field of this class's column
    ''' with the row's Guid. Changed is raised only when a value was stored.
    ''' </summary>
    Private Sub DgvClasses1_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles DgvClasses1.CellValuePushed
        Dim clss = TryCast(DgvClasses1.Columns(e.ColumnIndex).Tag, StructuredClassItem)
        Dim r As DataRow = (TryCast(DgvClasses1.Rows(e.RowIndex).DataBoundItem, DataRowView)?.Row)
        If clss IsNot Nothing AndAlso r IsNot Nothing Then
            Select Case r(CRowType)
                Case RowType.Visible
                    clss.Enabled = e.Value
                    RaiseEvent Changed(Me, New EventArgs())
                Case RowType.Icon
                    clss.IconColumn = e.Value
                    RaiseEvent Changed(Me, New EventArgs())
                Case RowType.Key
                    clss.KeyColumn = e.Value
                    RaiseEvent Changed(Me, New EventArgs())
                Case RowType.StructuredClassColumn
                    Dim scc As StructuredClassColumn = DirectCast(r(CStructuredClassColumn), StructuredClassColumn)
                    If scc IsNot Nothing Then
                        Dim val = clss.Columns.Where(Function(c) c.Guid.Equals(scc.Guid)).FirstOrDefault
                        If val IsNot Nothing Then
                            val.Field = e.Value
                            RaiseEvent Changed(Me, New EventArgs())
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Copies each class column's DisplayIndex into its item's Order. The alias column counts in
    ''' the index, so with alias, main class and one more class the Orders become 1 and 2; the
    ''' setter sorts by these values on the next load.
    ''' </summary>
    Private Sub DgvClasses1_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles DgvClasses1.ColumnDisplayIndexChanged
        For Each dc As DataGridViewColumn In DgvClasses1.Columns
            Dim clss = TryCast(dc.Tag, StructuredClassItem)
            If clss IsNot Nothing Then clss.Order = dc.DisplayIndex
        Next
        RaiseEvent Changed(Me, New EventArgs())
    End Sub
    Private Sub DgvClasses1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DgvClasses1.CellFormatting
        ' Greys the alias cells of the three fixed rows at grid indexes 0 to 2.
        If e.RowIndex < 3 AndAlso e.ColumnIndex = 0 Then e.CellStyle.BackColor = Color.LightGray
    End Sub

    ''' <summary>
    ''' The fixed rows can never be deleted. For a column row the user confirms (No is the default
    ''' button). On Yes, the column with that Guid is removed from every class, and the remaining
    ''' main-class columns are renumbered from 1. Example: Orders 0, 3, 5 become 1, 2, 3. A row with
    ''' no column object is neither asked about nor cancelled.
    ''' </summary>
    Private Sub DgvClasses1_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DgvClasses1.UserDeletingRow
        If e.Row IsNot Nothing Then
            Dim r As DataRow = (TryCast(e.Row.DataBoundItem, DataRowView)?.Row)
            Select Case r(CRowType)
                Case RowType.Visible, RowType.Icon, RowType.Key
                    e.Cancel = True
                    Exit Sub
                Case Else
                    Dim scc = TryCast(r(CStructuredClassColumn), StructuredClassColumn)
                    If scc IsNot Nothing Then
                        If MsgBox(My.Resources.Language.StructuredConfiguration_Msg_DeleteColumnQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteColumn, String.Format("'{0}'", scc.Field))) = MsgBoxResult.Yes Then
                            Dim cls As StructuredClass = TryCast(Me.SelectedObject, StructuredClass)
                            For Each c In cls.Classes
                                Dim val = c.Columns.Where(Function(cc) cc.Guid.Equals(scc.Guid)).FirstOrDefault
                                If val IsNot Nothing Then c.Columns.Remove(val)
                            Next
                            Dim ix As Integer = 1
                            For Each c As StructuredClassColumn In cls.MainClass.Columns.OrderBy(Function(ci) ci.Order).ToList
                                c.Order = ix
                                ix += 1
                            Next
                            RaiseEvent Changed(Me, New EventArgs())
                        Else
                            e.Cancel = True
                        End If
                    End If
            End Select

        End If
    End Sub
#Region "Handle Drop"
    ''' <summary>
    ''' A drag may start only from a row header or the alias column, and only below the fixed rows.
    ''' The drag-start area is the system drag size centred on the press point; MouseMove starts the
    ''' drag once the pointer leaves it.
    ''' </summary>
    Private Sub DgvClasses1_MouseDown(sender As Object, e As MouseEventArgs) Handles DgvClasses1.MouseDown
        ' Get the index of the item the mouse is below.
        _mouseDownRectangle = Rectangle.Empty
        If Me.DgvClasses1.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.RowHeader OrElse Me.DgvClasses1.HitTest(e.X, e.Y).ColumnIndex = 0 Then
            _rowIndexFromMouseDown = Me.DgvClasses1.HitTest(e.X, e.Y).RowIndex
            If _rowIndexFromMouseDown > 2 Then
                Dim dragSize As Size = SystemInformation.DragSize
                _mouseDownRectangle = New Rectangle(New Point(e.X - (dragSize.Width \ 2), _
                                                              e.Y - (dragSize.Height \ 2)), _
                                                    dragSize)
            End If
        End If
        ' Right click: every menu entry is first reset to disabled with a neutral caption, then
        ' enabled according to what was hit, then the menu opens at the mouse.
        If e.Button = MouseButtons.Right Then
            Me.cmsDeleteColumn.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteColumn, "").Replace("  ", " ")
            Me.cmsDeleteColumn.Enabled = False
            Me.cmsDeleteClass.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteClass, "").Replace("  ", " ")
            Me.cmsDeleteClass.Enabled = False
            Me.cmsAddClass.Enabled = False
            Me.cmsSelectField.Enabled = False
            Me.cmsDeleteField.Enabled = False
            Dim info = Me.DgvClasses1.HitTest(e.X, e.Y)
            If info.Type = DataGridViewHitTestType.RowHeader OrElse info.Type = DataGridViewHitTestType.Cell Then
                Me.DgvClasses1.ClearSelection()
                Me.DgvClasses1.Rows(info.RowIndex).Selected = True
                ' Delete Column applies only to column rows, not the fixed rows or the new-row
                ' placeholder; its caption names the row's alias.
                If info.RowIndex > 2 AndAlso Not Me.DgvClasses1.Rows(info.RowIndex).IsNewRow Then
                    Dim col As String = ""
                    Try
                        col = (TryCast(Me.DgvClasses1.Rows(info.RowIndex).DataBoundItem, DataRowView)?.Row)(CAlias).ToString
                    Catch
                    End Try
                    Me.cmsDeleteColumn.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteColumn, String.Format("'{0}'", col))
                    Me.cmsDeleteColumn.Enabled = True
                End If
            End If
            ' Add Class is offered on any cell or column header. Delete Class is offered only for
            ' a non-main class column, and it selects a cell in that column. On a header click it
            ' uses the selected row, or row 1 when none is selected.
            If info.Type = DataGridViewHitTestType.Cell OrElse info.Type = DataGridViewHitTestType.ColumnHeader Then
                Me.cmsAddClass.Enabled = True

                If info.ColumnIndex > -1 Then
                    Dim clss = TryCast(DgvClasses1.Columns(info.ColumnIndex).Tag, StructuredClassItem)
                    If clss IsNot Nothing AndAlso Not clss.IsMainClass Then
                        If info.RowIndex <> -1 Then
                            DgvClasses1.Rows(info.RowIndex).Cells(info.ColumnIndex).Selected = True
                        Else
                            If DgvClasses1.SelectedRows.Count > 0 Then
                                DgvClasses1.Rows(DgvClasses1.SelectedRows.Item(0).Index).Cells(info.ColumnIndex).Selected = True
                            Else
                                DgvClasses1.Rows(1).Cells(info.ColumnIndex).Selected = True
                            End If

                        End If
                        Me.cmsDeleteClass.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteClass, String.Format("'{0}'", DgvClasses1.Columns(info.ColumnIndex).HeaderText))
                        Me.cmsDeleteClass.Enabled = True
                        ' DeleteClass_Click reads the class from this Tag when run from the menu.
                        Me.cmsDeleteClass.Tag = clss
                    End If
                End If
            End If
            ' Field commands need a class cell in row 1 or later (not the Visible row) and not the
            ' new-row placeholder. Delete Field also needs the first selected cell to show a
            ' non-empty value, whose text goes into the caption.
            If info.Type = DataGridViewHitTestType.Cell AndAlso info.RowIndex > 0 AndAlso info.ColumnIndex > -1 AndAlso Not DgvClasses1.Rows(info.RowIndex).IsNewRow AndAlso TypeOf DgvClasses1.Columns(info.ColumnIndex).Tag Is StructuredClassItem Then
                Me.cmsSelectField.Enabled = True
                Me.cmsDeleteField.Enabled = True
                Dim col As String = Convert.ToString(DgvClasses1.SelectedCells(0).Value)
                If String.IsNullOrEmpty(col) Then
                    Me.cmsDeleteField.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteField, "").Replace("  ", " ")
                    Me.cmsDeleteField.Enabled = False
                Else
                    Me.cmsDeleteField.Text = String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteField, String.Format("'{0}'", col))
                    Me.cmsDeleteField.Enabled = True
                End If
            End If
            info = Nothing
            Me.ContextMenuStripStructure.Show(Me.DgvClasses1, e.Location)
        End If
    End Sub
    ''' <summary>
    ''' Offers every class from ClassList.List whose Guid is not already shown by a non-main column.
    ''' Each chosen class becomes an enabled non-main item, with one blank column per main-class
    ''' column carrying the same Guid. It is appended to the model and gets a button column set up
    ''' like those built by the SelectedObject setter.
    ''' </summary>
    Private Sub AddClass_Click(sender As Object, e As EventArgs) Handles cmsAddClass.Click, tsbAddClass.Click

        Dim mc As StructuredClass = TryCast(Me.SelectedObject, StructuredClass)
        If mc IsNot Nothing Then
            Dim columns As New List(Of String)
            Dim nodes As New List(Of DevComponents.AdvTree.Node)
            For Each c As DataGridViewColumn In Me.DgvClasses1.Columns
                Dim cls = TryCast(c.Tag, StructuredClassItem)
                If cls IsNot Nothing AndAlso Not cls.IsMainClass Then
                    columns.Add(cls.Class.Guid)
                End If
            Next
            For Each c As [Class] In From v In ClassList.List Where Not columns.Contains(v.Guid)
                Dim n As New DevComponents.AdvTree.Node(c.Name)
                n.Tag = c
                n.Image = c.GetPicture(16, 16)
                ' Falls back to the generic class icon when the class supplies no picture.
                If n.Image Is Nothing Then n.Image = My.Resources.Classes_16x
                nodes.Add(n)
            Next
            Using fs As New SelectionTreeForm
                fs.SetNodeForSelection(nodes, True, My.Resources.Language.NodeForSelection_AddClass, My.Resources.Language.NodeForSelection_NoUnusedClass)
                If fs.ShowDialog(Me) = DialogResult.OK Then
                    For Each ic As IViewBox In fs.SelectedItems
                        Dim cls As New StructuredClassItem(ic.Guid, False) With {.Enabled = True}
                        For Each col As StructuredClassColumn In mc.MainClass.Columns
                            cls.Columns.Add(New StructuredClassColumn(col.Guid))
                        Next

                        mc.Classes.Add(cls)
                        Dim b As DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn = New DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn() With {.HeaderText = cls.Name, _
                                                                                                                               .Frozen = cls.IsMainClass,
                                                                                                                               .SortMode = DataGridViewColumnSortMode.NotSortable,
                                                                                                                               .TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left,
                                                                                                                               .ImagePosition = DevComponents.DotNetBar.eImagePosition.Left,
                                                                                                                               .UseColumnTextForButtonValue = False,
                                                                                                                               .Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled,
                                                                                                                               .ColorTable = DevComponents.DotNetBar.eButtonColor.Flat,
                                                                                                                               .FlatStyle = FlatStyle.Flat}
                        b.Tag = cls
                        Dim ind = Me.DgvClasses1.Columns.Add(b)
                        ' The new item's Order is taken from the new grid column's DisplayIndex,
                        ' as ColumnDisplayIndexChanged would set it.
                        cls.Order = Me.DgvClasses1.Columns(ind).DisplayIndex
                        Dim bc As DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn = Me.DgvClasses1.Columns(ind)
                        AddHandler bc.BeforeCellPaint, AddressOf Me.DgvClasses1_BeforeCellPaint
                        AddHandler bc.Click, AddressOf Me.DgvClasses1_ButtonClick
                        ' Same per-row cell setup as in the setter, limited to the new column: a
                        ' checkbox in the Visible row and tooltips in the Icon and Key rows. This
                        ' item is never the main class, so its checkbox stays editable.
                        For Each row As DataGridViewRow In Me.DgvClasses1.Rows
                            If Not row.IsNewRow Then
                                Dim r As DataRow = (TryCast(row.DataBoundItem, DataRowView)?.Row)
                                If Not IsDBNull(r(CRowType)) Then
                                    Dim typ = r(CRowType)
                                    If typ = RowType.Visible Then
                                        If cls IsNot Nothing Then
                                            Dim cch As New DataGridViewCheckBoxCell
                                            cch.ThreeState = False
                                            cch.FalseValue = False
                                            cch.TrueValue = True
                                            cch.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                            cch.ToolTipText = My.Resources.Language.StructuredConfiguration_colChecked_Tooltip
                                            Me.DgvClasses1.Item(ind, row.Index) = cch

                                        End If
                                    ElseIf typ = RowType.StructuredClassColumn Then
                                    ElseIf typ = RowType.Icon Then
                                        Me.DgvClasses1.Item(ind, row.Index).ToolTipText = My.Resources.Language.StructuredConfiguration_colIconColumn_Tooltip
                                    ElseIf typ = RowType.Key Then
                                        Me.DgvClasses1.Item(ind, row.Index).ToolTipText = My.Resources.Language.StructuredConfiguration_colKeyColumn_Tooltip
                                    End If
                                End If
                            End If
                        Next
                    Next
                    RaiseEvent Changed(Me, New EventArgs())
                End If
            End Using
        End If
    End Sub
    Private Sub DeleteClass_Click(sender As Object, e As EventArgs) Handles cmsDeleteClass.Click, tsbDeleteClass.Click
        Dim mc As StructuredClass = TryCast(Me.SelectedObject, StructuredClass)
        If mc Is Nothing Then Exit Sub
        ' No is the default button, so pressing Enter leaves the class in place.
        If MsgBox(My.Resources.Language.StructuredConfiguration_Msg_DeleteClassQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, My.Resources.Language.StructuredConfiguration_Msg_DeleteClass) = MsgBoxResult.Yes Then
            ' The class is taken from the menu's Tag, or from the current cell's column for the
            ' toolbar. The Tag match then finds the grid column to remove.
            Dim ind = Me.DgvClasses1.CurrentCell.ColumnIndex
            Dim cls As StructuredClassItem = If(sender Is cmsDeleteClass, TryCast(cmsDeleteClass.Tag, StructuredClassItem), TryCast(DgvClasses1.Columns(ind).Tag, StructuredClassItem))
            Dim col As DataGridViewColumn = DgvClasses1.Columns.Cast(Of Object).Where(Function(c) c.tag Is cls).FirstOrDefault
            If col IsNot Nothing Then DgvClasses1.Columns.Remove(col)
            ' The item is removed from the model after its grid column; if no column carries it as
            ' Tag, only the model changes.
            mc.Classes.Remove(cls)
            RaiseEvent Changed(Me, New EventArgs())
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Pairs a stored field name with the text shown for it.
    ''' </summary>
    Private Class ColItem
        Private _Value As String
        Private _DisplayValue As String
        Public Sub New(value As String, displayValue As String)
            _Value = value
            _DisplayValue = displayValue
        End Sub
        Public ReadOnly Property Value As String
            Get
                Return _Value
            End Get
        End Property
        Public ReadOnly Property DisplayValue As String
            Get
                Return _DisplayValue
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Builds the choice list for a class: an empty entry first, then the class-area columns sorted
    ''' by name (only icon columns when isIcon). Each is shown as field name plus " (alias)" when an
    ''' alias exists. Non-icon lists of a non-main class also get numbered attribute entries: with
    ''' AttributeCount 3, values DPSAttribute1 to DPSAttribute3. A Nothing item gives an empty list.
    ''' </summary>
    Private Function GetList(sci As StructuredClassItem, isIcon As Boolean) As BindingList(Of ColItem)
        Dim res As New BindingList(Of ColItem)
        If sci IsNot Nothing Then
            res.Add(New ColItem("", ""))
            If isIcon Then
                For Each c In From col In sci.Class.ColumnsClassArea.List Where col.Icon Order By col.Name
                    res.Add(New ColItem(c.Field.Name, c.Field.Name & If(String.IsNullOrEmpty(c.AliasName), "", String.Format(" ({0})", c.AliasName))))
                Next
            Else
                For Each c In From col In sci.Class.ColumnsClassArea.List Order By col.Name
                    res.Add(New ColItem(c.Field.Name, c.Field.Name & If(String.IsNullOrEmpty(c.AliasName), "", String.Format(" ({0})", c.AliasName))))
                Next
                If Not sci.IsMainClass Then
                    For i As Integer = 1 To ConnectedClass.AttributeCount
                        res.Add(New ColItem(String.Format("{0}{1}", "DPSAttribute", i), String.Format("Attribut {0}", i)))
                    Next
                End If
            End If
        End If
        Return res
    End Function
    ''' <summary>
    ''' A selected cell alone first selects its row. The deletion then goes through UserDeletingRow
    ''' with made-up event args, so the fixed-row guard, the confirmation and the model cleanup all
    ''' apply. The grid row is removed only when that handler did not cancel.
    ''' </summary>
    Private Sub cmsDeleteColumn_Click(sender As Object, e As EventArgs) Handles cmsDeleteColumn.Click
        If DgvClasses1.SelectedRows.Count = 0 AndAlso DgvClasses1.SelectedCells.Count > 0 Then DgvClasses1.Rows(DgvClasses1.SelectedCells(0).RowIndex).Selected = True
        If DgvClasses1.SelectedRows.Count > 0 Then
            Dim ea As New DataGridViewRowCancelEventArgs(Me.DgvClasses1.SelectedRows.Item(0))
            Me.DgvClasses1_UserDeletingRow(Me.DgvClasses1, ea)
            If Not ea.Cancel Then
                Dim ind = Me.DgvClasses1.SelectedRows.Item(0).Index
                Me.DgvClasses1.Rows.RemoveAt(ind)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the field picker for the first selected class cell. The current mapping is read first
    ''' so the dialog can preselect it. For Key and Icon a throwaway column object carries the
    ''' item's value and origin; for a column row it is the class's own column with the row's Guid.
    ''' The Visible row leaves it Nothing.
    ''' </summary>
    Private Sub cmsSelectField_Click(sender As Object, e As EventArgs) Handles cmsSelectField.Click
        Dim cls As StructuredClassItem = TryCast(DgvClasses1.SelectedCells(0).OwningColumn.Tag, StructuredClassItem)
        Dim r = TryCast(DgvClasses1.SelectedCells(0).OwningRow.DataBoundItem, DataRowView)?.Row
        If cls IsNot Nothing AndAlso r IsNot Nothing Then
            Dim isIcon As Boolean = False
            Dim scc As StructuredClassColumn = Nothing
            Select Case r(CRowType)
                Case RowType.Key
                    scc = New StructuredClassColumn("") With {.Field = cls.KeyColumn, .Origin = cls.KeyColumnOrigin}
                Case RowType.Icon
                    isIcon = True
                    scc = New StructuredClassColumn("") With {.Field = cls.IconColumn, .Origin = cls.IconColumnOrigin}
                Case RowType.StructuredClassColumn
                    Dim ref As StructuredClassColumn = TryCast(r(CStructuredClassColumn), StructuredClassColumn)
                    If ref IsNot Nothing Then scc = cls.Columns.Where(Function(c) c.Guid.Equals(ref.Guid)).FirstOrDefault
            End Select
            Dim main As DevComponents.AdvTree.Node = Nothing
            Dim nodes As New List(Of DevComponents.AdvTree.Node)
            ' First entry has no Tag; choosing it yields Nothing below, which clears the mapping.
            nodes.Add(New DevComponents.AdvTree.Node("Leeren") With {.Tag = Nothing, .Image = My.Resources.Delete_16x})
            ' Field choices are class-area columns by Order, limited to icon columns for the Icon
            ' row. The entry whose field name matches the current mapping, ignoring case, is
            ' preselected when that mapping comes from a field.
            For Each c As Column In From col In cls.Class.ColumnsClassArea.List Select col Order By col.Order
                If Not isIcon OrElse c.Icon = isIcon Then
                    Dim n As New DevComponents.AdvTree.Node(c.Name) With {.Tag = c, .Image = My.Resources.Columns_16x}
                    nodes.Add(n)
                    If scc IsNot Nothing AndAlso scc.Origin = StructuredClassColumn.OriginEnum.Field AndAlso scc.Field.Equals(c.Field.Name, StringComparison.OrdinalIgnoreCase) Then main = n
                End If
            Next
            Dim nodea As List(Of DevComponents.AdvTree.Node) = Nothing
            ' Non-main classes also get an attribute list. Other non-main items whose class has a
            ' connection to this class contribute that connection's attribute columns, those with
            ' Attribute above 0 and an alias. The aliases are merged without case-insensitive
            ' duplicates and sorted.
            If Not cls.IsMainClass Then
                nodea = New List(Of DevComponents.AdvTree.Node)
                Dim mc As StructuredClass = TryCast(Me.SelectedObject, StructuredClass)
                Dim ncols As New List(Of String)
                For Each scci In From c In mc.Classes Where c.IsMainClass = False AndAlso c.Class.ConnectedClasses.Where(Function(cc) cc.Guid.Equals(cls.Class.Guid)).Any Select c.Class.ConnectedClasses.Where(Function(cc) cc.Guid.Equals(cls.Class.Guid)).FirstOrDefault
                    For Each ccol In From lst In scci.Columns.List Where lst.Attribute > 0 AndAlso Not String.IsNullOrEmpty(lst.AliasName) Select lst Order By lst.Order
                        If Not isIcon OrElse ccol.Icon = isIcon Then
                            If Not ncols.Contains(ccol.AliasName, StringComparer.OrdinalIgnoreCase) Then ncols.Add(ccol.AliasName)
                        End If
                    Next
                Next
                ncols.Sort()
                For Each col In ncols
                    ' Attribute = 1 marks these made-up entries, so the Attribute = 0 test after
                    ' the dialog stores them with attribute origin.
                    Dim cl = New Column With {.Name = col, .AliasName = col, .Attribute = 1}
                    Dim n As New DevComponents.AdvTree.Node(cl.Name) With {.Tag = cl, .Image = My.Resources.Connections_16x}
                    nodea.Add(n)
                    If scc IsNot Nothing AndAlso scc.Origin = StructuredClassColumn.OriginEnum.Attribute AndAlso scc.Field.Equals(col, StringComparison.OrdinalIgnoreCase) Then main = n
                Next
            End If
            Using scf As New SelectionStrukturedColumn
                scf.SetNodeForSelection(nodes, nodea, False, My.Resources.Language.StructuredConfiguration_FieldSelection_Title, My.Resources.Language.StructuredConfiguration_FieldSelection_Msg_NoFields, main)
                ' The choice is stored by row kind. Nothing clears the mapping with field origin;
                ' a Column is stored by Name, with field origin when its Attribute is 0 and
                ' attribute origin otherwise. Invalidating the column repaints its origin icons.
                If scf.ShowDialog(Me) = DialogResult.OK AndAlso scf.SelectedItems.Count > 0 Then
                    Select Case r(CRowType)
                        Case RowType.Key
                            If scf.SelectedItems.First Is Nothing Then
                                cls.KeyColumnOrigin = StructuredClassColumn.OriginEnum.Field
                                cls.KeyColumn = ""
                            Else
                                cls.KeyColumnOrigin = If(CType(scf.SelectedItems.First, Column).Attribute = 0, StructuredClassColumn.OriginEnum.Field, StructuredClassColumn.OriginEnum.Attribute)
                                cls.KeyColumn = CType(scf.SelectedItems.First, Column).Name
                            End If
                            Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                        Case RowType.Icon
                            If scf.SelectedItems.First Is Nothing Then
                                cls.IconColumnOrigin = StructuredClassColumn.OriginEnum.Field
                                cls.IconColumn = ""
                            Else
                                cls.IconColumnOrigin = If(CType(scf.SelectedItems.First, Column).Attribute = 0, StructuredClassColumn.OriginEnum.Field, StructuredClassColumn.OriginEnum.Attribute)
                                cls.IconColumn = CType(scf.SelectedItems.First, Column).Name
                            End If
                            Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                        Case RowType.StructuredClassColumn
                            If scf.SelectedItems.First Is Nothing Then
                                scc.Origin = StructuredClassColumn.OriginEnum.Field
                                scc.Field = ""
                            Else
                                scc.Origin = If(CType(scf.SelectedItems.First, Column).Attribute = 0, StructuredClassColumn.OriginEnum.Field, StructuredClassColumn.OriginEnum.Attribute)
                                scc.Field = CType(scf.SelectedItems.First, Column).Name

                            End If
                            Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                    End Select
                    RaiseEvent Changed(Me, New EventArgs())
                End If
            End Using

        End If
    End Sub
    ''' <summary>
    ''' After confirmation, resets the mapping of the first selected cell to empty with field
    ''' origin. For a column row, the class's own column with the row's Guid is reset.
    ''' </summary>
    Private Sub cmsDeleteField_Click(sender As Object, e As EventArgs) Handles cmsDeleteField.Click
        Dim cls As StructuredClassItem = TryCast(DgvClasses1.SelectedCells(0).OwningColumn.Tag, StructuredClassItem)
        Dim r = TryCast(DgvClasses1.SelectedCells(0).OwningRow.DataBoundItem, DataRowView)?.Row
        If cls IsNot Nothing AndAlso r IsNot Nothing Then
            If MsgBox(My.Resources.Language.StructuredConfiguration_Msg_DeleteFieldQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, String.Format(My.Resources.Language.StructuredConfiguration_Msg_DeleteField, String.Format("'{0}'", DgvClasses1.SelectedCells.Item(0).Value))) = MsgBoxResult.Yes Then
                Dim itemClass As [Class] = cls.Class
                Select Case r(CRowType)
                    Case RowType.Key
                        cls.KeyColumnOrigin = StructuredClassColumn.OriginEnum.Field
                        cls.KeyColumn = ""
                        Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                    Case RowType.Icon
                        cls.IconColumnOrigin = StructuredClassColumn.OriginEnum.Field
                        cls.IconColumn = ""
                        Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                    Case RowType.StructuredClassColumn
                        Dim scc As StructuredClassColumn = TryCast(r(CStructuredClassColumn), StructuredClassColumn)
                        If scc IsNot Nothing Then
                            Dim val = cls.Columns.Where(Function(c) c.Guid.Equals(scc.Guid)).FirstOrDefault
                            val.Origin = StructuredClassColumn.OriginEnum.Field
                            val.Field = ""

                            Me.DgvClasses1.InvalidateColumn(DgvClasses1.SelectedCells(0).ColumnIndex)
                        End If
                End Select
                RaiseEvent Changed(Me, New EventArgs())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the insertion line from the drag state. The row in _rowTop gets a 1-pixel bar on its
    ''' top edge; the row in _rowBottom gets a 2-pixel bar near its bottom edge. Example: a row at Y
    ''' 40 with height 22 gets a top bar at 40, or a bottom bar starting at 61.
    ''' </summary>
    Private Sub DgvClasses1_RowPostPaint(sender As System.Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DgvClasses1.RowPostPaint
        Dim row As Integer = e.RowIndex
        If row = _rowTop Then
            ' Draw a line across the top of the row.
            Dim rect = New Rectangle(e.RowBounds.X, e.RowBounds.Y, e.RowBounds.Width, _insertionIndicatorHeight - 1)
            e.Graphics.FillRectangle(Brushes.Black, rect)
        ElseIf row = _rowBottom Then
            ' Draw a line across the bottom of the row.
            Dim rect = New Rectangle(e.RowBounds.X, e.RowBounds.Y + e.RowBounds.Height - _insertionIndicatorHeight + 1, e.RowBounds.Width, _insertionIndicatorHeight)
            e.Graphics.FillRectangle(Brushes.Black, rect)
        End If
    End Sub

    <DebuggerStepThrough()>
    Private Sub DgvClasses1_MouseMove(sender As Object, e As MouseEventArgs) Handles DgvClasses1.MouseMove
        ' With the left button held and the pointer outside the drag-start area, the drag starts.
        ' It carries the source row index as an Integer, which DragDrop reads back by that type.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            If _mouseDownRectangle <> Rectangle.Empty AndAlso Not _mouseDownRectangle.Contains(e.X, e.Y) Then
                Me.DgvClasses1.DoDragDrop(_rowIndexFromMouseDown, DragDropEffects.Move)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tracks the drop position while dragging. Targets above row 3, including no row at all, are
    ''' refused. On a row's upper half the line goes between it and the previous row, and the drop
    ''' index is that row. On the lower half the line goes between it and the next row, and the drop
    ''' index is the next row. Example: a row spanning 66 to 88 has its middle at 77, so Y 70 is the
    ''' upper half. A neighbour that is not displayed scrolls the grid by one row.
    ''' </summary>
    <DebuggerStepThrough()>
    Private Sub DgvClasses1_DragOver(sender As Object, e As DragEventArgs) Handles DgvClasses1.DragOver

        e.Effect = DragDropEffects.Move

        ' Ermitteln, welche Zeile unter dem Mauszeiger liegt.
        Dim p As Point = Me.DgvClasses1.PointToClient(New Point(e.X, e.Y))
        Dim rowIndex As Integer = Me.DgvClasses1.HitTest(p.X, p.Y).RowIndex

        If rowIndex < 3 Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' Ermittel, welche Stelle derzeit schon aktiv ist - die muss ggf. später noch invalidiert werden.
        Dim currentRowTop As Integer = _rowTop
        Dim currentRowBottom As Integer = _rowBottom

        _rowTop = -99
        _rowBottom = -99

        If rowIndex = -1 Then
            _rowTop = -99
            _rowBottom = -99
            _rowIndexOfItemUnderMouseToDrop = -1
        Else
            Dim targetRowHalf As Integer = (Me.DgvClasses1.GetRowDisplayRectangle(rowIndex, False).Top + Me.DgvClasses1.GetRowDisplayRectangle(rowIndex, False).Bottom) / 2
            If p.Y < targetRowHalf Then
                _rowTop = rowIndex
                Dim previousRow As Integer = rowIndex - 1

                _rowIndexOfItemUnderMouseToDrop = rowIndex
                If previousRow >= 0 Then
                    _rowBottom = previousRow
                    If (Not Me.DgvClasses1.Rows(previousRow).Displayed) Then
                        Me.DgvClasses1.FirstDisplayedScrollingRowIndex = (Me.DgvClasses1.FirstDisplayedScrollingRowIndex - 1)
                    End If
                End If
            Else
                _rowBottom = rowIndex
                Dim nextRow As Integer = rowIndex + 1

                _rowIndexOfItemUnderMouseToDrop = rowIndex
                If nextRow <= Me.DgvClasses1.Rows.Count Then
                    _rowIndexOfItemUnderMouseToDrop = nextRow
                End If

                If nextRow < Me.DgvClasses1.Rows.Count Then
                    _rowTop = nextRow
                    If (Not Me.DgvClasses1.Rows(nextRow).Displayed) Then
                        Me.DgvClasses1.FirstDisplayedScrollingRowIndex = (Me.DgvClasses1.FirstDisplayedScrollingRowIndex + 1)
                    End If
                End If
            End If
        End If

        ' Neue Rechtecksgrenzen für die beiden aktuellen Positionen
        Dim rectanglesToInvalidate As New List(Of Integer)

        If _rowTop <> currentRowTop Then
            If _rowTop <> -99 AndAlso Not rectanglesToInvalidate.Contains(_rowTop) Then rectanglesToInvalidate.Add(_rowTop)

            If (currentRowTop <> -99) AndAlso Not rectanglesToInvalidate.Contains(currentRowTop) Then
                rectanglesToInvalidate.Add(currentRowTop)
            End If
        End If
        If _rowBottom <> currentRowBottom Then
            If _rowBottom <> -99 AndAlso Not rectanglesToInvalidate.Contains(_rowBottom) Then
                rectanglesToInvalidate.Add(_rowBottom)
            End If
            If (currentRowBottom <> -99) AndAlso Not rectanglesToInvalidate.Contains(currentRowBottom) Then
                rectanglesToInvalidate.Add(currentRowBottom)
            End If
        End If

        For Each rowNumber As Integer In rectanglesToInvalidate
            Me.DgvClasses1.InvalidateRow(rowNumber)
        Next
    End Sub
    ''' <summary>
    ''' The drag left the grid: both lines are removed and the rows that showed them are repainted.
    ''' </summary>
    Private Sub DgvClasses1_DragLeave(sender As Object, e As EventArgs) Handles DgvClasses1.DragLeave
        Dim rectanglesToInvalidate As New List(Of Integer)
        If _rowTop <> -99 Then rectanglesToInvalidate.Add(_rowTop)
        If _rowBottom <> -99 Then rectanglesToInvalidate.Add(_rowBottom)

        _rowTop = -99
        _rowBottom = -99

        For Each rowNumber As Integer In rectanglesToInvalidate
            Me.DgvClasses1.InvalidateRow(rowNumber)
        Next
    End Sub
    ''' <summary>
    ''' Clears the insertion line, then moves the dragged row. Its order value becomes the drop
    ''' index minus 0.1, so the view sorts it just before the row now at that index. Then all rows
    ''' are renumbered 0, 1, … in view order, and column rows pass consecutive Orders from 0 to
    ''' their column objects. Example: fixed rows 0 to 2 and columns at 3 to 6; dropping row 6 on
    ''' the upper half of row 4 gives 3.9, it lands at index 4, and its column gets Order 1.
    ''' </summary>
    Private Sub DgvClasses1_DragDrop(sender As Object, e As DragEventArgs) Handles DgvClasses1.DragDrop
        Dim rectanglesToInvalidate As New List(Of Integer)
        If _rowTop <> -99 Then
            rectanglesToInvalidate.Add(_rowTop)
        End If
        If _rowBottom <> -99 Then
            rectanglesToInvalidate.Add(_rowBottom)
        End If

        _rowTop = -99
        _rowBottom = -99

        For Each rowNumber As Integer In rectanglesToInvalidate
            Me.DgvClasses1.InvalidateRow(rowNumber)
        Next

        If (Me._rowIndexOfItemUnderMouseToDrop <> -1) Then
            If (e.Effect = DragDropEffects.Move) AndAlso e.Data.GetDataPresent(GetType(Integer)) Then
                ' Zeile ermitteln, die gezogen wurde.
                Dim rowIndexFromMouseDown As Integer = CInt(e.Data.GetData(GetType(Integer)))
                Dim dv As DataView = TryCast(Me.DgvClasses1.DataSource, DataView)

                Dim row As DataRowView = dv(rowIndexFromMouseDown)
                row.Row(CRowOrder) = _rowIndexOfItemUnderMouseToDrop - 0.1
                Dim cnt As Integer = 0
                Dim ci As Integer = 0
                For Each r As DataRowView In dv
                    r.Row(CRowOrder) = cnt
                    cnt += 1
                    If Not r.IsNew AndAlso r.Row(CRowType) = RowType.StructuredClassColumn Then
                        DirectCast(r.Row(CStructuredClassColumn), StructuredClassColumn).Order = ci
                        ci += 1
                    End If
                Next

                Me.DgvClasses1.Refresh()
                RaiseEvent Changed(Me, New EventArgs())
            End If

            ' The drop target is reset, so a later drop without a new DragOver does nothing.
            Me._rowIndexOfItemUnderMouseToDrop = -1
        End If
    End Sub
End Class
