' Closes a workbook held in a run-context variable, first saving it to disk when the option asks
' for it, and then clears that variable. The workbook may be a SpreadsheetGear IWorkbook or an
' Excel interop Workbook; Run tries SpreadsheetGear first and falls back to interop, so only one
' of the two branches runs. Writing uses Save when the resolved FilePath is empty, and otherwise
' SaveAs with a file format chosen from the extension. Once the save step starts, a Finally block
' clears the variable and calls CloseExcel, so the workbook is closed even when saving fails, and
' the save error is rethrown wrapped.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports System.IO
Imports System.Reflection

<Action("{029D37CE-284A-426C-8ECB-71E2E7F2768E}", Name:="CloseExcelFile", Title:="CloseExcelFile_Title", Description:="CloseExcelFile_Description", Category:="Excel_Category", Position:=5, UseTimeout:=False)>
Public Class CloseExcelFile
    Implements IAction

#Region "Enum"
    ''' <summary>
    ''' Selects whether Run saves the workbook before closing it or only closes it.
    ''' </summary>
    Public Enum CloseOptionEnum
        <Description("CloseExcelFile_CloseOptionEnum_WriteAndClose")>
        WriteAndClose = 0
        <Description("CloseExcelFile_CloseOptionEnum_CloseWithoutWrining")>
        CloseWithoutWriting = 1
    End Enum
#End Region

#Region "Constructors"
   
    ''' <summary>
    ''' An empty FilePath means the workbook is saved to its own location rather than saved under a
    ''' new name.
    ''' </summary>
    Public Sub New()
      FilePath = ""
      ExcelFileObject = "EXCEL"
      CloseOption = CloseOptionEnum.WriteAndClose
    End Sub

#End Region

#Region "Public properties"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("CloseExcelFile_FilePath_DisplayName")>
    <Description("CloseExcelFile_FilePath_Description")>
    <DefaultValue("EXCEL")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property FilePath As String

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Excel_ExcelFileObject_DisplayName")>
    <Description("Excel_ExcelFileObject_Description")>
    <DefaultValue("EXCEL")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property ExcelFileObject As String

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("CloseExcelFile_CloseOption_DisplayName")>
    <Description("CloseExcelFile_CloseOption_Description")>
    <DefaultValue(CloseOptionEnum.WriteAndClose)>
    <PropertyOrder(1)>
    Public Property CloseOption As CloseOptionEnum

#End Region

#Region "Run"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

      Dim wbSpreadsheetGear As SpreadsheetGear.IWorkbook = Nothing
      Dim wbExcel As Microsoft.Office.Interop.Excel.Workbook = Nothing

      ' ExcelFileObject holds the name of the context variable, not the workbook itself.
      If ExcelFileObject Is Nothing OrElse ExcelFileObject.Length = 0 Then
        Throw New ApplicationException(My.Resources.Language.Excel_Msg_NoVariableForExcelFileObject)
      End If
      If context.Variable.Get(ExcelFileObject) Is Nothing Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoRunningExcelFileObjectInVariable, ExcelFileObject))
      End If
      Try
        ' TryCast yields Nothing on a type mismatch instead of throwing, so the interop cast is
        ' only tried when the object is not a SpreadsheetGear workbook.
        wbSpreadsheetGear = TryCast(context.Variable.Get(ExcelFileObject), SpreadsheetGear.IWorkbook)
        If wbSpreadsheetGear Is Nothing Then
          wbExcel = TryCast(context.Variable.Get(ExcelFileObject), Microsoft.Office.Interop.Excel.Workbook)
        End If
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject), ex)
      End Try
      ' Reached when the variable holds an object of some other type.
      If wbSpreadsheetGear Is Nothing AndAlso wbExcel Is Nothing Then
        Throw New ApplicationException(String.Format(My.Resources.Language.Excel_Msg_NoExcelFileObjectInVariable, ExcelFileObject))
      End If

      ' The path is resolved against the context variables on each run, so it may differ between
      ' runs.
      Dim Filepath_C As String = context.Variable.Resolve(FilePath)

      If wbSpreadsheetGear IsNot Nothing Then
        ' Refuses to save in place a workbook that has no target path and whose FullName has
        ' neither an extension nor a directory, e.g. a never-saved "Book1" gives "" for both.
        If CloseOption = CloseOptionEnum.WriteAndClose AndAlso String.IsNullOrEmpty(Filepath_C) AndAlso Path.GetExtension(wbSpreadsheetGear.FullName).Length = 0 AndAlso Path.GetDirectoryName(wbSpreadsheetGear.FullName).Length = 0 Then
          Throw New ApplicationException(My.Resources.Language.CloseExcelFile_Msg_NoFilename)
        End If
        Try
          'Save or Close, write first
          If CloseOption = CloseOptionEnum.WriteAndClose Then
            If String.IsNullOrEmpty(Filepath_C) Then
              wbSpreadsheetGear.Save()
            Else
              'Save As according to extension
              Dim ext As String = Path.GetExtension(Filepath_C)
              Dim f As SpreadsheetGear.FileFormat
              ' Upper-casing makes ".xlsx" and ".XLSX" match; any other or missing extension, e.g.
              ' "out.dat", is written as an OpenXML workbook.
              Select Case ext.ToUpper
                Case ".XLS"
                  f = SpreadsheetGear.FileFormat.Excel8
                Case ".XLSX"
                  f = SpreadsheetGear.FileFormat.OpenXMLWorkbook
                Case ".XLSM"
                  f = SpreadsheetGear.FileFormat.OpenXMLWorkbookMacroEnabled
                Case ".CSV"
                  f = SpreadsheetGear.FileFormat.CSV
                Case ".TXT"
                  f = SpreadsheetGear.FileFormat.UnicodeText
                Case Else
                  f = SpreadsheetGear.FileFormat.OpenXMLWorkbook
              End Select
              wbSpreadsheetGear.SaveAs(Filepath_C, f)
            End If
          End If

        Catch ex As Exception
          Throw New ApplicationException(My.Resources.Language.CloseExcelFile_Msg_SaveWorkbookError, ex)
        Finally
          ' Runs after a successful save and after a failed one, and clears the variable before
          ' the workbook is closed.
          context.Variable.Set(ExcelFileObject, Nothing)
          ' wbExcel is Nothing here because the interop cast only happens when the SpreadsheetGear
          ' cast fails.
          CloseExcel(wbSpreadsheetGear, wbExcel)
        End Try
      End If

      ' Exactly one of wbSpreadsheetGear and wbExcel is set at this point, so only one branch
      ' runs.
      If wbExcel IsNot Nothing Then
        If CloseOption = CloseOptionEnum.WriteAndClose AndAlso String.IsNullOrEmpty(Filepath_C) AndAlso Path.GetExtension(wbExcel.FullName).Length = 0 AndAlso Path.GetDirectoryName(wbExcel.FullName).Length = 0 Then
          Throw New ApplicationException(My.Resources.Language.CloseExcelFile_Msg_NoFilename)
        End If
        Try
          'Save or Close, write first
          If CloseOption = CloseOptionEnum.WriteAndClose Then
            If String.IsNullOrEmpty(Filepath_C) Then
              wbExcel.Save()
            Else
              'Save As according to extension
              Dim ext As String = Path.GetExtension(Filepath_C)
              Dim f As Microsoft.Office.Interop.Excel.XlFileFormat
              Select Case ext.ToUpper
                Case ".XLS"
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8
                Case ".XLSX"
                  ' Workbook
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
                Case ".XLSM"
                  'XLSM Workbook
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled
                Case ".CSV"
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlCSV
                Case ".TXT"
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlUnicodeText
                Case Else
                  ' Unlike the SpreadsheetGear branch, an unrecognised extension here falls back
                  ' to SYLK.
                  f = Microsoft.Office.Interop.Excel.XlFileFormat.xlSYLK
              End Select
              ' Any existing file at the target is deleted first, so SaveAs never has to replace
              ' an existing file.
              If File.Exists(Filepath_C) Then
                File.Delete(Filepath_C)
              End If
              ' Missing.Value fills the optional COM parameters, and xlNoChange keeps the current
              ' access mode.
              wbExcel.SaveAs(Filepath_C, f, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value)
            End If
          End If

        Catch ex As Exception
          Throw New ApplicationException(My.Resources.Language.CloseExcelFile_Msg_SaveWorkbookError, ex)
        Finally
          context.Variable.Set(ExcelFileObject, Nothing)
          CloseExcel(wbSpreadsheetGear, wbExcel)
        End Try
      End If

    End Sub

    ''' <summary>
    ''' Called from Finally blocks, so it closes without saving; any writing has already been done
    ''' by Run.
    ''' </summary>
    Private Sub CloseExcel(wbSpreadsheetGear As SpreadsheetGear.IWorkbook, wbExcel As Microsoft.Office.Interop.Excel.Workbook)
      Dim app As Microsoft.Office.Interop.Excel.Application
      If wbSpreadsheetGear IsNot Nothing Then
        wbSpreadsheetGear.Close()
      End If
      If wbExcel IsNot Nothing Then
        Try
          app = wbExcel.Application
          ' Turning off alerts stops Close and Quit from showing prompts, and Close(False)
          ' discards unsaved changes.
          app.DisplayAlerts = False
          wbExcel.Close(False)
          ' Quits the whole Excel application that owns the workbook, not just the workbook.
          app.Quit()
        Catch
        End Try
      End If
    End Sub

#End Region

End Class
