' Stand-in for SpreadsheetGear.IWorkbook (members of the Office actions and the workbook view stand-in).
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("SpreadsheetGear.Windows.Forms")>

Namespace SpreadsheetGear

    Partial Public Class IWorkbook

        Private _fullName As String = "Book1"

        ''' <summary>The file the workbook was opened from, else the name of a new workbook.</summary>
        Public Property FullName As String
            Get
                Return _fullName
            End Get
            Friend Set(value As String)
                _fullName = value
            End Set
        End Property

        ''' <summary>Writes the workbook to its own file, in the kind of file it was read from.</summary>
        Public Sub Save()
            SaveAs(FullName, If(TypeOf Book Is NPOI.HSSF.UserModel.HSSFWorkbook, FileFormat.Excel8, FileFormat.OpenXMLWorkbook))
        End Sub

        Public ReadOnly Property ActiveWorksheet As IWorksheet
            Get
                Return New IWorksheet(Me, Book.GetSheetAt(Book.ActiveSheetIndex))
            End Get
        End Property

    End Class

End Namespace
