''' <summary>
''' Shows, in a grid, the records linked to one record of a class area, split by connection kind
''' onto tabs, and runs linked actions against the selected rows. The constructor builds the tabs
''' and the toolbar from the link definition. The public LoadData stores the current record key and
''' calls the private LoadData, which fetches the table, writes each tab's row count into its
''' caption, rebuilds the columns, binds the data and restores sort and selection. Toolbar buttons,
''' double-clicks and ConnectedAdd all build an ActionInformation from the current record key, the
''' selected rows and the tab's connection kind. Depending on the action's result flags, the grid
''' then reloads or RefreshClassArea is raised.
''' </summary>
Public Class ConnectedGrid

    ''' <summary>
    ''' Makes Return step through cells like Tab. From the bottom-right cell it hands focus to the
    ''' owning control's tab strip instead; if the parent is not a ConnectedGrid, focus stays where
    ''' it is.
    ''' </summary>
    Private Class DpsGrid : Inherits DataGridView
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            Try
                If e.KeyCode = Keys.Return Then
                    ' The last cell is the one in the highest column index and row index, e.g.
                    ' column 3, row 9 in a grid of 4 columns and 10 rows.
                    If CurrentCell.ColumnIndex = Me.Columns.Count - 1 AndAlso CurrentCell.RowIndex = Rows.Count - 1 Then
                        Dim _connectedGrid As ConnectedGrid = TryCast(Parent, ConnectedGrid)
                        If _connectedGrid IsNot Nothing Then
                            _connectedGrid.TabConnector.Focus()
                        End If
                    Else
                        ProcessTabKey(e.KeyData)
                    End If
                    ' Returning True marks Return as handled, so the base grid does not also apply
                    ' its own Return handling and move down a row.
                    Return True
                End If
                Return MyBase.ProcessDataGridViewKey(e)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same Return handling as ProcessDataGridViewKey, for the key when it arrives on the
        ''' dialog-key path.
        ''' </summary>
        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If keyData = Keys.Return Then
                If CurrentCell.ColumnIndex = Me.Columns.Count - 1 AndAlso CurrentCell.RowIndex = Rows.Count - 1 Then
                    Dim _connectedGrid As ConnectedGrid = TryCast(Parent, ConnectedGrid)
                    If _connectedGrid IsNot Nothing Then
                        _connectedGrid.TabConnector.Focus()
                    End If
                Else
                    ProcessTabKey(keyData)
                End If
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End Function

        ''' <summary>
        ''' The selection uses system highlight colours only while the grid has focus. OnLostFocus
        ''' switches it to light gray, so selected rows stay visible but look inactive.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            DefaultCellStyle.SelectionBackColor = Color.LightGray
            DefaultCellStyle.SelectionForeColor = SystemColors.ControlText
            MyBase.OnLostFocus(e)
        End Sub

    End Class

    ''' <summary>
    ''' Key of the current class-area record, empty until the public LoadData sets it; the private
    ''' LoadData does nothing while it is empty.
    ''' </summary>
    Private ReadOnly _classClassArea As [Class]
    Private ReadOnly _classLinkArea As ConnectedClass
    Private _classAreaDpsGuid As String = ""

    ''' <summary>
    ''' Bound to the grid once in the constructor; each reload only swaps its DataSource.
    ''' </summary>
    Private ReadOnly _bs As New BindingSource
    ''' <summary>
    ''' Layout key for every GridUtil call, built from both GUIDs so each pairing of class area and
    ''' link area keeps its own column layout.
    ''' </summary>
    Private ReadOnly _gridSaveName As String = ""
    ''' <summary>
    ''' One shared empty image used for every icon cell that has no icon.
    ''' </summary>
    Private ReadOnly _blankIcon As New Bitmap(32, 32)

    ''' <summary>
    ''' Raised by ActionClick when an action's result contains FillLoad.
    ''' </summary>
    Public Event RefreshClassArea(ByVal sender As Object, ByVal e As EventArgs)
    Public Sub New(ByVal cls As [Class], ByVal connected As ConnectedClass, ByVal username As String)
        _classClassArea = cls
        _classLinkArea = connected
        _gridSaveName = "ClassArea_" & _classClassArea.Guid & "_LinkArea_" & _classLinkArea.Guid
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        TabConnector.TabPages("tabParent").Tag = ConnectionEnum.Update
        ' These tags are what Connector reads and what LoadData uses as SOLROTIAConnection filter
        ' values.
        TabConnector.TabPages("tabChild").Tag = ConnectionEnum.Add
        TabConnector.TabPages("tabEqual").Tag = ConnectionEnum.Equal
        ' Only a class linked to itself offers the parent, child and equal tabs, each one removed
        ' when not allowed. Select Case True then picks the first allowed tab in the order child,
        ' equal, parent.
        If _classClassArea.Guid = _classLinkArea.Guid Then
            If _classLinkArea.AllowParent = False Then TabConnector.TabPages.Remove(TabConnector.TabPages("tabParent"))
            If _classLinkArea.AllowChild = False Then TabConnector.TabPages.Remove(TabConnector.TabPages("tabChild"))
            If _classLinkArea.AllowEqual = False Then TabConnector.TabPages.Remove(TabConnector.TabPages("tabEqual"))
            Select Case True
                Case _classLinkArea.AllowChild
                    TabConnector.SelectedTab = TabConnector.TabPages("tabChild")
                Case _classLinkArea.AllowEqual
                    TabConnector.SelectedTab = TabConnector.TabPages("tabEqual")
                Case _classLinkArea.AllowParent
                    TabConnector.SelectedTab = TabConnector.TabPages("tabParent")
            End Select
        Else
            ' A link to a different class keeps only the equal tab and hides the strip, so
            ' Connector yields Equal here.
            TabConnector.TabPages.Remove(TabConnector.TabPages("tabParent"))
            TabConnector.TabPages.Remove(TabConnector.TabPages("tabChild"))
            TabConnector.Visible = False
        End If
        ' Toolbar buttons come first from the linked class's link-area actions, then from the
        ' link's own actions. Each Tag carries the Action that ActionClick executes, and a button
        ' is hidden when the user cannot execute it.
        For Each linkClassAction As ActionItem In _classLinkArea.Class.ActionsLinkArea
            Dim tsi As ToolStripItem = ToolStripConnected.Items.Add(linkClassAction.Action.Name, linkClassAction.Action.Picture, New EventHandler(AddressOf ActionClick))
            tsi.DisplayStyle = ToolStripItemDisplayStyle.Image
            tsi.Tag = linkClassAction.Action
            tsi.Enabled = True
            tsi.Visible = linkClassAction.CanExecute(username)
        Next
        For Each connectedAction As ActionItem In _classLinkArea.Actions
            Dim tsi As ToolStripItem = ToolStripConnected.Items.Add(connectedAction.Action.Name, connectedAction.Action.Picture, New EventHandler(AddressOf ActionClick))
            tsi.DisplayStyle = ToolStripItemDisplayStyle.Image
            tsi.Tag = connectedAction.Action
            tsi.Enabled = True
            tsi.Visible = connectedAction.CanExecute(username)
        Next
        ' Hidden items still count here, so the toolbar stays visible if all its buttons are
        ' hidden.
        If ToolStripConnected.Items.Count = 0 Then ToolStripConnected.Visible = False
        dgvConnected.DataSource = _bs
    End Sub

    ''' <summary>
    ''' Fetches only when the record key changes or reload is True; passing the same key without
    ''' reload keeps the current data. The private call passes rememberSort False, so the table's
    ''' default sort from GetSort applies rather than the previous column sort.
    ''' </summary>
    Public Sub LoadData(ByVal classTopDpsGuid As String, ByVal reload As Boolean)
        If _classAreaDpsGuid <> classTopDpsGuid Or reload Then
            _classAreaDpsGuid = classTopDpsGuid
            LoadData(True, False)
        End If
    End Sub

    ''' <summary>
    ''' Lets callers read which connected rows are selected, e.g. before calling actions themselves.
    ''' </summary>
    Public ReadOnly Property SelectedRows As DataGridViewSelectedRowCollection
        Get
            Return dgvConnected.SelectedRows
        End Get
    End Property

    Public ReadOnly Property BindingSource As BindingSource
        Get
            Return _bs
        End Get
    End Property

    ''' <summary>
    ''' Each tab's Tag holds its ConnectionEnum, and its integer value matches the SOLROTIAConnection
    ''' column. The setter selects the first tab with that tag and leaves the selection unchanged if
    ''' none matches.
    ''' </summary>
    Private Property Connector As ConnectionEnum
        Get
            Return CType(TabConnector.SelectedTab.Tag, ConnectionEnum)
        End Get
        Set(ByVal value As ConnectionEnum)
            ' Comparing the Object tag with the enum value is late-bound, matching by the enum's
            ' value.
            For Each page As TabPage In From tab As TabPage In TabConnector.TabPages() Where tab.Tag = value
                TabConnector.SelectedTab = page
                Exit For
            Next
        End Set
    End Property

    ''' <summary>
    ''' Links dpsGuidToAdd to the current record with the selected tab's connection kind. Nothing
    ''' happens without an add action, or when a class linked to itself would link the record to
    ''' itself.
    ''' </summary>
    Public Sub ConnectedAdd(ByVal dpsGuidToAdd As String)
        Dim dt As DataTable = TryCast(_bs.DataSource, DataTable)
        ' A fresh DataView over the table has no tab filter, so the duplicate check below sees
        ' links of every connection kind.
        Dim dv As New DataView(dt)
        If _classLinkArea.ConnectionAddAction IsNot Nothing AndAlso Not (_classClassArea.Guid = _classLinkArea.Guid And _classAreaDpsGuid = dpsGuidToAdd) Then
            Dim ok As Boolean = True
            ' Single quotes are doubled for the filter literal, e.g. O'Neil becomes 'O''Neil'.
            dv.RowFilter = _classLinkArea.Class.Datasource.Index & "='" & Replace(dpsGuidToAdd, "'", "''") & "'"
            ' An existing link asks for confirmation, with No as the default button, and adds
            ' nothing on No.
            If dv.Count > 0 Then ok = (MsgBox(My.Resources.Language.Msg_ConnectionExists, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Resources.Language.Global_Title) = MsgBoxResult.Yes)
            If ok Then
                If _classLinkArea.ConnectionAddAction IsNot Nothing Then
                    Dim ai As New ActionInformation With {
                        .ClassAreaGuid = _classClassArea.Guid,
                        .LinkAreaGuid = _classLinkArea.Guid
                    }
                    ai.ClassAreaDpsGuids.Add(_classAreaDpsGuid)
                    ai.ConnectedGuids.Add(dpsGuidToAdd)
                    ai.Connection = Connector
                    ai.Calling = ActionInformation.CallingEnum.Connection
                    _classLinkArea.ConnectionAddAction.Execute(ai)
                End If
                ' Reloads and keeps the user's column sort, so the new link appears in the current
                ' order.
                LoadData(True, True)
            End If
        End If
    End Sub

    Private Sub dgvConnected_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvConnected.CellFormatting
        ' Icon columns have no DataPropertyName, so their image comes only from here, looked up by
        ' column name, or by the attribute field for attribute columns. A blank 32x32 bitmap replaces the image column's default placeholder when
        ' no icon is found.
        If e.DesiredType Is GetType(Image) Then
            Dim col As Column = TryCast(dgvConnected.Columns(e.ColumnIndex).Tag, Column)
            If col.Icon Then
                Dim dataPropertyName As String = dgvConnected.Columns(e.ColumnIndex).Name
                ' An attribute column reads its icon key from the same SOLROTIAAttribute field
                ' that a text column for that attribute would bind.
                If col.Attribute <> 0 Then dataPropertyName = "SOLROTIAAttribute" & col.Attribute.ToString.Trim
                Dim drv As DataRowView = TryCast(dgvConnected.Rows(e.RowIndex).DataBoundItem, DataRowView)
                ' A field missing from the table, or a DBNull value, falls through to the blank
                ' icon.
                If drv.DataView.Table.Columns.Contains(dataPropertyName) AndAlso drv(dataPropertyName) IsNot DBNull.Value Then
                    Dim identification As String = drv(dataPropertyName).ToString.Trim
                    If Not String.IsNullOrEmpty(identification) Then
                        Dim icon As Icon = IconList.GetIconByIdentification(identification)
                        If icon IsNot Nothing Then
                            e.Value = icon.Picture(32, 32)
                        End If
                    End If
                End If
                If e.Value Is Nothing Then
                    e.Value = _blankIcon
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only data rows count, since header clicks have row index -1. The link's own double-click
    ''' action wins over the linked class's link-area one.
    ''' </summary>
    Private Sub dgvConnected_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvConnected.CellMouseDoubleClick
        If e.RowIndex >= 0 Then
            Dim doubleclickAction As Action = _classLinkArea.DoubleclickAction
            If doubleclickAction Is Nothing Then doubleclickAction = _classLinkArea.Class.DoubleclickActionLinkArea
            If doubleclickAction IsNot Nothing Then
                ' ActionClick reads the action from sender's Tag, so the grid's Tag holds it just
                ' for the call and is cleared afterwards.
                sender.tag = doubleclickAction
                ActionClick(sender, New EventArgs)
                sender.tag = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' LoadData(False, True) fetches only when nothing is bound yet; otherwise only the row filter
    ''' changes, and tab counts and columns stay as they are.
    ''' </summary>
    Private Sub TabConnector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabConnector.SelectedIndexChanged
        LoadData(False, True)
        Dim dt As DataTable = DirectCast(_bs.DataSource, DataTable)
        If dt IsNot Nothing Then
            dt.DefaultView.RowFilter = "SOLROTIAConnection=" & CInt(Connector).ToString
        End If
    End Sub

    ''' <summary>
    ''' With reload, or when nothing is bound, it remembers the selected keys and the sort, fetches
    ''' the data, updates the tab counts, rebuilds the columns, binds the table and restores the
    ''' sort. Afterwards it clears the selection and reselects rows whose key was remembered.
    ''' </summary>
    Private Sub LoadData(ByVal reload As Boolean, ByVal rememberSort As Boolean)
        If _classAreaDpsGuid.Length > 0 Then
            Dim selectedDpsGuids As New List(Of Object)
            If reload OrElse _bs.DataSource Is Nothing Then
                selectedDpsGuids = (From row As DataGridViewRow In dgvConnected.SelectedRows
                                        Select DirectCast(TryCast(row.DataBoundItem, DataRowView).Row(_classLinkArea.Class.Datasource.Index), Object)).ToList()
                Dim currentSortedColumn As Integer = -1
                If dgvConnected.SortedColumn IsNot Nothing Then currentSortedColumn = dgvConnected.SortedColumn.Index
                Dim currentSortOrder As SortOrder = dgvConnected.SortOrder
                dgvConnected.SuspendLayout()
                Dim dt As DataTable = _classLinkArea.GetData(_classAreaDpsGuid)
                dt.DefaultView.Sort = GetSort()
                ' The grid is unbound while its columns are rebuilt. The new table is bound only
                ' after the saved layout is applied.
                _bs.DataSource = Nothing
                For Each tab As TabPage In TabConnector.TabPages()
                    dt.DefaultView.RowFilter = "SOLROTIAConnection=" & CType(tab.Tag, Integer).ToString
                    ' Strips the old count by cutting at the last space, e.g. "Child (5)" becomes
                    ' "Child". A count is appended only when non-zero, e.g. "Child (3)", so an
                    ' empty tab shows no number.
                    If tab.Text.EndsWith(")") Then
                        tab.Text = tab.Text.Substring(0, InStrRev(tab.Text, " ") - 1)
                    End If
                    If dt.DefaultView.Count > 0 Then
                        tab.Text &= String.Format(" ({0})", dt.DefaultView.Count.ToString)
                    End If
                Next

                ' After the counting loop, the view is left filtered to the selected tab, with the
                ' same expression the tab change handler uses.
                dt.DefaultView.RowFilter = "SOLROTIAConnection=" & CInt(Connector).ToString
                dgvConnected.Columns.Clear()
                ' Only visible columns with Order 0 or higher are shown, in ascending Order.
                Dim sortedList As IOrderedEnumerable(Of Column) = From c As Column In _classLinkArea.Columns.List
                                             Where c.Order >= 0 AndAlso c.Visible
                                             Order By c.Order
                For Each c As Column In sortedList
                    If c.Icon Then
                        Dim cIcon As New DataGridViewImageColumn
                        ' The alias is the header when set, otherwise the column name.
                        cIcon.HeaderText = CStr(IIf(String.IsNullOrEmpty(c.AliasName), c.Name, c.AliasName))
                        cIcon.ReadOnly = True
                        cIcon.Name = c.Name
                        cIcon.Tag = c
                        dgvConnected.Columns.Add(cIcon)
                    Else
                        Dim cText As New DataGridViewTextBoxColumn
                        cText.Tag = c
                        cText.HeaderText = CStr(IIf(String.IsNullOrEmpty(c.AliasName), c.Name, c.AliasName))
                        ' Attribute 0 binds a named field. Any other value binds e.g.
                        ' "SOLROTIAAttribute7" for attribute 7, and the column name equals that
                        ' property name.
                        If c.Attribute = 0 Then
                            cText.DataPropertyName = c.Name
                        Else
                            cText.DataPropertyName = "SOLROTIAAttribute" & c.Attribute.ToString.Trim
                        End If
                        cText.Name = cText.DataPropertyName
                        cText.ReadOnly = True
                        dgvConnected.Columns.Add(cText)
                    End If
                Next
                ' Set before binding, so that binding adds no columns beyond those defined here.
                dgvConnected.AutoGenerateColumns = False
                ' Applies the user's saved layout for this pairing on top of the freshly built
                ' columns.
                GridUtil.Load(dgvConnected, _gridSaveName)

                _bs.DataSource = dt

                dgvConnected.AutoResizeColumns()
                dgvConnected.ResumeLayout()
                ' The sort is restored by the column index taken from the previous column set,
                ' applied to the rebuilt columns.
                If rememberSort AndAlso currentSortedColumn >= 0 Then
                    Select Case currentSortOrder
                        Case SortOrder.Ascending
                            dgvConnected.Sort(dgvConnected.Columns(currentSortedColumn), ComponentModel.ListSortDirection.Ascending)
                        Case SortOrder.Descending
                            dgvConnected.Sort(dgvConnected.Columns(currentSortedColumn), ComponentModel.ListSortDirection.Descending)
                    End Select
                End If
            End If
            ' Cleared so that only rows whose key was remembered end up selected.
            dgvConnected.ClearSelection()
            If selectedDpsGuids.Count > 0 Then
                Dim matchedRows As New List(Of DataGridViewRow)
                For Each c As DataGridViewRow In dgvConnected.Rows
                    ' Keys are matched with Equals on the boxed values, e.g. a string key matches
                    ' an equal string from the new table.
                    If selectedDpsGuids.Contains(TryCast(c.DataBoundItem, DataRowView).Row(_classLinkArea.Class.Datasource.Index)) Then
                        matchedRows.Add(c)
                    End If
                Next
                If matchedRows.Count > 0 Then
                    ' CurrentCell ends on the last matching row, in the first displayed
                    ' column. It is set before the rows are selected, since setting it clears the selection.
                    dgvConnected.CurrentCell = matchedRows(matchedRows.Count - 1).Cells(dgvConnected.FirstDisplayedCell.ColumnIndex)
                End If
                For Each c As DataGridViewRow In matchedRows
                    c.Selected = True
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' sender is a toolbar button or the grid, and its Tag holds the Action to run. The
    ''' ActionInformation carries the current record key, the link GUID, one connected GUID for each
    ''' selected row, and the tab's connection kind.
    ''' </summary>
    Private Sub ActionClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim linkAreaAction As Action = TryCast(sender.tag, Action)
        Dim ai As New ActionInformation With {
            .ClassAreaGuid = _classClassArea.Guid
        }
        ai.ClassAreaDpsGuids.Add(_classAreaDpsGuid)
        ai.LinkAreaGuid = _classLinkArea.Guid
        For Each dgvrConnected As DataGridViewRow In dgvConnected.SelectedRows
            Dim drvConnected As DataRowView = TryCast(dgvrConnected.DataBoundItem, DataRowView)
            ' Connected GUIDs come from the SOLROTIAConnectedGUID column, not from the datasource index
            ' column used for selection.
            ai.ConnectedGuids.Add(CStr(drvConnected("SOLROTIAConnectedGUID")))
        Next
        ai.Connection = Connector
        ai.Calling = ActionInformation.CallingEnum.Connection
        Dim actionResult As ActionExecuteEnum = linkAreaAction.Execute(ai)
        ' The result is a set of flags tested with bitwise And, where any non-zero result counts
        ' as True. Reload and FillLoad may both apply to one result.
        If actionResult And ActionExecuteEnum.Reload Then LoadData(True, True)
        If actionResult And ActionExecuteEnum.FillLoad Then
            RaiseEvent RefreshClassArea(Me, New EventArgs)
        End If
    End Sub

    Private Function GetSort() As String
        ' Builds a DataView sort such as "[Name] ASC, [SOLROTIAAttribute3] DESC". Columns with
        ' SortOrder 0 are not sorted. Brackets allow names with spaces.
        Dim result As String = ""
        ' Visible columns with SortOrder above 0 join in ascending SortOrder. E.g. column A with
        ' SortOrder 2 ascending and attribute 3 with SortOrder 1 descending give
        ' "[SOLROTIAAttribute3] DESC, [A] ASC". No such columns give an empty string, which means
        ' no sort.
        Dim sortedList As IOrderedEnumerable(Of Column) = From c As Column In _classLinkArea.Columns.List
           Where c.SortOrder > 0 AndAlso c.Visible
           Order By c.SortOrder
        For Each c As Column In sortedList
            Dim s As String
            If c.Attribute > 0 Then
                s = "[SOLROTIAAttribute" & c.Attribute.ToString & "]" + IIf(c.SortType = Column.SortTypeEnum.desc, " DESC", " ASC")
            Else
                s = "[" & c.Name & "]" + IIf(c.SortType = Column.SortTypeEnum.desc, " DESC", " ASC")
            End If
            If result.Length > 0 Then result &= ", "
            result &= s
        Next
        Return result
    End Function

    ''' <summary>
    ''' Save, load, delete and standard layout all act on this control's layout key. Delete asks
    ''' first, with No as the default button.
    ''' </summary>
    Private Sub miSave_Click(sender As Object, e As EventArgs) Handles miSave.Click
        GridUtil.Save(dgvConnected, _gridSaveName)
    End Sub

    Private Sub miLoad_Click(sender As Object, e As EventArgs) Handles miLoad.Click
        GridUtil.Load(dgvConnected, _gridSaveName)
    End Sub

    Private Sub miDelete_Click(sender As Object, e As EventArgs) Handles miDelete.Click
        If MsgBox(My.Resources.Language.Msg_DeleteColumnsOrder, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Resources.Language.Global_Title) = vbYes Then
            GridUtil.Delete(dgvConnected, _gridSaveName)
        End If
    End Sub

    Private Sub miStandard_Click(sender As Object, e As EventArgs) Handles miStandard.Click
        GridUtil.Standard(dgvConnected, _gridSaveName)
    End Sub
End Class
