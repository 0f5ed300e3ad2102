' Runs the configured sub-actions once per element of a list held in a run variable, writing each
' element into an item variable before every pass. Run checks the names and looks the list up
' through context.Variable. It counts the list by late binding and splits the action's progress
' share evenly across the elements. An optional counter variable is reset to 0 and raised by one
' per element. Cancellation is checked before and after each sub-job run and ends the loop without
' an error.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<[Action]("{67AFFEBA-22BB-4D7B-936D-ECCE76C3DB9E}", Name:="ForEachList", Title:=NameOf(My.Resources.Language.ForEachList_Title), Description:=NameOf(My.Resources.Language.ForEachList_Description), Category:=NameOf(My.Resources.Language.Global_Category_Commands), Position:=7, AllowSubAction:=True)>
Public Class ForEachList
    Implements IAction

    ''' <summary>
    ''' Name of the run variable whose value is enumerated; that value must expose a count member
    ''' and be enumerable.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.ForEachList_List_DisplayName))>
    <Description(NameOf(My.Resources.Language.ForEachList_List_Description))>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Liste As String = ""

    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.ForEachList_Variable_DisplayName))>
    <Description(NameOf(My.Resources.Language.ForEachList_Variable_Description))>
    <PropertyOrder(2)>
    <Required()>
    <Variable(True)>
    Public Property Variable As String = ""

    ''' <summary>
    ''' Optional; when left empty, no counter is written or logged.
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.ForEachList_Counter_DisplayName))>
    <Description(NameOf(My.Resources.Language.ForEachList_Counter_Description))>
    <PropertyOrder(3)>
    <Variable(True)>
    Public Property StepVariable As String = ""

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim index As Integer = 0
        Dim proValue As Double
        Dim i As Integer

        If Liste Is Nothing OrElse Liste.Length = 0 Then
            Throw New System.ApplicationException(My.Resources.Language.ForEachList_Msg_ListNameWasNotSubmitted)
        End If

        If Variable Is Nothing OrElse Variable.Length = 0 Then
            Throw New System.ApplicationException(My.Resources.Language.ForEachList_Msg_VariableWasNotSubmitted)
        End If

        'Get SourceList
        Dim SourceList As Object = context.Variable.Get(Liste)

        If SourceList Is Nothing Then
            Throw New System.ApplicationException(String.Format(My.Resources.Language.ForEachList_Msg_ListNotFilled, Liste))
        Else
            Try
                ' The count is late-bound, so any object without a usable count member lands in
                ' the catch and is reported as not containing a list.
                i = SourceList.count
                'Progress Value
                proValue = options.StepPercent / i
            Catch ex As System.Exception
                Throw New System.ApplicationException(String.Format(My.Resources.Language.ForEachList_Msg_ListDoesntIncludeList, Liste))
            End Try
        End If

        ' In VB, comparing with String.Empty also treats Nothing as empty, so a missing counter
        ' name skips counting.
        If StepVariable <> String.Empty Then
            'Zähler initialisieren
            context.Variable.Set(StepVariable, "0")
        End If

        For Each item As Object In SourceList
            If StepVariable <> String.Empty Then
                'Counter Value
                Dim counterValue As Object = context.Variable.Get(StepVariable)
                ' The counter is read back from the variable rather than kept locally, so a
                ' sub-action that changes it affects the next value; a missing or non-numeric
                ' value restarts at 0 and becomes 1.
                Dim Step_Counter As Int32 = 0
                If counterValue IsNot Nothing AndAlso IsNumeric(counterValue) Then
                    Step_Counter = CInt(counterValue)
                End If
                'Step counter
                Step_Counter = Step_Counter + 1
                context.Variable.Set(StepVariable, Step_Counter.ToString())
                context.Log(IRunContext.LogLevel.Information, String.Format("{0}: {1} = {2}", My.Resources.Language.ForEachList_Title, StepVariable, Step_Counter.ToString()))
            End If

            'Cancel on next step
            If context.Runner.CancellationPending Then
                ' Cancellation ends the loop with a plain return, not an exception, leaving the
                ' variables at their last values.
                Return
            End If

            'Set Progress
            context.Runner.ReportProgress(options.StepStart + index * proValue, String.Format("For ({0}/{1}): {2}", (index + 1).ToString(), SourceList.count.ToString(), item?.ToString()))

            ' Set Variable
            context.Variable.Set(Variable, item)
            context.Log(IRunContext.LogLevel.Information, String.Format("{0}: {1} = {2}", My.Resources.Language.ForEachList_Title, Variable, item?.ToString()))

            'Run Subactions
            options.SubJob.StepStart = options.StepStart + (index * proValue)
            ' Each element gets an equal slice: with StepStart 20, StepPercent 30 and 3 elements,
            ' proValue is 10 and the sub-jobs cover 20–30, 30–40 and 40–50.
            options.SubJob.StepPercent = proValue
            options.SubJob.Run()

            'increase For each-Index
            index += 1

            'Cancel on next step
            If context.Runner.CancellationPending Then
                Return
            End If

            'Set Progress
            context.Runner.ReportProgress(options.StepStart + index * proValue, "Next")
        Next
    End Sub

End Class
