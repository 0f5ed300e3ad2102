' Edits one job in a user control: a property grid shows the Job object itself, and a data grid
' lists its Parameters with combo columns for export order and control type whose lists are built
' in code. Assigning SelectedObject binds both views and sizes the export-order list to one past
' the highest used order. After each order edit or row deletion, CorrectExportOrder renumbers the
' parameters, and that list is rebuilt. Cell edits pass through CellOk, which checks export orders
' against the list and normalises cell references such as " b12" to "B12". Edits in either view
' raise Changed, and callers can use EndEdit to commit a pending cell edit before reading the job.
Imports System.Windows.Forms

Public Class JobConfiguration

    ''' <summary>
    ''' Job last assigned through SelectedObject; CellOk and the export-order logic read its
    ''' Parameters and skip that work while it is Nothing.
    ''' </summary>
    Private _job As Job

    ''' <summary>
    ''' Raised for edits in either view, possibly several times for one edit, since dirty state,
    ''' value changes, row deletions and property grid changes each raise it.
    ''' </summary>
    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)

    ''' <summary>
    ''' Header texts come from the localized resources, and the two combo columns get
    ''' ComboBoxValueCell as their template before any data is bound.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.colName.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colName
        Me.colAlias.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colAlias
        Me.colParameterOrder.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colParameterOrder
        Me.colControlType.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colControlType
        Me.colControlTypeAddition.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colControlTypeAddition
        Me.colDefaultValue.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colDefaultValue
        Me.colRequired.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colRequired
        Me.colCell.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colCell
        Me.colCellAutosize.HeaderText = My.Resources.Language.JobConfiguration_dgvParameters_colCellAutosize
        Me.colParameterOrder.CellTemplate = New ComboBoxValueCell
        Me.colControlType.CellTemplate = New ComboBoxValueCell
    End Sub

    ''' <summary>
    ''' Checks the value still being typed in the current cell with CellOk, showing message boxes
    ''' only when message is True, and refuses to commit when the check fails; otherwise returns the
    ''' grid's own EndEdit result. Any exception yields False, so the caller only learns success or
    ''' failure.
    ''' </summary>
    Public Function EndEdit(ByVal message As Boolean) As Boolean
        Try
            If Me.dgvParameters.IsCurrentCellDirty() Then
                If Me.dgvParameters.IsCurrentCellInEditMode Then

                    Dim columnIndex As Integer = Me.dgvParameters.CurrentCell.ColumnIndex
                    Dim RowIndex As Integer = Me.dgvParameters.CurrentCell.RowIndex
                    Dim value As Object = Me.dgvParameters.CurrentCell.EditedFormattedValue
                    Dim correctedValue As Object = Nothing
                    If Not CellOk(columnIndex, RowIndex, value, message, correctedValue) Then Return False

                End If
            End If
            Return Me.dgvParameters.EndEdit()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The getter reads the object back from the property grid rather than from _job.
    ''' </summary>
    Public Property SelectedObject() As Job
        Get
            Return CType(Me.SolrotiaPropertyGrid1.SelectedObject, Job)
        End Get
        Set(ByVal value As Job)

            _job = value
            Me.SolrotiaPropertyGrid1.SelectedObject = value
            ' Only the designer's columns are shown, not one column per Parameter property.
            Me.dgvParameters.AutoGenerateColumns = False

            ' On Nothing, the grid is unbound but the combo lists of the previous job are left in
            ' place.
            If value Is Nothing Then
                Me.dgvParameters.DataSource = Nothing
                Return
            End If

            ' Example: with export orders 1, 2 and 3 (zeros ignored), newIndex is 4, so the list
            ' offers 1 to 4 plus an empty entry; with no ordered parameter it offers only 1 and
            ' the empty entry.
            Dim newIndex As Integer = 1
            Dim positions = From p In _job.Parameters Where p.ExportOrder > 0
                            Select p.ExportOrder
            If positions.Count > 0 Then newIndex = positions.Max + 1

            colParameterOrder.DataSource = ParameterOrderDataTable(newIndex)
            colParameterOrder.DisplayMember = "DisplayMember"
            colParameterOrder.ValueMember = "ValueMember"
            ' ValueType gives the type of the values the column stores: Int32 here and
            ' ControlTypeEnum for the control type column below.
            colParameterOrder.ValueType = GetType(Int32)

            colControlType.DataSource = ControlTypeTable()
            colControlType.DisplayMember = "DisplayMember"
            colControlType.ValueMember = "ValueMember"
            colControlType.ValueType = GetType(Parameter.ControlTypeEnum)

            dgvParameters.DataSource = _job.Parameters
            Me.dgvParameters.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Set
    End Property

    ''' <summary>
    ''' Builds rows "1" to maxIndex with matching integer values, then one last row with empty text
    ''' and value 0, which stands for no export order.
    ''' </summary>
    Private Function ParameterOrderDataTable(ByVal maxIndex As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("DisplayMember", GetType(String))
        dt.Columns.Add("ValueMember", GetType(Integer))

        For i = 1 To maxIndex
            Dim dr = dt.NewRow
            dr.ItemArray = New Object() {i.ToString, i}
            dt.Rows.Add(dr)
        Next
        Dim emptyRow = dt.NewRow
        emptyRow.ItemArray = New Object() {"", 0}
        dt.Rows.Add(emptyRow)
        Return dt
    End Function

    ''' <summary>
    ''' Maps each of the five offered control types to localized display text; a type not added here
    ''' cannot be picked in the grid.
    ''' </summary>
    Private Function ControlTypeTable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("DisplayMember", GetType(String))
        dt.Columns.Add("ValueMember", GetType(Parameter.ControlTypeEnum))

        Dim dr = dt.NewRow
        dr.ItemArray = New Object() {My.Resources.Language.JobConfiguration_ControlTypeTable_Label, Parameter.ControlTypeEnum.Label}
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr.ItemArray = New Object() {My.Resources.Language.JobConfiguration_ControlTypeTable_TextBox, Parameter.ControlTypeEnum.TextBox}
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr.ItemArray = New Object() {My.Resources.Language.JobConfiguration_ControlTypeTable_ComboBox, Parameter.ControlTypeEnum.ComboBox}
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr.ItemArray = New Object() {My.Resources.Language.JobConfiguration_ControlTypeTable_Path, Parameter.ControlTypeEnum.Path}
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr.ItemArray = New Object() {My.Resources.Language.JobConfiguration_ControlTypeTable_JobName, Parameter.ControlTypeEnum.nJobName}
        dt.Rows.Add(dr)

        Return dt
    End Function

    ''' <summary>
    ''' Forwards the grid's event with this control as sender first, then raises Changed so that
    ''' Changed also covers property edits.
    ''' </summary>
    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged

        RaiseEvent PropertyValueChanged(Me, e)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Blocks editing of the addition column for TextBox, Path and nJobName parameters, and of the
    ''' default value for Label and nJobName parameters; all other columns and ComboBox parameters
    ''' stay editable.
    ''' </summary>
    Private Sub dgvParameters_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvParameters.CellBeginEdit
        Dim param = TryCast(dgvParameters.Rows(e.RowIndex).DataBoundItem, Parameter)

        Select Case e.ColumnIndex
            Case colControlTypeAddition.Index
                Select Case param.ControlType
                    Case Parameter.ControlTypeEnum.TextBox, Parameter.ControlTypeEnum.Path, Parameter.ControlTypeEnum.nJobName
                        e.Cancel = True
                End Select
            Case colDefaultValue.Index
                Select Case param.ControlType
                    Case Parameter.ControlTypeEnum.Label, Parameter.ControlTypeEnum.nJobName
                        e.Cancel = True
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' For the name column, the tooltip lists every PDM property mapped to a column of that name
    ''' with its origin, inserted into the localized tooltip format; for the addition column, it
    ''' says what to enter for the row's control type.
    ''' </summary>
    Private Sub dgvParameters_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvParameters.CellToolTipTextNeeded

        Select Case e.ColumnIndex
            Case colName.Index

                If e.RowIndex >= 0 Then
                    Dim tip As String = ""
                    Dim ColumnName = Me.dgvParameters.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString

                    ' The match ignores case, and each match adds a line break, then "PDM:
                    ' property (origin)"; an origin outside the four handled cases leaves the
                    ' parentheses empty.
                    For Each p In JobList.PropertiesToColumns
                        If p.ColumnName.Equals(ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                            Dim osrigin As String = ""
                            Select Case p.Origin
                                Case PropertyToColumn.OriginEnum.ThisElement
                                    osrigin = My.Resources.Language.EnumOrigin_ThisElement
                                Case PropertyToColumn.OriginEnum.MainElement
                                    osrigin = My.Resources.Language.EnumOrigin_MainElement
                                Case PropertyToColumn.OriginEnum.Model3D
                                    osrigin = My.Resources.Language.EnumOrigin_Model3D
                                Case PropertyToColumn.OriginEnum.ParentModel3D
                                    osrigin = My.Resources.Language.EnumOrigin_ParentModel3D
                            End Select
                            tip &= String.Format("{0}PDM: {1} ({2})", vbCrLf, p.Property, osrigin)
                        End If
                    Next

                    e.ToolTipText = String.Format(My.Resources.Language.JobConfiguration_dgvParameters_colName_ToolTip, tip)
                End If
            Case colControlTypeAddition.Index
                If e.RowIndex >= 0 Then
                    Dim param = TryCast(dgvParameters.Rows(e.RowIndex).DataBoundItem, Parameter)
                    If param Is Nothing Then Return
                    ' Hints ask for semicolon-separated items for combo boxes, plain text for
                    ' labels and a path for paths, and say that text boxes and job names need no
                    ' entry.
                    Select Case param.ControlType
                        Case Parameter.ControlTypeEnum.ComboBox
                            e.ToolTipText = "Elemente mit ; getrennt angeben"
                        Case Parameter.ControlTypeEnum.Label
                            e.ToolTipText = "Einfachen Text angeben"
                        Case Parameter.ControlTypeEnum.Path
                            e.ToolTipText = "Pfad angeben"
                        Case Parameter.ControlTypeEnum.TextBox
                            e.ToolTipText = "keine Angabe nötig"
                        Case Parameter.ControlTypeEnum.nJobName
                            e.ToolTipText = "keine Angabe nötig"
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Colours a cell pale green when its text is one of DataSourceJobList.StandardTableColumns,
    ''' compared ignoring case; the column is picked by position 0 rather than by colName.Index.
    ''' </summary>
    Private Sub dgvParameters_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvParameters.CellFormatting
        Select Case e.ColumnIndex
            Case 0
                If DataSourceJobList.StandardTableColumns.Contains(CStr(e.Value), StringComparer.OrdinalIgnoreCase) Then
                    e.CellStyle.BackColor = Color.PaleGreen
                End If
        End Select
    End Sub

    ''' <summary>
    ''' An empty handler still counts as handling the event, so the grid shows no default error
    ''' dialog for data errors.
    ''' </summary>
    Private Sub dgvParameters_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvParameters.DataError

    End Sub

    ''' <summary>
    ''' Fires Changed as soon as a cell becomes dirty, before its value is committed.
    ''' </summary>
    Private Sub dgvParameters_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvParameters.CurrentCellDirtyStateChanged
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the invalid cell. For the cell column, a valid non-empty entry is
    ''' replaced by its normalised form, so "c 7" is stored as "C7".
    ''' </summary>
    Private Sub dgvParameters_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvParameters.CellValidating
        Dim correctedValue As Object = Nothing
        If Not CellOk(e.ColumnIndex, e.RowIndex, e.FormattedValue, True, correctedValue) Then
            e.Cancel = True
        Else

            If e.ColumnIndex = colCell.Index Then
                If e.FormattedValue.ToString.Length > 0 Then
                    If Not correctedValue Is Nothing Then
                        Me.dgvParameters.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = correctedValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns whether value is acceptable for the given column; columns other than export order
    ''' and cell always pass. The message flag decides whether failures show a message box, and
    ''' correctedValue is set only for the cell column.
    ''' </summary>
    Private Function CellOk(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal value As Object, ByVal message As Boolean, Optional ByRef correctedValue As Object = Nothing) As Boolean
        Dim Cell = value
        Select Case columnIndex
            Case colParameterOrder.Index
                ' Empty text passes because it means no order; otherwise the number must be one of
                ' the ValueMembers in the current list, so with orders up to 3 a typed 7 fails.
                If Cell.ToString.Length > 0 Then
                    If Not IsNumeric(Cell) Then
                        Return False
                    Else
                        Dim Rows = From r As DataRow In DirectCast(colParameterOrder.DataSource, DataTable).Rows Where r("ValueMember") = CInt(Cell)

                        If Rows.Count = 0 Then Return False
                    End If
                End If
            Case colCell.Index
                Dim newCell As New With {.LetterPart = "",
                                         .NumberPart = ""}
                ' letters is the parse state: 0 before any letter, 1 after the single letter, and
                ' 2 once digits have started.
                Dim letters As Integer = 0
                Dim CellText As String = Cell.ToString
                If CellText.Length > 0 Then
                    ' Walks the text with a 1-based position i, which the messages report. Tests
                    ' use the upper-cased character, but the original character is stored, and
                    ' spaces are skipped wherever they appear.
                    For i = 1 To CellText.Length
                        Dim styped = CellText.Chars(i - 1)
                        Dim Char_ = UCase(styped)

                        ' A digit before any letter fails, so "12" is rejected at position 1;
                        ' after the letter, digits accumulate.
                        If Char_ >= "0"c And Char_ <= "9"c Then
                            If letters = 0 Then
                                If message Then MsgBox(String.Format(My.Resources.Language.Msg_dgvParameters_CellValidating_NoNumber, i.ToString), MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                                Return False
                            Else
                                letters = 2
                                newCell.NumberPart &= styped
                            End If
                        ElseIf Char_ >= "A"c And Char_ <= "Z"c Then
                            ' A letter after digits, or a second letter, fails, so "A1B" and "AB1"
                            ' are both rejected and only one column letter is allowed.
                            If letters = 2 Then
                                If message Then MsgBox(String.Format(My.Resources.Language.Msg_dgvParameters_CellValidating_NoLetter, i.ToString), MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                                Return False
                            ElseIf letters = 1 Then
                                If message Then MsgBox(My.Resources.Language.Msg_dgvParameters_CellValidating_OnlyOneLetter, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                                Return False
                            Else
                                letters = 1
                                newCell.LetterPart &= styped
                            End If
                        ElseIf Char_ <> " "c Then
                            If message Then MsgBox(String.Format(My.Resources.Language.Msg_dgvParameters_CellValidating_OnlyNumbersOrLetters, i.ToString), MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                            Return False
                        End If
                    Next
                    ' Text of only spaces fails on the missing letter, and "A" fails on the
                    ' missing number.
                    If newCell.LetterPart.Length = 0 Then
                        If message Then MsgBox(My.Resources.Language.Msg_dgvParameters_CellValidating_NoLettersFound, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                        Return False
                    ElseIf newCell.NumberPart.Length = 0 Then
                        If message Then MsgBox(My.Resources.Language.Msg_dgvParameters_CellValidating_NoNumbersFound, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                        Return False
                    Else
                        Dim param = TryCast(dgvParameters.Rows(rowIndex).DataBoundItem, Parameter)

                        If Not _job Is Nothing Then
                            ' Compares the normalised reference with every other parameter's Cell,
                            ' ignoring case. The row's own Parameter is excluded by reference, so
                            ' re-entering its current value passes.
                            If _job.Parameters.Exists(Function(p As Parameter) p.Cell.Equals(newCell.LetterPart.ToUpper & newCell.NumberPart, StringComparison.OrdinalIgnoreCase) And Not p Is param) Then
                                If message Then MsgBox(My.Resources.Language.Msg_dgvParameters_CellValidating_DuplicateCell, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                                Return False
                            End If
                        End If
                    End If
                End If
                ' Also reached for empty text, which leaves correctedValue empty; CellValidating
                ' does not apply it in that case.
                correctedValue = newCell.LetterPart.ToUpper & newCell.NumberPart
        End Select
        Return True
    End Function

    ''' <summary>
    ''' After an export order edit, writes the chosen number to the Parameter, renumbers all orders,
    ''' then rebuilds the order list so that it again ends one past the highest order.
    ''' </summary>
    Private Sub dgvParameters_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParameters.CellValidated
        Dim newOrder As Boolean = False
        Dim refreshGrid As Boolean = False

        Dim param = TryCast(dgvParameters.Rows(e.RowIndex).DataBoundItem, Parameter)
        If param Is Nothing Then Return

        Select Case e.ColumnIndex
            Case colParameterOrder.Index
                ' Mono raises CellValidated before it writes the edited value to the parameter.
                param.ExportOrder = CInt(Val(dgvParameters.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue))
                ' A positive new order is locked so that CorrectExportOrder shifts the others
                ' around it. Example: A1, B2, C3 with C set to 1 ends as C1, A2, B3. Choosing the
                ' empty entry gives 0, which is not locked and drops the parameter out of the
                ' numbering.
                Dim lockedCols As New List(Of Parameter)
                If param.ExportOrder > 0 Then lockedCols.Add(param)
                CorrectExportOrder(lockedCols, -1)
                newOrder = True
                refreshGrid = True
        End Select

        If newOrder AndAlso Not Me._job Is Nothing Then
            ' Same newIndex rule as in SelectedObject, now applied to the renumbered orders.
            Dim positions = From p In _job.Parameters Where p.ExportOrder > 0 Select p.ExportOrder
            Dim newIndex As Integer = 1
            If positions.Count > 0 Then newIndex = positions.Max + 1

            colParameterOrder.DataSource = ParameterOrderDataTable(newIndex)
        End If

        ' Redraws the grid so that the shifted orders of other rows become visible.
        If refreshGrid Then Me.dgvParameters.Refresh()

    End Sub

    Private Sub dgvParameters_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParameters.CellValueChanged
        RaiseEvent Changed(Me, New EventArgs)
        Return

    End Sub


    ''' <summary>
    ''' After a row deletion, closes gaps in the export orders with nothing locked, so remaining
    ''' orders 1 and 3 become 1 and 2.
    ''' </summary>
    Private Sub dgvParameters_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvParameters.UserDeletedRow
        Dim lockedCols As New List(Of Parameter)
        CorrectExportOrder(lockedCols, -1)
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' With number -1, takes the count n of positive orders once, then fixes positions 1 to n in
    ''' turn. A position with exactly one holder is left alone. An empty position pulls down the
    ''' lowest higher order, and a shared position pushes each unlocked holder up by one, which the
    ''' next position then resolves. Each moved parameter is added to lockedCols, which is shared
    ''' across the recursive calls, so it is not moved again.
    ''' </summary>
    Private Sub CorrectExportOrder(ByRef lockedCols As List(Of Parameter), Optional ByVal number As Int32 = -1)
        If Not Me._job Is Nothing Then
            If number = -1 Then
                'erhöhen

                Dim positions = From p In _job.Parameters Where p.ExportOrder > 0 Select p.ExportOrder
                If positions.Count > 0 Then
                    Dim anzahl = positions.Count

                    For i = 1 To anzahl
                        CorrectExportOrder(lockedCols, i)
                    Next
                End If

            Else
                Dim anzahl = Aggregate select_ In Me._job.Parameters Where select_.ExportOrder = number Into Count()

                Select Case anzahl
                    Case 1
                    Case 0
                        Dim locked = lockedCols
                        ' Sorting on a Boolean puts False first, so unlocked parameters are
                        ' preferred, and among them the lowest current order wins.
                        Dim newNumber = (From p In Me._job.Parameters Where p.ExportOrder > number Order By locked.Contains(p), p.ExportOrder).ToList()
                        If newNumber.Count > 0 Then
                            newNumber(0).ExportOrder = number
                            lockedCols.Add(newNumber(0))
                        End If
                    Case Else
                        Dim sameNumber = From p In Me._job.Parameters Where p.ExportOrder = number
                        ' Locked holders keep the number. In the C1, A2, B3 example, C stays at 1
                        ' while A moves to 2, and at position 2 the locked A stays while B moves
                        ' to 3.
                        For Each column In sameNumber
                            If Not lockedCols.Contains(column) Then
                                column.ExportOrder += 1
                                lockedCols.Add(column)
                            End If
                        Next
                End Select
            End If
        End If
    End Sub

End Class
