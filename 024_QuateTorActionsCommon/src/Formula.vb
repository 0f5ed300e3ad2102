' Evaluates a spreadsheet formula with SpreadsheetGear and stores the computed value in a result
' variable. Variables inside the formula text are resolved first, and a leading '=' is added if it
' is missing. The text is then placed in the first cell of a fresh workbook. The cell's value type
' decides whether the result is an empty string, an error or the raw cell value.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<[Action]("{0D1A918D-1D91-46E7-BB26-C4B4BE6C09DA}", Name:="Formula", Title:=NameOf(My.Resources.Language.Formula_Title), Description:=NameOf(My.Resources.Language.Formula_Description), Category:=NameOf(My.Resources.Language.CommonOther_Category), Position:=1, AllowSubAction:=False)>
Public Class Formula
    Implements IAction

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.Formula_Formula_DisplayName))>
    <Description(NameOf(My.Resources.Language.Formula_Formula_Description))>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property Formula As String = ""

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Output), 2)>
    <DisplayName(NameOf(My.Resources.Language.Formula_Result_DisplayName))>
    <Description(NameOf(My.Resources.Language.Formula_Result_Description))>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Result As String = My.Resources.Language.Formula_Result_DefaultValue

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(Formula) Then
            Throw New System.ApplicationException(My.Resources.Language.Formula_Msg_FormulaWasNotSubmitted)
        End If
        If String.IsNullOrEmpty(Result) Then
            Throw New System.ApplicationException(My.Resources.Language.Formula_Msg_NameOfVariableResultWasNotSubmitted)
        End If

        Try
            Dim workbook As SpreadsheetGear.IWorkbook
            Dim worksheet As SpreadsheetGear.IWorksheet
            Dim formulaText As String
            Dim cell As SpreadsheetGear.IRange

            ' A new workbook is created on each run with the de-DE culture, so the formula text is
            ' read under that culture's conventions, not the host's.
            workbook = SpreadsheetGear.Factory.GetWorkbook(New System.Globalization.CultureInfo("de-DE"))
            worksheet = workbook.Worksheets.Item(0)
            cell = worksheet.Cells(0, 0)

            formulaText = context.Variable.Resolve(Formula)

            'formel muss mit = beginnen
            If Not formulaText.StartsWith("=") Then
                ' Lets users write either '=1+2' or '1+2'.
                formulaText = "=" & formulaText
            End If

            'Formel einsetzen
            Try
                cell.Formula = formulaText
            Catch ex As Exception
                Throw New System.ApplicationException("Fehler in der Formel", ex)
            End Try

            ' An empty result becomes an empty string, an error result throws, and any other type
            ' is stored as the cell's value object rather than as a string.
            Select Case cell.ValueType
                Case SpreadsheetGear.ValueType.Empty
                    'set variable to empty
                    context.Variable.Set(Result, "")
                Case SpreadsheetGear.ValueType.Error
                    Throw New System.ApplicationException("Fehler in der Formel: #" + cell.Value.ToString() + "?")
                Case Else
                    context.Variable.Set(Result, cell.Value)
            End Select
        Catch ex As System.Exception
            ' Every failure in the block, including the ones thrown above, is raised again as a
            ' new ApplicationException that carries only the message.
            Throw New System.ApplicationException(ex.Message)
        End Try
    End Sub

End Class
