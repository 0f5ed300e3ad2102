' Displays a workbook previously stored in a context variable, either a SpreadsheetGear workbook
' or an Excel interop workbook, and writes the user's choice back as "Ok" or "Cancel". Run locates
' the workbook, optionally selects a sheet, packs all display settings into a FormShowValues
' object and hands it to FormShow on a separate STA thread, blocking until that thread finishes.
' The same object carries the dialog result back to Run. A second mechanism keeps a sleeping
' background thread in _pauseThread; an Excel BeforeClose handler interrupts that thread,
' cancelling the close while releasing whoever waits on it.
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.Const
Imports QuateTor.Interfaces.Validation
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading
Imports System.ComponentModel
Imports QuateTor.Interfaces.ActionConst

<ActionAttribute("{1CF05743-3E31-470B-8C83-A4431789D3E1}", Name:="ShowExcel", Title:="ShowExcel_Title", Description:="ShowExcel_Description", Category:="Excel_Category", Position:=4, UseTimeout:=False)>
Partial Public Class ShowExcel
    Implements IAction

    ''' <summary>
    ''' Transfer object passed to the display thread; Run fills every field except DialogResult,
    ''' which Run reads after the thread has ended.
    ''' </summary>
    Private Class FormShowValues
        Public Property WorkbookSpreadsheetGear As SpreadsheetGear.IWorkbook
        Public Property WorkbookExcel As Excel.Workbook
        Public Property Title As String
        Public Property Button As DialogButtons
        Public Property Size As System.Drawing.Size
        Public Property DialogResult As System.Windows.Forms.DialogResult
        Public Property ShowScrollBars As Boolean
        Public Property ShowWorkBookTabs As Boolean
        Public Property ShowHeader As Boolean
        Public Property AutoScale As Boolean
        Public Property WindowStyle As WindowStyleEnum
    End Class

    Enum DialogButtons
        <Description("ShowExcel_DialogButtons_Enum_None")> None = 0
        <Description("ShowExcel_DialogButtons_Enum_OkOnly")> OkOnly = 1
        <Description("ShowExcel_DialogButtons_Enum_OkCancel")> OkCancel = 3
    End Enum

    Private Delegate Sub FormShowCallback(values As Object)

    Public Enum WindowStyleEnum
        <Description("ShowExcel_Enum_WindowStyle_Tool")> Tool = 0
        <Description("ShowExcel_Enum_WindowStyle_ToolFixed")> ToolFixed = 1
        <Description("ShowExcel_Enum_WindowStyle_Sizable")> Sizable = 2
    End Enum

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("Excel_ExcelFileObject_DisplayName")>
    <Description("Excel_ExcelFileObject_Description")>
    <DefaultValue("EXCEL")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property ExcelFileObject As String = "EXCEL"

    ''' <summary>
    ''' Sheet to select before display: integer text is a one-based position for both backends, any
    ''' other text is a sheet name, and an empty value leaves the current selection.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("ShowExcel_Sheet_DisplayName")>
    <Description("ShowExcel_Sheet_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property Sheet As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("ShowExcel_Title_DisplayName")>
    <Description("ShowExcel_Title_Description")>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property Title As String = String.Empty

    ''' <summary>
    ''' Run rejects the default OkCancel for Excel interop workbooks, so showing one requires
    ''' setting this to None.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("ShowExcel_Button_DisplayName")>
    <Description("ShowExcel_Button_Description")>
    <PropertyOrder(4)>
    Public Property Button As DialogButtons = DialogButtons.OkCancel

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_Size_DisplayName")>
    <Description("ShowExcel_Size_Description")>
    <PropertyOrder(1)>
    Public Property Size As New System.Drawing.Size(680, 520)

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_AutoAcale_DisplayName")>
    <Description("ShowExcel_AutoAcale_Description")>
    <PropertyOrder(2)>
    Public Property AutoAcale As Boolean = False

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_ShowScrollBars_DisplayName")>
    <Description("ShowExcel_ShowScrollBars_Description")>
    <PropertyOrder(3)>
    Public Property ShowScrollBars As Boolean = True

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_ShowWorkBookTabs_DisplayName")>
    <Description("ShowExcel_ShowWorkBookTabs_Description")>
    <PropertyOrder(4)>
    Public Property ShowWorkBookTabs As Boolean = True

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_ShowHeader_DisplayName")>
    <Description("ShowExcel_ShowHeader_Description")>
    <PropertyOrder(5)>
    Public Property ShowHeader As Boolean = True

    <CategoryOrder("Global_Category_ExtendedOptions", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("ShowExcel_WindowStyle_DisplayName")>
    <Description("ShowExcel_WindowStyle_Description")>
    <PropertyOrder(6)>
    Public Property WindowStyle As WindowStyleEnum = WindowStyleEnum.Tool


    ''' <summary>
    ''' Name of the variable that receives "Ok" or "Cancel"; when it is empty, nothing is written.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Three)>
    <DisplayName("ShowExcel_Result_DisplayName")>
    <Description("ShowExcel_Result_Description")>
    <PropertyOrder(1)>
    <Variable(True)>
    Public Property Result As String = ""

    ''' <summary>
    ''' Sleeping thread created by WaitForExcelToCloseWorkbook; WorkbookExcel_BeforeClose interrupts
    ''' it, so it must be assigned before that handler runs.
    ''' </summary>
    Private _pauseThread As Thread = Nothing

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim WorkbookSpreadsheetGear As SpreadsheetGear.IWorkbook = Nothing
        Dim WorkbookExcel As Excel.Workbook = Nothing

        If ExcelFileObject Is Nothing OrElse ExcelFileObject.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Excel_Msg_NoVariableForExcelFileObject)
        End If
        ' Checking for Nothing first gives a separate message for an unset variable, distinct from
        ' one holding an object of the wrong type.
        If context.Variable.Get(ExcelFileObject) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoRunningExcelFileObjectInVariable, ExcelFileObject))
        End If
        Try
            ' TryCast returns Nothing instead of throwing on a type mismatch, so the
            ' SpreadsheetGear cast is tried first and the Excel cast only when it fails; if both
            ' fail, the check below raises the error.
            WorkbookSpreadsheetGear = TryCast(context.Variable.Get(ExcelFileObject), SpreadsheetGear.IWorkbook)
            If WorkbookSpreadsheetGear Is Nothing Then
                WorkbookExcel = TryCast(context.Variable.Get(ExcelFileObject), Excel.Workbook)
            End If

        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject), ex)
        End Try
        If WorkbookSpreadsheetGear Is Nothing AndAlso WorkbookExcel Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject))
        End If

        Dim sSheet As String = context.Variable.Resolve(Sheet)
        If Not String.IsNullOrEmpty(sSheet) Then
            If WorkbookSpreadsheetGear IsNot Nothing Then
                Try
                    Dim sheetIndex As Integer
                    Dim sh As SpreadsheetGear.IWorksheet
                    If Integer.TryParse(sSheet, sheetIndex) Then
                        ' SpreadsheetGear's worksheet collection is zero-based, so a Sheet value
                        ' of "2" maps to index 1, the second sheet; if the lookup throws for an
                        ' out-of-range number, the catch below rewraps the error.
                        sh = WorkbookSpreadsheetGear.Worksheets(sheetIndex - 1) 'Zahl
                    Else
                        sh = WorkbookSpreadsheetGear.Worksheets(sSheet)
                    End If
                    sh.Select()

                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sSheet), ex)
                End Try
            ElseIf WorkbookExcel IsNot Nothing Then
                Try
                    Dim ws As Excel.Worksheet
                    Dim sheetIndex As Integer
                    If Integer.TryParse(sSheet, sheetIndex) Then
                        ' Excel's Worksheets collection is one-based, so the parsed number is used
                        ' unchanged, and "2" again selects the second sheet.
                        ws = CType(WorkbookExcel.Worksheets(sheetIndex), Excel.Worksheet)
                    Else
                        ws = CType(WorkbookExcel.Worksheets(sSheet), Excel.Worksheet)
                    End If
                    ws.Select()
                Catch ex As Exception
                    Throw New ApplicationException(String.Format(My.Resources.Language.WriteExcelCell_Msg_OpenWorksheetError, sSheet), ex)
                End Try
            End If

        End If


        Dim val As New FormShowValues With
            {.WorkbookSpreadsheetGear = WorkbookSpreadsheetGear,
             .WorkbookExcel = WorkbookExcel,
             .Title = context.Variable.Resolve(Title),
             .Button = Button,
             .Size = Size,
             .ShowScrollBars = ShowScrollBars,
             .ShowWorkBookTabs = ShowWorkBookTabs,
             .ShowHeader = ShowHeader,
             .AutoScale = AutoAcale,
             .WindowStyle = WindowStyle}

        ' Stays "Ok" for any dialog result other than Cancel, including the default None if the
        ' thread never sets one.
        Dim resu As String = "Ok"

        ' Excel display only accepts DialogButtons.None; the check comes before the thread starts,
        ' so no window appears for a rejected combination.
        If WorkbookExcel IsNot Nothing AndAlso Button <> DialogButtons.None Then
            Throw New ApplicationException("Knöpfe sind bei der Anzeige mit Excel nicht möglich")
        End If

        Dim threadExcel As New Thread(AddressOf FormShow)


        ' Windows Forms and COM need a single-threaded apartment, and the apartment state must be
        ' set before Start; Join then blocks Run until the display thread ends, so
        ' val.DialogResult is read only afterward.
        threadExcel.SetApartmentState(ApartmentState.STA)
        threadExcel.Start(val)
        threadExcel.Join()

        Select Case val.DialogResult
            Case System.Windows.Forms.DialogResult.OK
                resu = "Ok"
            Case System.Windows.Forms.DialogResult.Cancel
                resu = "Cancel"
        End Select


        If Not String.IsNullOrEmpty(Result) Then
            context.Variable.Set(Result, resu)
        End If

    End Sub

    ''' <summary>
    ''' Excel BeforeClose handler: setting Cancel to True keeps the workbook open, and interrupting
    ''' the sleeping thread lets WaitForExcelToCloseWorkbook return.
    ''' </summary>
    Private Sub WorkbookExcel_BeforeClose(ByRef Cancel As Boolean)
        Cancel = True
        _pauseThread.Interrupt()
    End Sub

    ''' <summary>
    ''' Blocks the caller until the pause thread ends, which happens only when BeforeClose
    ''' interrupts it; the thread is stored first so the handler can reach it.
    ''' </summary>
    Private Sub WaitForExcelToCloseWorkbook()
        Dim pauseThread As Thread = PauseRun()
        _pauseThread = pauseThread
        pauseThread.Join()
    End Sub

    ''' <summary>
    ''' Starts the sleeping thread with the caller's cultures; as a background thread, it does not
    ''' keep the process alive if it is never interrupted.
    ''' </summary>
    Private Function PauseRun() As Thread
        Dim pauseThread As New Thread(AddressOf PauseRunThread)
        pauseThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
        pauseThread.CurrentCulture = Thread.CurrentThread.CurrentCulture
        pauseThread.IsBackground = True
        pauseThread.Start()
        Return pauseThread
    End Function

    Private Sub PauseRunThread()
        Try
            ' Sleeps until Interrupt raises ThreadInterruptedException, which is swallowed so the
            ' thread simply ends and Join returns.
            Thread.Sleep(Timeout.Infinite)
        Catch ex As Exception
        End Try
    End Sub
End Class
