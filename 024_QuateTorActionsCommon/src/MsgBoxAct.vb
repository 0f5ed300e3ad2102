' Shows a message and writes the name of the pressed button to a run variable, so later steps can
' branch on it. Without Progressbar it shows a standard MsgBox. With Progressbar it uses a
' CustomMessageBox that is kept in context.RunInfo("CustomMessageBox") between runs. Each run
' below 100 percent without buttons updates that shared window and leaves it stored. A run at 100
' percent or more, or one with buttons, shows it modally if needed, closes it and removes the
' entry. Each enum holds MsgBox constants, so its values can be OR-ed or cast directly.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionAttribute
Imports QuateTor.Interfaces.PropertyOrderAttribute
Imports QuateTor.Interfaces.VariableAttribute

''' <summary>
''' Dieser Action soll eine Meldung auf der Konsole oder als ein MsgBox Windows ausgeben. 
'''   Der Vorteil ist, dass erst ein Rückgabewert generiert werden kann. So ist auch eine Verzweigung möglich, die zum Beispiel 
'''   bei Yes 
'''   weiter macht und bei No auf einen anderem Pfad geht.
'''   
''' Der Action soll auch mit Übersetzungen arbeiten können.
''' 
''' </summary>
<Action("{F050DAE0-00C8-4042-9DD3-9DF493D8FB3A}", Name:="MsgBoxAct", Title:="MsgBoxAct_Title", Description:="MsgBoxAct_Description", Category:="Global_Category_Message", Position:=1)>
Public Class MsgBoxAct
    Implements IAction

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        ' Only Text is replaced when Nothing; Title is passed to Resolve unchanged.
        If Me.Text Is Nothing Then
            Me.Text = ""
        End If

        Dim message = context.Variable.Resolve(Me.Text)
        Dim titleText = context.Variable.Resolve(Me.Title)
        ' Val reads leading digits and CInt rounds, so "12abc" gives 12, "42.6" gives 43 and
        ' non-numeric text gives 0.
        Dim progressValue As Integer = CInt(Val(context.Variable.Resolve(Me.Progress)))
        Dim resultText As String = String.Empty

        If Me.Progressbar Then

            ' An empty Progress falls back to the step's start value. The default "0" is not
            ' empty, so it stays 0.
            If String.IsNullOrEmpty(Me.Progress) Then
                progressValue = CInt(options.StepStart)
            End If

            ' TryCast yields Nothing when no window is stored or the entry holds another type.
            Dim customMsgBox = TryCast(context.RunInfo("CustomMessageBox"), CustomMessageBox)

            If progressValue >= 100 Then

                ' At completion, with no window and no buttons, there is nothing to show or read,
                ' so only the entry is cleared.
                If customMsgBox Is Nothing AndAlso Me.Button = ButtonEnum.None Then
                    context.RunInfo("CustomMessageBox") = Nothing
                Else
                    ' With buttons, the window is created if needed, fully updated and shown
                    ' modally. With no buttons but a stored window, that window is closed without
                    ' being shown again, and its current Result is read.
                    If Me.Button <> ButtonEnum.None Then
                        If customMsgBox Is Nothing Then
                            customMsgBox = New CustomMessageBox(message, titleText, Style, Button)
                        End If
                        customMsgBox.Progress = progressValue
                        customMsgBox.Title = titleText
                        customMsgBox.Message = message
                        customMsgBox.MessageVisible = Me.ShowText
                        customMsgBox.Style = Me.Style
                        customMsgBox.Button = Me.Button
                        customMsgBox.ShowModal()
                    End If
                    resultText = GetTextFromButtonResult(customMsgBox.Result)
                    customMsgBox.Close()
                    context.RunInfo("CustomMessageBox") = Nothing
                End If

            Else

                ' A new window is stored in RunInfo so the next MsgBoxAct run updates it instead
                ' of opening another.
                If customMsgBox Is Nothing Then
                    customMsgBox = New CustomMessageBox(message, titleText, Style, Button)

                    context.RunInfo("CustomMessageBox") = customMsgBox
                Else
                    customMsgBox.Title = titleText
                    customMsgBox.Style = Me.Style
                    customMsgBox.Button = Me.Button
                End If

                customMsgBox.Progress = progressValue
                customMsgBox.Message = message
                customMsgBox.MessageVisible = Me.ShowText

                ' Buttons turn this into a blocking step that ends the shared window. Without
                ' buttons, the window stays stored and Result gets an empty string.
                If Me.Button <> ButtonEnum.None Then
                    customMsgBox.ShowModal()
                    customMsgBox.Close()
                    resultText = GetTextFromButtonResult(customMsgBox.Result)
                    context.RunInfo("CustomMessageBox") = Nothing
                End If

            End If

        Else
            ' Button, Style and DefaultButton are OR-ed as MsgBoxStyle flags, and
            ' MsgBoxSetForeground brings the box to the front.
            Dim msgResult As MsgBoxResult = MsgBox(message, CType(Me.Button, MsgBoxStyle) Or CType(Me.Style, MsgBoxStyle) Or CType(Me.DefaultButton, MsgBoxStyle) Or MsgBoxStyle.MsgBoxSetForeground, titleText)
            resultText = GetTextFromButtonResult(CType(msgResult, ResultEnum))
        End If

        If Not String.IsNullOrEmpty(Me.Result) Then
            context.Variable.Set(Me.Result, resultText)
        End If

    End Sub

    ''' <summary>
    ''' Maps a result to a fixed English name such as "Yes" or "Cancel", whatever the UI language.
    ''' None and any unlisted value give an empty string.
    ''' </summary>
    Private Function GetTextFromButtonResult(ByVal buttonResult As ResultEnum) As String
        Select Case buttonResult
            Case ResultEnum.Abort : Return "Abort"
            Case ResultEnum.Cancel : Return "Cancel"
            Case ResultEnum.Ignore : Return "Ignore"
            Case ResultEnum.No : Return "No"
            Case ResultEnum.Ok : Return "Ok"
            Case ResultEnum.Retry : Return "Retry"
            Case ResultEnum.Yes : Return "Yes"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Icon choices with MsgBoxStyle values. None has its own value, which is OR-ed in unchanged.
    ''' </summary>
    Public Enum StyleEnum
        <Description("MsgBoxAct_StyleEnum_Information")> Information = MsgBoxStyle.Information
        <Description("MsgBoxAct_StyleEnum_Question")> Question = MsgBoxStyle.Question
        <Description("MsgBoxAct_StyleEnum_Exclamation")> Exclamation = MsgBoxStyle.Exclamation
        <Description("MsgBoxAct_StyleEnum_Critical")> Critical = MsgBoxStyle.Critical
        <Description("MsgBoxAct_StyleEnum_None")> None = -16
    End Enum

    ''' <summary>
    ''' Button sets with MsgBoxStyle values. In progress mode, None is the value Run compares
    ''' against to decide whether the window blocks.
    ''' </summary>
    Public Enum ButtonEnum
        <Description("MsgBoxAct_ButtonEnum_None")> None = -16
        <Description("MsgBoxAct_ButtonEnum_Ok")> Ok = MsgBoxStyle.OkOnly
        <Description("MsgBoxAct_ButtonEnum_OkCancel")> OkCancel = MsgBoxStyle.OkCancel
        <Description("MsgBoxAct_ButtonEnum_YesNo")> YesNo = MsgBoxStyle.YesNo
        <Description("MsgBoxAct_ButtonEnum_YesNoCancel")> YesNoCancel = MsgBoxStyle.YesNoCancel
        <Description("MsgBoxAct_ButtonEnum_RetryCancel")> RetryCancel = MsgBoxStyle.RetryCancel
        <Description("MsgBoxAct_ButtonEnum_AbortRetryIgnore")> AbortRetryIgnore = MsgBoxStyle.AbortRetryIgnore
    End Enum

    Public Enum DefaultButtonEnum
        <Description("1")> DefaultButton1 = MsgBoxStyle.DefaultButton1
        <Description("2")> DefaultButton2 = MsgBoxStyle.DefaultButton2
        <Description("3")> DefaultButton3 = MsgBoxStyle.DefaultButton3
    End Enum

    ''' <summary>
    ''' Values mirror MsgBoxResult, so casting a MsgBox result keeps its meaning. None (0) stands
    ''' for no button pressed.
    ''' </summary>
    Public Enum ResultEnum
        None = 0
        Abort = MsgBoxResult.Abort
        Cancel = MsgBoxResult.Cancel
        Ignore = MsgBoxResult.Ignore
        No = MsgBoxResult.No
        Ok = MsgBoxResult.Ok
        Retry = MsgBoxResult.Retry
        Yes = MsgBoxResult.Yes
    End Enum

    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("MsgBoxAct_Title_DisplayName")> <Description("MsgBoxAct_Title_Description")>
    <PropertyOrder(1), Variable(False)>
    Public Property Title() As String = ""

    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("MsgBoxAct_Text_DisplayName")> <Description("MsgBoxAct_Text_Description")>
    <PropertyOrder(2), Variable(False)>
    Public Property Text() As String = ""

    ''' <summary>
    ''' Shadows hides any inherited member named Style.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("MsgBoxAct_Style_DisplayName")> <Description("MsgBoxAct_Style_Description")> <DefaultValue(MsgBoxStyle.Information)>
    <PropertyOrder(3)>
    Public Shadows Property Style() As StyleEnum = StyleEnum.Information

    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("MsgBoxAct_Button_DisplayName")> <Description("MsgBoxAct_Button_Description")> <DefaultValue(MsgBoxStyle.OkOnly)>
    <PropertyOrder(4)>
    Public Shadows Property Button() As ButtonEnum = ButtonEnum.Ok

    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("MsgBoxAct_DefaultButton_DisplayName")> <Description("MsgBoxAct_DefaultButton_Description")> <DefaultValue(MsgBoxStyle.DefaultButton1)>
    <PropertyOrder(5)>
    Public Property DefaultButton() As DefaultButtonEnum = DefaultButtonEnum.DefaultButton1

    <CategoryOrder("MsgBoxAct_Category_Progress", 2)> <DisplayName("MsgBoxAct_Progressbar_DisplayName")> <Description("MsgBoxAct_Progressbar_Description")> <DefaultValue(False)>
    <PropertyOrder(1)>
    Public Property Progressbar() As Boolean = False

    ''' <summary>
    ''' Kept as a string so it can hold a variable reference; the numeric default 0 becomes "0".
    ''' </summary>
    <CategoryOrder("MsgBoxAct_Category_Progress", 2)> <DisplayName("MsgBoxAct_Progress_DisplayName")> <Description("MsgBoxAct_Progress_Description")>
    <PropertyOrder(2), Variable(False)>
    Public Property Progress() As String = 0

    ''' <summary>
    ''' Only affects the custom progress window; a plain MsgBox always shows the text.
    ''' </summary>
    <CategoryOrder("MsgBoxAct_Category_Progress", 2)> <DisplayName("MsgBoxAct_ShowText_DisplayName")> <Description("MsgBoxAct_ShowText_Description")> <DefaultValue(True)>
    <PropertyOrder(3)>
    Public Property ShowText() As Boolean = True

    ''' <summary>
    ''' Name of the variable that gets the button text; left empty, the result is discarded.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 3)> <DisplayName("MsgBoxAct_Result_DisplayName")> <Description("MsgBoxAct_Result_Description")> <DefaultValue("")>
    <PropertyOrder(1), Variable(True)>
    Public Property Result() As String = ""

End Class
