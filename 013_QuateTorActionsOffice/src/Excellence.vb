' Two workflow actions either write one worksheet cell or read one worksheet cell. The workbook
' comes from a run-context variable and may be a SpreadsheetGear workbook or an Excel interop
' workbook. Each Run validates the variable name and its content, then tries the SpreadsheetGear
' cast first and the Excel cast only if that fails, so at most one engine branch runs. Sheet, line
' and column settings are resolved through the context, and numeric text is treated as an index
' while other text is treated as a name or column letter. When a step fails after the workbook is
' obtained, the private CloseExcel closes it before the exception is rethrown.
Imports System.ComponentModel
Imports System.ApplicationException
Imports QuateTor.Interfaces
Imports QuateTor.Sharing
Imports SpreadsheetGear.Advanced.Cells
Imports SpreadsheetGear
Imports Microsoft.Office
Imports Excel = Microsoft.Office.Interop.Excel

'''<summary>Ecriture dans une cellule Excel</summary>
<Action("{696712F8-28F6-4CE4-95FE-4FA7D93B28D8}", Name:="WriteExcelCell",
        Title:="WriteExcelCell_Title", Description:="WriteExcelCell_Description", Category:="Excel_Category", Position:=2, UseTimeout:=FALSE)>
Public Class WriteExcelCell : Implements IAction

    ''' <summary>
    ''' Name of the run-context variable that holds the workbook object, not a file path; Run looks
    ''' the object up with context.Variable.Get.
    ''' </summary>
    Private _ExcelFileObject As String = "EXCEL"
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("Excel_ExcelFileObject_DisplayName"), Description("Excel_ExcelFileObject_Description")>
    <DefaultValue("EXCEL"), PropertyOrder(1), Variable(TRUE), Required>
    Public Property ExcelFileObject As String
        Get
            Return _ExcelFileObject
        End Get
        Set(ByVal value As String)
            _ExcelFileObject = value
        End Set
    End Property

    ''' <summary>
    ''' Either a sheet name or a one-based sheet number as text; Run passes it through
    ''' context.Variable.Resolve before deciding which form it is.
    ''' </summary>
    Private _Sheet As String = ""
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Sheet_DisplayName"), Description("WriteExcelCell_Sheet_Description")>
    <PropertyOrder(2), Variable(FALSE), Required>
    Public Property Sheet As String
        Get
            Return _Sheet
        End Get
        Set(ByVal value As String)
            _Sheet = value
        End Set
    End Property

    ''' <summary>
    ''' Row number as text, one-based for the user in both engine branches; it stays a string and is
    ''' converted implicitly where it is used as an index.
    ''' </summary>
    Private _Line As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Line_DisplayName"), Description("WriteExcelCell_Line_Description")>
    <PropertyOrder(3), Variable(FALSE), Required>
    Public Property Line As String
        Get
            Return _Line
        End Get
        Set(ByVal value As String)
            _Line = value
        End Set
    End Property

    ''' <summary>
    ''' Column as a one-based number or as letters such as "C"; the two forms take different
    ''' addressing paths in Run.
    ''' </summary>
    Private _Column As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Column_DisplayName"), Description("WriteExcelCell_Column_Description")>
    <PropertyOrder(4), Variable(FALSE), Required>
    Public Property Column As String
        Get
            Return _Column
        End Get
        Set(ByVal value As String)
            _Column = value
        End Set
    End Property

    ''' <summary>
    ''' Text assigned to the cell's Formula, so input beginning with "=" becomes a formula and any
    ''' other text is entered as a constant, as if typed into the sheet.
    ''' </summary>
    Private _Value As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Value_DisplayName"), Description("WriteExcelCell_Value_Description")>
    <PropertyOrder(5), Variable(FALSE), Required>
    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the resolved Value into one cell. The checks run in a fixed order so each failure
    ''' gets its own message: empty variable name, empty variable, content of neither workbook type,
    ''' and then each empty input.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim wbSpreadsheetGear As SpreadsheetGear.IWorkbook = Nothing
        Dim wbExcel As Excel.Workbook = Nothing

        If (ExcelFileObject Is Nothing OrElse ExcelFileObject.Length = 0) Then Throw New ApplicationException(My.Resources.Language.Excel_Msg_NoVariableForExcelFileObject)
        ' Testing for Nothing before casting separates an empty variable from a variable of the
        ' wrong type, which is reported by the check after the casts.
        If (context.Variable.Get(ExcelFileObject) Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoRunningExcelFileObjectInVariable, ExcelFileObject))
        Try
            wbSpreadsheetGear = TryCast(context.Variable.Get(ExcelFileObject), SpreadsheetGear.IWorkbook)
            ' The Excel cast is attempted only when the SpreadsheetGear cast gives Nothing, so at
            ' most one workbook reference is set and only one branch below runs.
            If wbSpreadsheetGear Is Nothing Then wbExcel = TryCast(context.Variable.Get(ExcelFileObject), Excel.Workbook)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject))
        End Try
        If (wbSpreadsheetGear Is Nothing AndAlso wbExcel Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject))
        ' Failures from here on reach the outer handler, which closes the workbook before
        ' rethrowing; failures in the checks above leave it open.
        Try
            If (Sheet Is Nothing OrElse Sheet.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForSheet)
            If (Line Is Nothing OrElse Line.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForLine)
            If (Column Is Nothing OrElse Column.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForColumn)
            ' Only the raw Value setting is checked here; its resolved text is produced later, at
            ' the write, and may itself be empty.
            If (Value Is Nothing OrElse Value.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForValue)
            Dim sheetName As String = context.Variable.Resolve(Sheet)
            Dim sheetLine As String = context.Variable.Resolve(Line)
            Dim sheetColumn As String = context.Variable.Resolve(Column)

            If wbSpreadsheetGear IsNot Nothing Then
                Dim wsSpreadsheetGear As SpreadsheetGear.IWorksheet
                Dim wcSpreadsheetGear As SpreadsheetGear.IRange

                Try
                    Dim sheetIndex As Integer
                    ' SpreadsheetGear's Worksheets indexer is zero-based, so a numeric sheet such
                    ' as "1" becomes index 0, the first sheet; non-numeric text is looked up as a
                    ' sheet name.
                    If Integer.TryParse(sheetName, sheetIndex) Then wsSpreadsheetGear = wbSpreadsheetGear.Worksheets(sheetIndex - 1) Else wsSpreadsheetGear = wbSpreadsheetGear.Worksheets(sheetName)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName), ex)
                End Try
                ' Covers a lookup that returns Nothing instead of throwing, so both outcomes give
                ' the same worksheet error.
                If (wsSpreadsheetGear Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName))

                Try
                    Dim Col As Integer
                    ' Non-numeric column text is joined with the line into an A1-style reference,
                    ' e.g. column "C" and line "5" give "C5".
                    If Not Integer.TryParse(sheetColumn, Col) Then
                        wcSpreadsheetGear = wsSpreadsheetGear.Cells(sheetColumn & sheetLine)
                    Else
                        ' Numeric input is one-based, but Cells(row, column) here takes zero-based
                        ' indexes: line "5" with column "3" becomes Cells(4, 2), which is cell C5.
                        ' The string line is converted by the subtraction.
                        wcSpreadsheetGear = wsSpreadsheetGear.Cells(sheetLine - 1, Col - 1)
                    End If
                    ' Assigning to Formula rather than Value is what lets formulas be written;
                    ' Value is resolved only at this point.
                    wcSpreadsheetGear.Formula = context.Variable.Resolve(Value)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_GetCellError, sheetLine, sheetColumn, ex.Message))
                End Try
            End If

            If wbExcel IsNot Nothing Then
                Dim wsExcel As Excel.Worksheet
                Dim wcExcel As Excel.Range

                Try
                    Dim sheetIndex As Integer
                    ' Excel's Worksheets collection is one-based, so unlike the SpreadsheetGear
                    ' branch the parsed number is used unchanged: "1" selects the first sheet.
                    If Integer.TryParse(sheetName, sheetIndex) Then wsExcel = CType(wbExcel.Worksheets(sheetIndex), Excel.Worksheet) Else wsExcel = CType(wbExcel.Worksheets(sheetName), Excel.Worksheet)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName), ex)
                End Try
                If (wsExcel Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName))

                Try
                    Dim Col As Integer
                    If Not Integer.TryParse(sheetColumn, Col) Then
                        ' The interop Cells accepts a column letter as its second argument, so
                        ' line "5" and column "C" address C5 directly; row and column numbers are
                        ' one-based here.
                        wcExcel = wsExcel.Cells(sheetLine, sheetColumn)
                    Else
                        wcExcel = wsExcel.Cells(sheetLine, Col)
                    End If
                    ' Same Formula assignment as the SpreadsheetGear branch, made through the
                    ' interop Range.
                    wcExcel.Formula = context.Variable.Resolve(Value)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_GetCellError, sheetLine, sheetColumn, ex.Message), ex)
                End Try
            End If

        Catch ex As Exception
            ' Any failure in the block closes the workbook held in the variable, so after an error
            ' that workbook is no longer open.
            Me.CloseExcel(wbSpreadsheetGear, wbExcel)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Closes whichever workbook reference is set. For Excel, alerts are turned off and Close is
    ''' called with SaveChanges False, so no save prompt appears and unsaved edits are discarded.
    ''' Quit then ends the Excel instance that hosts the workbook. Errors in the Excel part are
    ''' swallowed, so the caller's exception is the one that is rethrown.
    ''' </summary>
    Private Sub CloseExcel(ByVal wbSpreadsheetGear As SpreadsheetGear.IWorkbook, ByVal wbExcel As Excel.Workbook)
        If (wbSpreadsheetGear IsNot Nothing) Then
            wbSpreadsheetGear.Close()
        End If

        If (wbExcel IsNot Nothing) Then
            Try
                Dim excelApp As Excel.Application = wbExcel.Application
                excelApp.DisplayAlerts = False
                ' The cast to _Workbook selects the Close method rather than the same-named Close
                ' event on the Workbook interface; Missing fills the optional file name and
                ' routing arguments.
                CType(wbExcel, Excel._Workbook).Close(False, Reflection.Missing.Value, Reflection.Missing.Value)
                excelApp.Quit()
            Catch : End Try
        End If
    End Sub

End Class

'''<summary>Lecture d'une cellule Excel</summary>
<Action("{310D1470-3106-494B-99CE-4573078C771E}", Name:="ReadExcelCell", Title:="ReadExcelCell_Title",
        Description:="ReadExcelCell_Description", Category:="Excel_Category", Position:=3, UseTimeout:=FALSE)>
Public Class ReadExcelCell : Implements IAction

    ''' <summary>
    ''' Same meaning as in WriteExcelCell: the name of the variable that holds the workbook object.
    ''' </summary>
    Private _ExcelFileObject As String = "EXCEL"
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("Excel_ExcelFileObject_DisplayName"), Description("Excel_ExcelFileObject_Description")>
    <DefaultValue("EXCEL"), PropertyOrder(1), Variable(TRUE), Required>
    Public Property ExcelFileObject As String
        Get
            Return _ExcelFileObject
        End Get
        Set(ByVal value As String)
            _ExcelFileObject = value
        End Set
    End Property

    Private _Sheet As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Sheet_DisplayName"), Description("ReadExcelCell_Sheet_Description")>
    <PropertyOrder(2), Variable(FALSE), Required>
    Public Property Sheet As String
        Get
            Return _Sheet
        End Get
        Set(ByVal value As String)
            _Sheet = value
        End Set
    End Property

    Private _Line As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Line_DisplayName"), Description("ReadExcelCell_Line_Description")>
    <PropertyOrder(3), Variable(FALSE), Required>
    Public Property Line As String
        Get
            Return _Line
        End Get
        Set(ByVal value As String)
            _Line = value
        End Set
    End Property

    Private _Column As String = String.Empty
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Position1)>
    <DisplayName("WriteExcelCell_Column_DisplayName"), Description("ReadExcelCell_Column_Description")>
    <PropertyOrder(4), Variable(FALSE), Required>
    Public Property Column As String
        Get
            Return _Column
        End Get
        Set(ByVal value As String)
            _Column = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the variable that receives the cell's value, not the value itself; an empty name
    ''' skips this output.
    ''' </summary>
    Private _Value As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Position3)>
    <DisplayName("ReadExcelCell_Value_DisplayName"), Description("ReadExcelCell_Value_Description")>
    <PropertyOrder(1), Variable(TRUE)>
    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the variable that receives the cell's formula text; an empty name skips this output.
    ''' </summary>
    Private _Formula As String = String.Empty
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Position3)>
    <DisplayName("ReadExcelCell_Formula_DisplayName"), Description("ReadExcelCell_Formula_Description")>
    <PropertyOrder(2), Variable(TRUE)>
    Public Property Formula As String
        Get
            Return _Formula
        End Get
        Set(ByVal value As String)
            _Formula = value
        End Set
    End Property

    ''' <summary>
    ''' Reads one cell and stores its value and formula in the variables named by Value and Formula.
    ''' Validation, workbook detection and sheet and cell addressing follow WriteExcelCell.Run step
    ''' for step, with the same zero-based and one-based index rules.
    ''' </summary>
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim wbSpreadsheetGear As SpreadsheetGear.IWorkbook = Nothing
        Dim wbExcel As Excel.Workbook = Nothing

        If (ExcelFileObject Is Nothing OrElse ExcelFileObject.Length = 0) Then Throw New ApplicationException(My.Resources.Language.Excel_Msg_NoVariableForExcelFileObject)
        If (context.Variable.Get(ExcelFileObject) Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoRunningExcelFileObjectInVariable, ExcelFileObject))
        Try
            wbSpreadsheetGear = TryCast(context.Variable.Get(ExcelFileObject), SpreadsheetGear.IWorkbook)
            If wbSpreadsheetGear Is Nothing Then wbExcel = TryCast(context.Variable.Get(ExcelFileObject), Excel.Workbook)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject), ex)
        End Try
        If (wbSpreadsheetGear Is Nothing AndAlso wbExcel Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject))
        Try
            ' Value is not checked here because it names an output variable rather than an input.
            If (Sheet Is Nothing OrElse Sheet.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForSheet)
            If (Line Is Nothing OrElse Line.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForLine)
            If (Column Is Nothing OrElse Column.Length = 0) Then Throw New ApplicationException(My.Resources.Language.WriteExcelCell_Msg_NoVariableForColumn)

            Dim sheetName As String = context.Variable.Resolve(Sheet)
            Dim sheetLine As String = context.Variable.Resolve(Line)
            Dim sheetColumn As String = context.Variable.Resolve(Column)

            ' These hold the results read by whichever branch runs below.
            Dim oValue As Object = Nothing
            Dim sFormula As String = String.Empty

            If wbSpreadsheetGear IsNot Nothing Then
                Dim wsSpreadsheetGear As SpreadsheetGear.IWorksheet
                Dim wcSpreadsheetGear As SpreadsheetGear.IRange

                Try
                    Dim sheetIndex As Integer
                    ' Zero-based SpreadsheetGear index: sheet "1" selects index 0.
                    If Integer.TryParse(sheetName, sheetIndex) Then wsSpreadsheetGear = wbSpreadsheetGear.Worksheets(sheetIndex - 1) Else wsSpreadsheetGear = wbSpreadsheetGear.Worksheets(sheetName)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName), ex)
                End Try
                If (wsSpreadsheetGear Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName))

                Try
                    Dim Col As Integer
                    If Not Integer.TryParse(sheetColumn, Col) Then
                        wcSpreadsheetGear = wsSpreadsheetGear.Cells(sheetColumn & sheetLine)
                    Else
                        ' Line "5" with column "3" gives Cells(4, 2), i.e. C5, as in the write
                        ' action.
                        wcSpreadsheetGear = wsSpreadsheetGear.Cells(sheetLine - 1, Col - 1)
                    End If

                    ' Value gives the typed cell content as Object, e.g. a number or text, while
                    ' Formula gives the text behind the cell.
                    oValue = wcSpreadsheetGear.Value
                    sFormula = wcSpreadsheetGear.Formula
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_GetCellError, sheetLine, sheetColumn, ex.Message), ex)
                End Try
            End If

            If wbExcel IsNot Nothing Then
                Dim wsExcel As Excel.Worksheet
                Dim wcExcel As Excel.Range

                Try
                    Dim sheetIndex As Integer
                    ' One-based interop index, used unchanged as in the write action's Excel
                    ' branch.
                    If Integer.TryParse(sheetName, sheetIndex) Then wsExcel = CType(wbExcel.Worksheets(sheetIndex), Excel.Worksheet) Else wsExcel = CType(wbExcel.Worksheets(sheetName), Excel.Worksheet)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName), ex)
                End Try
                If (wsExcel Is Nothing) Then Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sheetName))

                Try
                    Dim Col As Integer
                    If Not Integer.TryParse(sheetColumn, Col) Then
                        wcExcel = wsExcel.Cells(sheetLine, sheetColumn)
                    Else
                        wcExcel = wsExcel.Cells(sheetLine, Col)
                    End If

                    ' Value is a parameterized property on the interop Range, hence the call
                    ' syntax.
                    oValue = wcExcel.Value()
                    ' CStr converts the Object returned by the interop Formula property into the
                    ' string stored as output.
                    sFormula = CStr(wcExcel.Formula)
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_GetCellError, sheetLine, sheetColumn, ex.Message), ex)
                End Try
            End If

            ' Outputs are set only after the read succeeds, so a failed read leaves both target
            ' variables unchanged.
            If (Not String.IsNullOrEmpty(Value)) Then context.Variable.Set(Value, oValue)
            If (Not String.IsNullOrEmpty(Formula)) Then context.Variable.Set(Formula, sFormula)

        Catch ex As Exception
            ' Same failure cleanup as in WriteExcelCell: the workbook is closed before the
            ' exception propagates.
            Me.CloseExcel(wbSpreadsheetGear, wbExcel)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Same close logic as WriteExcelCell.CloseExcel, including discarding unsaved edits and
    ''' quitting Excel.
    ''' </summary>
    Private Sub CloseExcel(ByVal wbSpreadsheetGear As SpreadsheetGear.IWorkbook, ByVal wbExcel As Excel.Workbook)
        If (wbSpreadsheetGear IsNot Nothing) Then
            wbSpreadsheetGear.Close()
        End If

        If (wbExcel IsNot Nothing) Then
            Try
                Dim excelApp As Excel.Application = wbExcel.Application
                excelApp.DisplayAlerts = False
                CType(wbExcel, Excel._Workbook).Close(False, Reflection.Missing.Value, Reflection.Missing.Value)
                excelApp.Quit()
            Catch : End Try
        End If
    End Sub

End Class
