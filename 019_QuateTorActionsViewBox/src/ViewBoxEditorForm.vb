' Shows one grid row per attribute of a record in a modal dialog, lets the user edit each value in
' a cell suited to its kind, and saves only the rows the user changed. The constructor receives
' the read table (each row holds a Column object in "Column" and its value in "Value"), the two
' target tables and the identifiers needed to build a link record. Load adds a "ListValues" table
' to every row and picks the cell type. CellEnter reconfigures the shared combo column for the
' current row, and CellValidating checks typed text and writes the parsed value back into the row.
' OK splits the modified rows by Column.Attribute: values above zero go into the first row of the
' connected table as "AttributeN" columns, and values of zero go into the first row of the write
' table; each table is then written through its datasource. Window geometry is restored in the
' constructor and saved on close, and the nested CalendarCell hosts a date picker as the grid's
' editing control.
Imports System.Globalization
Imports System.Threading
Imports DevComponents.Editors.DateTimeAdv
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports QuateTor.Actions.ViewBox.My.Resources
Imports ViewBox

''' <summary>
''' Callers read DialogResult: OK is set only after the changed values have been written, and Cancel
''' is set by the Cancel button or by a plain Escape.
''' </summary>
Friend Class ViewBoxEditorForm

    ''' <summary>
    ''' Grid source; only rows whose state is ModifiedCurrent are saved on OK, and Load adds the
    ''' "ListValues" column to it.
    ''' </summary>
    Private ReadOnly _read As DataTable = Nothing
    ''' <summary>
    ''' Receives object attributes (Attribute = 0); only its first row is used, and if it is empty
    ''' OK seeds that row from the first row of _read.
    ''' </summary>
    Private ReadOnly _write As DataTable = Nothing
    Private ReadOnly _datasourceWrite As Datasource
    ''' <summary>
    ''' Receives detail attributes (Attribute &gt; 0) in columns named "Attribute" plus the number;
    ''' only row 0 is used, and a row is created with the GUID fields when the table is empty.
    ''' </summary>
    Private ReadOnly _connected As DataTable = Nothing
    ''' <summary>
    ''' Table name passed when _connected is written.
    ''' </summary>
    Private ReadOnly _ccTableWrite As String = ""
    ''' <summary>
    ''' These five identifiers fill GUID, GUID_1, GUID_2, DPSGUID_1 and DPSGUID_2 of a new connected
    ''' row; _connection decides which side goes into _1 and which into _2.
    ''' </summary>
    Private ReadOnly _connectedGuid As String = ""
    Private ReadOnly _classClassAreaGuid As String = ""
    Private ReadOnly _solrotiaClassAreaGuid As String = ""
    Private ReadOnly _classLinkAreaGuid As String = ""
    Private ReadOnly _solrotiaLinkAreaGuid As String = ""
    ''' <summary>
    ''' Its Datasource runs each column's EditListSql to build the selectable values.
    ''' </summary>
    Private ReadOnly _class As [Class] = Nothing
    Private ReadOnly _connection As ConnectionEnum = Nothing
    ''' <summary>
    ''' In Edit mode, rows whose column is EditableEnum.False are locked and drawn gray; other modes
    ''' allow editing them.
    ''' </summary>
    Private ReadOnly _editor As ViewBoxEditor.EditorEnum

    ''' <summary>
    ''' Stores the arguments without checks; the saved geometry is applied after
    ''' InitializeComponent, so it overrides the designer's size and position.
    ''' </summary>
    Public Sub New(editor As ViewBoxEditor.EditorEnum, read As DataTable, write As DataTable,
                   datasourceWrite As Datasource, connected As DataTable, ccTableWrite As String,
                   connectedGuid As String, classClassAreaGuid As String, solrotiaClassAreaGuid As String,
                   classLinkAreaGuid As String, solrotiaLinkAreaGuid As String, connection As ConnectionEnum,
                   [class] As [Class])
        Me._read = read
        Me._write = write
        Me._datasourceWrite = datasourceWrite
        Me._connected = connected
        Me._ccTableWrite = ccTableWrite
        Me._connectedGuid = connectedGuid
        Me._classClassAreaGuid = classClassAreaGuid
        Me._solrotiaClassAreaGuid = solrotiaClassAreaGuid
        Me._classLinkAreaGuid = classLinkAreaGuid
        Me._solrotiaLinkAreaGuid = solrotiaLinkAreaGuid
        Me._connection = connection
        Me._editor = editor
        Me._class = [class]
        ' The Boolean result of TrySetApartmentState is not checked, so the form goes on with
        ' whatever apartment state the thread ends up with.
        If Thread.CurrentThread.GetApartmentState() <> ApartmentState.STA Then Thread.CurrentThread.TrySetApartmentState(ApartmentState.STA)

        InitializeComponent()
        ' The geometry string is keyed by the ViewBoxEditor type; an empty value means nothing was
        ' saved yet, and a failure while applying it is swallowed so the dialog still opens.
        Dim value = ViewBoxUserSettings.ViewBoxEditorWindow(GetType(ViewBoxEditor))
        If Not String.IsNullOrEmpty(value) Then
            Try
                SOLROTIA.FrameWork.Common.Window.SetPositionAndSize(Me, value)
            Catch
            End Try
        End If
    End Sub

    Private Sub ViewBoxEditorForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        colValue.HeaderText = Language.ViewBoxEditorForm_dgvData_colValue

        ' Only the columns defined on the grid are shown, not Column or ListValues from _read.
        dgvData.AutoGenerateColumns = False
        dgvData.DataSource = Me._read
        ' Added after binding; each row gets its own DataTable with Value and DisplayValue, which
        ' CellEnter and CellValidating read later. _read must not already contain a column with
        ' this name, or Columns.Add throws.
        Me._read.Columns.Add("ListValues", GetType(DataTable))
        ' The loop runs over grid rows rather than table rows so that the value cell (index 1) of
        ' the same row can be replaced.
        For Each row As DataGridViewRow In dgvData.Rows
            Dim dataGridViewRow As DataRow = TryCast(row.DataBoundItem, DataRowView).Row
            Dim [column] = DirectCast(dataGridViewRow("Column"), [Column])
            ' Full and List rows get a list table; Date rows get a CalendarCell; False rows get a
            ' plain text box instead of the combo cell.
            Select Case [column].Editable
                Case [Column].EditableEnum.Full, [Column].EditableEnum.List
                    Dim dataTable As New DataTable()
                    dataTable.Columns.Add("Value", GetType(String))
                    dataTable.Columns.Add("DisplayValue", GetType(String))
                    ' Each result row yields DisplayValue from its first column and Value from its
                    ' last, so a query returning (name, id) shows the name but stores the id, and
                    ' a one-column query uses that column for both; DBNull becomes "". A Nothing
                    ' result leaves the list empty.
                    If Not String.IsNullOrEmpty([column].EditListSql) Then
                        Dim tableList = _class.Datasource.Read([column].EditListSql, True)
                        If tableList IsNot Nothing Then
                            Dim lastColumn = tableList.Columns.Count - 1
                            For Each row2 As DataRow In tableList.Rows
                                Dim drLine As DataRow = dataTable.NewRow()
                                drLine("Value") = IIf(IsDBNull(row2(lastColumn)), "", row2(lastColumn).ToString())
                                drLine("DisplayValue") = IIf(IsDBNull(row2(0)), "", row2(0).ToString())
                                dataTable.Rows.Add(drLine)
                            Next
                        End If
                    Else
                        ' Without list SQL the combo cell is replaced: a Boolean field gets a
                        ' three-state check box where DBNull is the indeterminate state, and
                        ' anything else gets a text box.
                        If [column].Field IsNot Nothing AndAlso [column].Field.Type Is GetType(Boolean) Then
                            Dim dataGridViewCheckBoxCell As New DataGridViewCheckBoxCell()
                            dataGridViewCheckBoxCell.ThreeState = True
                            dataGridViewCheckBoxCell.FalseValue = False
                            dataGridViewCheckBoxCell.TrueValue = True
                            dataGridViewCheckBoxCell.IndeterminateValue = DBNull.Value
                            dgvData(1, row.Index) = dataGridViewCheckBoxCell
                        Else
                            Dim dataGridViewTextBoxCell As New DataGridViewTextBoxCell()
                            If [column].Field IsNot Nothing AndAlso [column].Field.Type Is GetType(String) Then
                                ' Limits typing to the field size; CInt throws if Size is outside
                                ' the Integer range.
                                dataGridViewTextBoxCell.MaxInputLength = CInt([column].Field.Size)
                            End If
                            dgvData(1, row.Index) = dataGridViewTextBoxCell
                        End If
                    End If
                    ' An empty list table is stored even when there is no SQL, so later lookups of
                    ' "ListValues" on Full and List rows find a table.
                    dataGridViewRow("ListValues") = dataTable
                    ' Moving the current cell onto the value cell and back raises CellEnter for
                    ' this row, which binds its list to the shared combo column with Value and
                    ' DisplayValue members.
                    If [column].Editable = [Column].EditableEnum.List AndAlso Not String.IsNullOrEmpty([column].EditListSql) Then
                        dgvData.CurrentCell = row.Cells(1)
                        dgvData.CurrentCell = row.Cells(0)
                    End If
                Case [Column].EditableEnum.Date
                    dgvData(1, row.Index) = New CalendarCell()
                Case [Column].EditableEnum.False
                    dgvData(1, row.Index) = New DataGridViewTextBoxCell()
            End Select
        Next
        ' Requires at least one row in _read, otherwise Rows(0) throws; entering this cell also
        ' configures the combo column for the first row.
        dgvData.CurrentCell = dgvData.Rows(0).Cells(1)
    End Sub

    Private Sub ViewBoxEditorForm_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Geometry is read from a normal window, so a minimized state is not what gets saved; a
        ' failure while saving is swallowed so closing always completes.
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Normal
        End If

        Try
            ViewBoxUserSettings.ViewBoxEditorWindow(GetType(ViewBoxEditor)) = SOLROTIA.FrameWork.Common.Window.GetPositionAndSize(Me)
        Catch
        End Try
    End Sub

    Private Sub ViewBoxEditorForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Routes Escape through the Cancel button's click path; Handled and SuppressKeyPress keep
        ' the key from reaching the grid.
        If e.KeyCode = Keys.Escape Then
            'Strg, Alt, Shift dürfen nicht gedrückt sein
            If Not (e.Alt Or e.Control Or e.Shift) Then
                e.Handled = True
                e.SuppressKeyPress = True
                Call Me.Cancel_Button.PerformClick()
            End If
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Commits a pending cell edit into _read so that it is counted among the modified rows
        ' below.
        dgvData.EndEdit()

        ' Unchanged rows are ignored, and so are rows in Added state; when nothing was modified
        ' the dialog simply closes with OK.
        Using view As New DataView(Me._read, "", "", DataViewRowState.ModifiedCurrent)
            If view.Count > 0 Then
                ' Detail attributes are the rows whose Column.Attribute is above zero. The query
                ' is deferred, so Count and the later For Each each evaluate it again.
                Dim changedDetailAttributes = From drv As DataRowView In view Where TryCast(drv("Column"), [Column]).Attribute > 0
                If changedDetailAttributes.Count > 0 Then
                    ' An existing link record is reused, and only its attribute columns are
                    ' overwritten.
                    If Me._connected.Rows.Count = 0 Then
                        Dim connectedDr = Me._connected.NewRow()
                        ' LeftToRight and LeftDirected both put the class side into _1 and the
                        ' link side into _2 and differ only in Equal ("1" against "0");
                        ' RightDirected swaps the sides. Any other value leaves the GUID fields
                        ' unset.
                        Select Case Me._connection
                            Case ConnectionEnum.LeftToRight
                                connectedDr("GUID") = Me._connectedGuid
                                connectedDr("GUID_1") = Me._classClassAreaGuid
                                connectedDr("GUID_2") = Me._classLinkAreaGuid
                                connectedDr("DPSGUID_1") = Me._solrotiaClassAreaGuid
                                connectedDr("DPSGUID_2") = Me._solrotiaLinkAreaGuid
                                connectedDr("Equal") = "1"
                            Case ConnectionEnum.LeftDirected
                                connectedDr("GUID") = Me._connectedGuid
                                connectedDr("GUID_1") = Me._classClassAreaGuid
                                connectedDr("GUID_2") = Me._classLinkAreaGuid
                                connectedDr("DPSGUID_1") = Me._solrotiaClassAreaGuid
                                connectedDr("DPSGUID_2") = Me._solrotiaLinkAreaGuid
                                connectedDr("Equal") = "0"
                            Case ConnectionEnum.RightDirected
                                connectedDr("GUID") = Me._connectedGuid
                                connectedDr("GUID_1") = Me._classLinkAreaGuid
                                connectedDr("GUID_2") = Me._classClassAreaGuid
                                connectedDr("DPSGUID_1") = Me._solrotiaLinkAreaGuid
                                connectedDr("DPSGUID_2") = Me._solrotiaClassAreaGuid
                                connectedDr("Equal") = "0"
                        End Select
                        Me._connected.Rows.Add(connectedDr)
                    End If
                    ' Attribute 3, for example, writes column "Attribute3". Dates are stored as
                    ' short date text in the current culture, other values as invariant text, and
                    ' DBNull becomes "" through Convert.ToString.
                    For Each drv In changedDetailAttributes
                        Dim [column] = DirectCast(drv.Row("Column"), [Column])
                        Dim value = ""
                        If [column].Editable = [Column].EditableEnum.Date AndAlso Not IsDBNull(drv.Row("Value")) Then
                            value = Convert.ToDateTime(drv.Row("Value")).ToShortDateString()
                        Else
                            value = Convert.ToString(drv.Row("Value"), CultureInfo.InvariantCulture)
                        End If
                        Me._connected.Rows(0)("Attribute" + [column].Attribute.ToString()) = value
                    Next

                    ' The global datasource must be a DatabaseSql or DirectCast throws; rows are
                    ' matched on the GUID column.
                    Call DirectCast(ViewBoxSettings.Datasource(), DatabaseSql).Write(Me._connected, Me._ccTableWrite, {"GUID"}.ToList(), True)
                End If

                ' Object attributes have Attribute = 0; rows with a negative Attribute match
                ' neither query and are not saved.
                Dim changedObjectAttributes = From drv As DataRowView In view Where TryCast(drv("Column"), [Column]).Attribute = 0
                If changedObjectAttributes.Count > 0 Then
                    ' The new row copies every column of the first _read row whose name also
                    ' exists in _write.
                    If Me._write.Rows.Count = 0 Then
                        Dim writeDr = Me._write.NewRow()
                        For Each col As DataColumn In Me._read.Columns
                            If Me._write.Columns.Contains(col.ColumnName) Then writeDr(col.ColumnName) = Me._read.Rows(0)(col.ColumnName)
                        Next
                        Me._write.Rows.Add(writeDr)
                    End If
                    For Each drv In changedObjectAttributes
                        Dim [column] = DirectCast(drv.Row("Column"), [Column])
                        Dim value = ""
                        If [column].Editable = [Column].EditableEnum.Date AndAlso Not IsDBNull(drv.Row("Value")) Then
                            value = Convert.ToDateTime(drv.Row("Value")).ToShortDateString()
                        Else
                            ' This uses current-culture text, which ConvertToType parses back
                            ' with CurrentCulture.
                            value = drv.Row("Value").ToString()
                        End If
                        ' An empty value becomes DBNull whenever the Field allows null, whatever
                        ' the DataColumn allows.
                        If Not [column].Field Is Nothing AndAlso [column].Field.AllowDbNull AndAlso String.IsNullOrEmpty(value) Then
                            Me._write.Rows(0)(column.Name) = DBNull.Value
                        Else
                            ' A conversion failure is reported. The record below is not
                            ' written and the dialog stays open.
                            Try
                                If [column].Editable = [Column].EditableEnum.Date Then
                                    ' Date text is assigned directly, and the DataRow converts it
                                    ' to the column type.
                                    Me._write.Rows(0)(column.Name) = value
                                Else
                                    SetColumnValue(Me._write.Rows(0), [column].Name, value)
                                End If
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly, Language.Global_Title)
                                Return
                            End Try
                        End If
                    Next
                    ' The write table is saved only after every object attribute has been assigned
                    ' without an error.
                    Call Me._datasourceWrite.Write(Me._write, True)
                End If
            End If
        End Using
        ' OK is returned even when no row was modified.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Assigns text to a column of the row, converting it to the column's type. Empty text becomes
    ''' DBNull when the column allows null, "" for a non-null String column, and otherwise leaves
    ''' the field unchanged (for example an empty value for a non-null Integer column).
    ''' </summary>
    Private Sub SetColumnValue(row As DataRow, colName As String, value As String)
        ' The match is case-sensitive. If it fails, the raw string goes through the row indexer,
        ' which resolves names case-insensitively or throws ArgumentException for an unknown name;
        ' OK_Button_Click catches that and shows it.
        Dim col = (From column As DataColumn In row.Table.Columns Where column.ColumnName.Equals(colName)).FirstOrDefault()
        If Not col Is Nothing Then
            Dim allowNull = col.AllowDBNull
            Dim dataType = col.DataType
            If String.IsNullOrEmpty(value) Then
                If allowNull Then
                    row(colName) = DBNull.Value
                ElseIf dataType Is GetType(String) Then
                    row(colName) = String.Empty
                End If
            Else
                ' Non-empty text is converted first, so "42" for an Integer column stores 42,
                ' while "abc" throws a FormatException that the caller reports.
                row(colName) = ConvertToType(value, dataType)
            End If
        Else
            row(colName) = value
        End If
    End Sub

    ''' <summary>
    ''' Converts value to type, unwrapping Nullable: "42" with Nullable(Of Integer) gives
    ''' Integer 42. A Nothing type returns Nothing. Nothing is rejected for a non-nullable type.
    ''' Parsing follows CurrentCulture, so "1,5" becomes 1.5 under German regional settings.
    ''' </summary>
    Private Function ConvertToType(value As Object, type As Type) As Object
        Dim convertedValue As Object = Nothing
        If type IsNot Nothing Then
            ' GetUnderlyingType returns Nothing for a non-Nullable type, and the following lines
            ' then fall back to the type itself.
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable As Boolean = underlyingType IsNot Nothing

            If underlyingType Is Nothing Then
                underlyingType = type
            End If

            ' SetColumnValue passes only non-empty text, so this exception is raised only for
            ' other callers.
            If value Is Nothing AndAlso Not isNullable Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If

            ' ChangeType throws FormatException or OverflowException on bad text, for example
            ' "300" converted to Byte.
            convertedValue = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, underlyingType, CultureInfo.CurrentCulture))
        End If
        Return convertedValue
    End Function

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub dgvData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvData.CellBeginEdit
        Dim dataGridViewRow As DataRow = TryCast(dgvData.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
        Dim [column] As [Column] = dataGridViewRow("Column")
        ' Uses the same condition as CellFormatting, so locked cells are exactly the gray ones.
        e.Cancel = [column].Editable = [Column].EditableEnum.False And Me._editor = ViewBoxEditor.EditorEnum.Edit
    End Sub

    Private Sub dgvData_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvData.CellFormatting
        Dim dataGridViewRow As DataRow = TryCast(dgvData.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
        Dim [column] As [Column] = dataGridViewRow("Column")
        If e.ColumnIndex = colValue.Index Then
            ' Only the value column is colored: ControlLight marks a locked cell and Window an
            ' editable one.
            If [column].Editable = [Column].EditableEnum.False And Me._editor = ViewBoxEditor.EditorEnum.Edit Then
                e.CellStyle.BackColor = SystemColors.ControlLight
            Else
                e.CellStyle.BackColor = SystemColors.Window
            End If
        End If
    End Sub

    ''' <summary>
    ''' With this handler attached, the grid no longer shows its default error dialog, and
    ''' formatting or commit errors are dropped without notice.
    ''' </summary>
    Private Sub dgvData_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvData.DataError
    End Sub

    ''' <summary>
    ''' colValue is one combo column shared by all rows, so its style and items are reset every time
    ''' a value cell is entered so that they match the current row. DoEvents processes pending
    ''' messages before the reconfiguration.
    ''' </summary>
    Private Sub dgvData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellEnter
        If Me.dgvData.CurrentCell IsNot Nothing Then
            Application.DoEvents()
            Dim dataGridViewRow As DataRow = TryCast(dgvData.CurrentCell.OwningRow.DataBoundItem, DataRowView).Row
            Dim [column] = DirectCast(dataGridViewRow("Column"), [Column])
            If Me.dgvData.CurrentCell.ColumnIndex = Me.colValue.Index Then
                ' False and Date get a box without a list, Full allows free text with suggestions,
                ' and List allows only choices from the list. This affects only cells that are
                ' still combo cells, because Load replaced the others.
                Select Case [column].Editable
                    Case [Column].EditableEnum.False
                        Me.colValue.DropDownStyle = ComboBoxStyle.Simple
                        Exit Select
                    Case [Column].EditableEnum.Full
                        Me.colValue.DropDownStyle = ComboBoxStyle.DropDown
                        Exit Select
                    Case [Column].EditableEnum.List
                        Me.colValue.DropDownStyle = ComboBoxStyle.DropDownList
                        Exit Select
                    Case [Column].EditableEnum.Date
                        Me.colValue.DropDownStyle = ComboBoxStyle.Simple
                        Exit Select
                End Select
                ' DataSource is cleared before Items.Clear because the items of a bound combo
                ' cannot be modified. Full fills plain items from the Value column, while List
                ' binds the table so the cell stores Value and shows DisplayValue. Other kinds
                ' keep the previous items.
                Select Case [column].Editable
                    Case [Column].EditableEnum.Full
                        Me.colValue.DataSource = Nothing
                        Me.colValue.Items.Clear()
                        Me.colValue.ValueMember = ""
                        Me.colValue.DisplayMember = ""
                        Dim dataTable As DataTable = DirectCast(dataGridViewRow("ListValues"), DataTable)
                        If dataTable IsNot Nothing Then
                            For Each row As DataRow In dataTable.Rows
                                Me.colValue.Items.Add(row("Value"))
                            Next
                        End If
                        Exit Select
                    Case [Column].EditableEnum.List
                        Me.colValue.DataSource = Nothing
                        Me.colValue.Items.Clear()
                        Me.colValue.ValueMember = "Value"
                        Me.colValue.DisplayMember = "DisplayValue"
                        Dim dataTable As DataTable = DirectCast(dataGridViewRow("ListValues"), DataTable)
                        Me.colValue.DataSource = dataTable
                        Exit Select
                    Case Else
                        Exit Select
                End Select
            End If
        End If
    End Sub

    Private Sub dgvData_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvData.CellValidating
        ' Only the value column (index 1) is checked; empty text passes with no check and no
        ' change to "Value".
        If e.ColumnIndex = 1 Then
            Dim dataGridViewRow As DataRow = TryCast(dgvData.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            Dim [column] = DirectCast(dataGridViewRow("Column"), [Column])
            Dim newValue = e.FormattedValue
            If newValue.ToString.Length > 0 Then
                ' For List rows the shown text is mapped back to its stored Value, and the first
                ' match wins; text with no match is checked as typed.
                If [column].Editable = [Column].EditableEnum.List Then
                    Dim dataTable As DataTable = DirectCast(dataGridViewRow("ListValues"), DataTable)
                    If dataTable IsNot Nothing Then
                        For Each row As DataRow In dataTable.Rows
                            If row("DisplayValue").ToString().Equals(newValue.ToString()) Then
                                newValue = row("Value")
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' Object attributes are checked against the .NET type of their Field, and detail
                ' attributes against the Attributetype name further down.
                If [column].Attribute = 0 Then
                    Select Case [column].Field.Type
                        Case GetType(String)
                            ' Text longer than Field.Size cancels the edit and reports both
                            ' lengths.
                            If newValue.ToString.Length > [column].Field.Size Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorLength, [column].Field.Size.ToString(), newValue.ToString.Length.ToString()), MsgBoxStyle.OkOnly, Language.Global_Title)
                            End If
                        Case GetType(Byte)
                            Dim v As Byte
                            ' Each numeric case needs both IsNumeric and TryParse in the current
                            ' culture. On success the typed value goes straight into "Value"; on
                            ' failure the edit is cancelled and the type's range is shown, so
                            ' "256" for Byte reports 0 to 255.
                            If Not (IsNumeric(newValue) AndAlso Byte.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Byte.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), Byte.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(Short)
                            Dim v As Short
                            If Not (IsNumeric(newValue) AndAlso Short.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Short.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), Short.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(UShort)
                            Dim v As UShort
                            If Not (IsNumeric(newValue) AndAlso UShort.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, UShort.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), UShort.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(Integer)
                            Dim v As Integer
                            ' NumberStyles.Integer allows a sign and surrounding spaces but no
                            ' group separators, so under German settings "1.000" is rejected.
                            If Not (IsNumeric(newValue) AndAlso Integer.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Integer.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), Integer.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(UInteger)
                            Dim v As UInteger
                            If Not (IsNumeric(newValue) AndAlso UInteger.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, UInteger.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), UInteger.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(Long)
                            Dim v As Long
                            If Not (IsNumeric(newValue) AndAlso Long.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Long.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), Long.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(ULong)
                            Dim v As ULong
                            If Not (IsNumeric(newValue) AndAlso ULong.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, ULong.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), ULong.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(Double)
                            Dim v As Double
                            ' Floating types use NumberStyles.Float and show their limits in
                            ' exponent format.
                            If Not (IsNumeric(newValue) AndAlso Double.TryParse(newValue, NumberStyles.Float, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Double.MinValue.ToString("E", Thread.CurrentThread.CurrentCulture), Double.MaxValue.ToString("E", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(Single)
                            Dim v As Single
                            If Not (IsNumeric(newValue) AndAlso Single.TryParse(newValue, NumberStyles.Float, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Single.MinValue.ToString("E", Thread.CurrentThread.CurrentCulture), Single.MaxValue.ToString("E", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case GetType(DateTime)
                            Dim v As DateTime
                            ' A date must pass IsDate and parse in the current culture; the result
                            ' is taken as local time.
                            If Not (IsDate(newValue) AndAlso DateTime.TryParse(newValue, Thread.CurrentThread.CurrentCulture, DateTimeStyles.AssumeLocal, v)) Then
                                e.Cancel = True
                                MsgBox(Language.Msg_ViewBoxEditor_ErrorDate, MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        ' Boolean values come from the three-state check box and are not checked.
                        Case GetType(Boolean)
                        ' Any other field type, for example Decimal, cancels every non-empty edit
                        ' without a message.
                        Case Else
                            e.Cancel = True
                    End Select
                Else
                    ' Only "String", "Long", "Double" and "Date" are checked; any other attribute
                    ' type name passes unchecked.
                    Select Case [column].Attributetype
                        Case "String"
                            If newValue.ToString.Length > [column].Field.Size Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorLength, [column].Field.Size.ToString(), newValue.ToString.Length.ToString()), MsgBoxStyle.OkOnly, Language.Global_Title)
                            End If
                        Case "Long"
                            Dim v As Long
                            If Not (IsNumeric(newValue) AndAlso Long.TryParse(newValue, NumberStyles.Integer, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Long.MinValue.ToString("N0", Thread.CurrentThread.CurrentCulture), Long.MaxValue.ToString("N0", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case "Double"
                            Dim v As Double
                            If Not (IsNumeric(newValue) AndAlso Double.TryParse(newValue, NumberStyles.Float, Thread.CurrentThread.CurrentCulture, v)) Then
                                e.Cancel = True
                                MsgBox(String.Format(Language.Msg_ViewBoxEditor_ErrorNumber, Double.MinValue.ToString("E", Thread.CurrentThread.CurrentCulture), Double.MaxValue.ToString("E", Thread.CurrentThread.CurrentCulture)), MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                        Case "Date"
                            Dim v As DateTime
                            If Not (IsDate(newValue) AndAlso DateTime.TryParse(newValue, Thread.CurrentThread.CurrentCulture, DateTimeStyles.AssumeLocal, v)) Then
                                e.Cancel = True
                                MsgBox(Language.Msg_ViewBoxEditor_ErrorDate, MsgBoxStyle.OkOnly, Language.Global_Title)
                            Else
                                dataGridViewRow("Value") = v
                            End If
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text-box cell that edits dates with CalendarEditingControl; the "d" format shows the short
    ''' date pattern, and the value type is a nullable date.
    ''' </summary>
    Private Class CalendarCell
        Inherits DataGridViewTextBoxCell

        Public Sub New()
            Me.Style.Format = "d"
        End Sub

        ''' <summary>
        ''' New DateTime(0) serves as the empty value; conversion tries the invariant culture, then
        ''' the current culture, then German formats, and if all of them fail the control stays
        ''' empty.
        ''' </summary>
        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            ' The editing control is always a CalendarEditingControl, because EditType returns
            ' that type.
            Dim ctl = DirectCast(DataGridView.EditingControl, CalendarEditingControl)
            If Me.Value Is Nothing OrElse IsDBNull(Me.Value) Then
                ctl.Value = New DateTime(0)
            Else
                ctl.Value = New DateTime(0)
                Try
                    ctl.Value = Convert.ToDateTime(Me.Value, CultureInfo.InvariantCulture)
                Catch
                    Try
                        ctl.Value = Convert.ToDateTime(Me.Value, CultureInfo.CurrentCulture)
                    Catch
                        Try
                            ctl.Value = Convert.ToDateTime(Me.Value, CultureInfo.CreateSpecificCulture("de-DE"))
                        Catch
                        End Try
                    End Try
                End Try
            End If
        End Sub

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(CalendarEditingControl)
            End Get
        End Property

        Public Overrides ReadOnly Property ValueType As Type
            Get
                Return GetType(Nullable(Of DateTime))
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultNewRowValue As Object
            Get
                ' New rows start with no value instead of a date.
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs, rowIndex As Integer)
            MyBase.OnKeyDown(e, rowIndex)
        End Sub

        ''' <summary>
        ''' Date input hosted as the grid's editing control. It reports the empty sentinel as "",
        ''' and every value change marks the cell dirty through the grid.
        ''' </summary>
        Private Class CalendarEditingControl
            Inherits DateTimeInput
            Implements IDataGridViewEditingControl
            Private _dataGridViewControl As DataGridView
            Private _valueIsChanged As Boolean = False
            Private _rowIndexNum As Integer

            Public Sub New()
                Format = DateTimePickerFormat.[Short]
                BackgroundStyle.Class = "DateTimeInputBackground"
                BackgroundStyle.CornerType = eCornerType.Square
                ButtonClear.Visible = True
                ButtonDropDown.Shortcut = eShortcut.AltDown
                ButtonDropDown.Visible = True
                IsPopupCalendarOpen = False
                ' Empty arrays leave the calendar with no marked dates.
                MonthCalendar.AnnuallyMarkedDates = New Date(-1) {}

                MonthCalendar.BackgroundStyle.CornerType = eCornerType.Square
                MonthCalendar.CalendarDimensions = New Size(1, 1)
                MonthCalendar.ClearButtonVisible = True
                MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = eColorSchemePart.BarBackground2
                MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
                MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = eColorSchemePart.BarBackground
                MonthCalendar.CommandsBackgroundStyle.BorderTop = eStyleBorderType.SingleLine
                MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = eColorSchemePart.BarDockedBorder
                MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
                MonthCalendar.CommandsBackgroundStyle.CornerType = eCornerType.Square
                ' Fixed month shown before any value is set.
                MonthCalendar.DisplayMonth = New Date(2016, 3, 1, 0, 0, 0, 0)
                MonthCalendar.FirstDayOfWeek = DayOfWeek.Monday
                MonthCalendar.MarkedDates = New Date(-1) {}

                MonthCalendar.MonthlyMarkedDates = New Date(-1) {}

                MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
                MonthCalendar.NavigationBackgroundStyle.CornerType = eCornerType.Square
                MonthCalendar.ShowWeekNumbers = True
                MonthCalendar.TodayButtonVisible = True
                MonthCalendar.WeeklyMarkedDays = New DayOfWeek(-1) {}

                Style = eDotNetBarStyle.VS2005

                ' GlobalManager.Renderer is reached through the type, so the new color table is
                ' set on that shared renderer object rather than on this control; each editing
                ' control that is created assigns it again. CType throws if the renderer is not an
                ' Office2007Renderer.
                Dim r = CType(GlobalManager.Renderer, Office2007Renderer)
                r.ColorTable = New Office2007ColorTable(eOffice2007ColorScheme.Black)

                Dim sideBar = r.ColorTable.SideBar
                sideBar.Background = New LinearGradientColorTable(Color.LightGray)
                sideBar.SideBarPanelItemMouseOver = New GradientColorTable(Color.Gray)

                Dim sc = r.ColorTable.LegacyColors
                ' New Color is Color.Empty, which leaves these colors unset.
                sc.BarBackground2 = New Color
                sc.BarBackground = New Color
                sc.BarDockedBorder = Color.Gray

                Dim buttonItemColors = r.ColorTable.ButtonItemColors(0)
                buttonItemColors.Default.Text = Color.Black

                buttonItemColors.MouseOver.ExpandLight = Color.Yellow
                buttonItemColors.MouseOver.ExpandBackground = Color.Yellow
                buttonItemColors.MouseOver.OuterBorderWidth = 0
                buttonItemColors.MouseOver.TopBackground = New LinearGradientColorTable(Color.LightGray)
                buttonItemColors.MouseOver.TopBackgroundHighlight = Nothing
                buttonItemColors.MouseOver.BottomBackground = New LinearGradientColorTable(Color.LightGray)
                buttonItemColors.MouseOver.BottomBackgroundHighlight = Nothing
                buttonItemColors.MouseOver.OuterBorder = New LinearGradientColorTable(Color.LightGray)
                buttonItemColors.MouseOver.InnerBorder = New LinearGradientColorTable(Color.LightGray)
                buttonItemColors.MouseOver.BottomBackgroundHighlight = Nothing
                ' These replace the Yellow values assigned above, so the mouse-over expand colors
                ' end up empty.
                buttonItemColors.MouseOver.ExpandBackground = New Color
                buttonItemColors.MouseOver.ExpandLight = New Color
                buttonItemColors.MouseOver.Text = Color.Black

                buttonItemColors.Pressed.TopBackground = New LinearGradientColorTable(Color.Gray)
                buttonItemColors.Pressed.TopBackgroundHighlight = Nothing
                buttonItemColors.Pressed.BottomBackground = New LinearGradientColorTable(Color.Gray)
                buttonItemColors.Pressed.BottomBackgroundHighlight = Nothing
                buttonItemColors.Pressed.OuterBorder = New LinearGradientColorTable(Color.Gray)
                buttonItemColors.Pressed.InnerBorder = New LinearGradientColorTable(Color.Gray)
                buttonItemColors.Pressed.Text = Color.Black

                buttonItemColors.Checked.TopBackground = Nothing
                buttonItemColors.Checked.BottomBackground = Nothing
                buttonItemColors.Checked.OuterBorder = New LinearGradientColorTable(Color.Gray, Color.Gray)
                buttonItemColors.Checked.InnerBorder = New LinearGradientColorTable(Color.Gray, Color.Gray)

                buttonItemColors.Checked.BottomBackgroundHighlight = Nothing
                buttonItemColors.Checked.Text = Color.Black

                ' Starts the date input border as white; ApplyCellStyleToEditingControl later sets
                ' it to the cell's back color.
                Dim estyle = r.ColorTable.StyleClasses(ElementStyleClassKeys.DateTimeInputBackgroundKey)
                estyle.BorderColor = Color.White
                estyle.BorderColor2 = Color.White
            End Sub

            Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    ' The sentinel shows as empty; any other value shows as a short date in the
                    ' current culture.
                    If Me.Value = New DateTime(0) Then Return ""
                    Return Me.Value.ToShortDateString
                End Get
                Set(value As Object)
                    ' Unparsable text, or Nothing, falls back to Date.MinValue, which equals New
                    ' DateTime(0), so it reads back as "".
                    Try
                        Me.Value = Date.Parse(CStr(value))
                    Catch
                        Me.Value = Date.MinValue
                    End Try
                End Set
            End Property

            ''' <summary>
            ''' Same rule as the property getter; the context argument is not used.
            ''' </summary>
            Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                If Me.Value = New DateTime(0) Then Return ""
                Return Me.Value.ToShortDateString
            End Function

            ''' <summary>
            ''' The border colors are set on the shared DateTimeInput background style, so the
            ''' border matches the cell's back color.
            ''' </summary>
            Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
                Font = dataGridViewCellStyle.Font
                Dim estyle = CType(GlobalManager.Renderer, Office2007Renderer).ColorTable.StyleClasses(ElementStyleClassKeys.DateTimeInputBackgroundKey)
                estyle.BorderColor = dataGridViewCellStyle.BackColor
                estyle.BorderColor2 = dataGridViewCellStyle.BackColor
            End Sub

            Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return _rowIndexNum
                End Get
                Set(value As Integer)
                    _rowIndexNum = value
                End Set
            End Property

            Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
                ' The control claims a key only when the grid does not want it.
                Return Not dataGridViewWantsInputKey
            End Function

            ''' <summary>
            ''' Nothing is prepared, and selectAll is ignored.
            ''' </summary>
            Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return _dataGridViewControl
                End Get
                Set(value As DataGridView)
                    _dataGridViewControl = value
                End Set
            End Property

            Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return _valueIsChanged
                End Get
                Set(value As Boolean)
                    _valueIsChanged = value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    ' Uses the control's own cursor over the editing panel.
                    Return Cursor
                End Get
            End Property

            ''' <summary>
            ''' Marks the value changed and the cell dirty before base handlers run, so EndEdit
            ''' commits it. This relies on the grid having assigned EditingControlDataGridView
            ''' before any value change.
            ''' </summary>
            Protected Overrides Sub OnValueChanged(e As EventArgs)
                _valueIsChanged = True
                Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnValueChanged(e)
            End Sub

            ''' <summary>
            ''' Supplies the captions for the calendar's today and clear buttons; every other key
            ''' keeps its default text.
            ''' </summary>
            Private Sub CalendarEditingControl_LocalizeString(sender As Object, e As LocalizeEventArgs) Handles Me.LocalizeString
                Select Case e.Key
                    Case "monthcalendar_todaybutton"
                        e.LocalizedValue = "Heute"
                        e.Handled = True
                    Case "monthcalendar_clearbutton"
                        e.LocalizedValue = "Leeren"
                        e.Handled = True
                End Select
            End Sub
        End Class

    End Class

End Class
