Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The dialog thread of ShowExcel: it shows the workbook and hands back how it was closed.</summary>
Partial Public Class ShowExcel

    ''' <summary>
    ''' Shows a SpreadsheetGear workbook in the SpreadsheetGearWorkbook dialog; an Excel workbook
    ''' is shown in Excel itself, and the thread waits until the user closes it there (the close
    ''' is cancelled, so the workbook stays open for the next steps).
    ''' </summary>
    Private Sub FormShow(values As Object)
        Dim val As FormShowValues = CType(values, FormShowValues)

        If val.WorkbookExcel IsNot Nothing Then
            Dim appl As Excel.Application = val.WorkbookExcel.Application
            AddHandler val.WorkbookExcel.BeforeClose, AddressOf WorkbookExcel_BeforeClose
            appl.Visible = True
            WaitForExcelToCloseWorkbook()
            RemoveHandler val.WorkbookExcel.BeforeClose, AddressOf WorkbookExcel_BeforeClose
            appl.Visible = False
            Exit Sub
        End If

        Using frm As New SpreadsheetGearWorkbook With {
            .WorkBook = val.WorkbookSpreadsheetGear,
            .ShowScrollBars = val.ShowScrollBars,
            .ShowWorkBookTabs = val.ShowWorkBookTabs,
            .ShowHeader = val.ShowHeader,
            .AutoScaleForm = val.AutoScale,
            .DialogButton = val.Button,
            .Size = val.Size}
            If Not String.IsNullOrEmpty(val.Title) Then frm.Titel = val.Title
            Select Case val.WindowStyle
                Case WindowStyleEnum.Tool : frm.FormBorderStyle = FormBorderStyle.SizableToolWindow
                Case WindowStyleEnum.ToolFixed : frm.FormBorderStyle = FormBorderStyle.FixedToolWindow
                Case WindowStyleEnum.Sizable : frm.FormBorderStyle = FormBorderStyle.Sizable
            End Select
            frm.StartPosition = FormStartPosition.CenterScreen
            val.DialogResult = frm.ShowDialog()
            ' Without buttons the window can only be closed, which is no answer.
            If val.Button = DialogButtons.None Then val.DialogResult = DialogResult.None
        End Using
    End Sub

End Class
