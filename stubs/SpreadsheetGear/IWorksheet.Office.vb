' Stand-in for SpreadsheetGear.IWorksheet (members of the Office actions and the workbook view stand-in).
Namespace SpreadsheetGear

    Partial Public Class IWorksheet

        ''' <summary>Makes this sheet the active and selected sheet of its workbook.</summary>
        Public Sub [Select]()
            Dim index = Workbook.Book.GetSheetIndex(Sheet)
            Workbook.Book.SetActiveSheet(index)
            Workbook.Book.SetSelectedTab(index)
        End Sub

        Public Property ProtectContents As Boolean
            Get
                Return Sheet.Protect
            End Get
            Set(value As Boolean)
                Sheet.ProtectSheet(If(value, "", Nothing))
            End Set
        End Property

    End Class

End Namespace
