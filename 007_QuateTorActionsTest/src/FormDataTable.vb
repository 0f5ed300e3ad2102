''' <summary>
''' Shows a DataTable in a grid whose window title is the given string, with columns generated from
''' the table and sized to fit all cells. While formatting, the value shown in column 0 is replaced
''' by a 1-based row number, so row index 0 shows "1". Grid data errors are cancelled. The Static
''' flag, kept per form instance, makes only the first Shown event activate the window.
''' </summary>
Friend Class FormDataTable
  Private Sub DataGridView1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
    Select Case e.ColumnIndex
      Case 0
        e.Value = (e.RowIndex + 1).ToString()
    End Select
  End Sub

  Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
    e.Cancel = True
  End Sub

  Public Sub New(ByVal rs As DataTable, ByVal title As String)
    InitializeComponent()
    DataGridView1.AutoGenerateColumns = True
    DataGridView1.DataSource = rs
    DataGridView1.AllowUserToResizeColumns = True
    For Each dc As DataGridViewColumn In DataGridView1.Columns
      dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    Next
    DataGridView1.AllowUserToResizeColumns = True
    Me.Text = title
  End Sub

  Private Sub FormDataTable_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    Static Dim pendingShown As Boolean = True
    If pendingShown Then
      Activate()
      pendingShown = False
    End If
  End Sub

End Class
