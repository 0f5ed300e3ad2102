' Opens an existing spreadsheet file, or creates an empty workbook when no path is given, and
' stores the workbook object in a run-context variable so later actions can use it. The Program
' setting chooses between the in-process SpreadsheetGear engine and an Excel instance driven
' through COM interop. For Excel, the application is started first, and both the create path and
' the open path add their workbook to it. The variable name is checked before anything is started,
' and the variable is written only after a workbook exists.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.Validation
Imports QuateTor.Interfaces.Const
Imports QuateTor.Interfaces.ActionConst

<ActionAttribute("{B873C2FE-8605-4AAB-A23A-62425B832AF1}", Name:="OpenExcelFile", Title:="OpenExcelFile_Title", Description:="OpenExcelFile_Description", Category:="Excel_Category", Position:=1, UseTimeout:=False)>
Public Class OpenExcelFile
    Implements IAction

    ''' <summary>
    ''' Chooses the workbook backend: SpreadsheetGear is the default, and Excel launches a separate
    ''' Excel application through interop.
    ''' </summary>
    Enum ProgramEnum
        <Description("OpenExcelFile_ProgramEnum_SpreadsheetGear")> SpreadsheetGear = 0
        <Description("OpenExcelFile_ProgramEnum_Excel")> Excel = 1
    End Enum

    ''' <summary>
    ''' An empty path selects the new-workbook branch in Run; otherwise the value is resolved
    ''' through the context's variables and then passed to PathCompletion before opening.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("OpenExcelFile_FilePath_DisplayName")>
    <Description("OpenExcelFile_FilePath_Description")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property FilePath As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.One)>
    <DisplayName("OpenExcelFile_Program_DisplayName")>
    <Description("OpenExcelFile_Program_Description")>
    <PropertyOrder(2)>
    Public Property Program As ProgramEnum = ProgramEnum.SpreadsheetGear


    ''' <summary>
    ''' Name of the context variable that receives the workbook object; Run rejects an empty name
    ''' before starting Excel.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Two)>
    <DisplayName("Excel_ExcelFileObject_DisplayName")>
    <Description("Excel_ExcelFileObject_Description")>
    <DefaultValue("EXCEL")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property ExcelFileObject As String = "EXCEL"


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim WorkbookSpreadsheetGear As SpreadsheetGear.IWorkbook = Nothing
        Dim ApplExcel As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim WorkbookExcel As Microsoft.Office.Interop.Excel.Workbook = Nothing

        If String.IsNullOrEmpty(ExcelFileObject) Then
            Throw New ApplicationException(My.Resources.Language.Excel_Msg_NoVariableForExcelFileObject)
        End If

        ' Excel is launched before the path is examined because both the new branch and the open
        ' branch add their workbook to this application instance.
        If Program = ProgramEnum.Excel Then
            Try
                ApplExcel = New Microsoft.Office.Interop.Excel.Application
                If ApplExcel Is Nothing Then
                    Throw New ApplicationException("Fehler beim starten von Excel")
                End If
            Catch ex As Exception
                Throw New ApplicationException("Fehler beim starten von Excel", ex)
            End Try
        End If

        If String.IsNullOrEmpty(FilePath) Then
            'neues Workbook

            Try
                Select Case Program
                    Case ProgramEnum.SpreadsheetGear
                        WorkbookSpreadsheetGear = SpreadsheetGear.Factory.GetWorkbook()
                    Case ProgramEnum.Excel
                        WorkbookExcel = ApplExcel.Workbooks.Add()
                End Select
            Catch ex As Exception
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenExcelFile_Msg_NewWorkbookError), ex)
            End Try
        Else
            'workbook öffnen
            Dim sFile As String = context.PathCompletion(context.Variable.Resolve(FilePath))

            Try
                Select Case Program
                    Case ProgramEnum.SpreadsheetGear
                        WorkbookSpreadsheetGear = SpreadsheetGear.Factory.GetWorkbook(sFile)

                    Case ProgramEnum.Excel
                        WorkbookExcel = ApplExcel.Workbooks.Open(sFile)
                End Select

            Catch ex As Exception
                ' When opening fails, the Excel instance started above is shut down so the error
                ' does not leave that Excel process running.
                If Not ApplExcel Is Nothing Then
                    ApplExcel.Quit()
                End If
                Throw New ApplicationException(String.Format(My.Resources.Language.OpenExcelFile_Msg_OpenWorkbookError, sFile), ex)
            End Try
        End If

        ' The variable holds whichever workbook type the chosen backend produced, so readers such
        ' as ShowExcel must test for both types.
        Select Case Program
            Case ProgramEnum.SpreadsheetGear
                context.Variable.Set(ExcelFileObject, WorkbookSpreadsheetGear)
            Case ProgramEnum.Excel
                context.Variable.Set(ExcelFileObject, WorkbookExcel)
        End Select

    End Sub
End Class
