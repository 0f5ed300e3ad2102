' Polls the CPU usage of the process instance "ME10F" until it reads zero, so a workflow can wait
' for that process to go idle. Run resolves the minimum and maximum waits through the run
' context's variables. It then samples a process performance counter every 100 ms. It stops once
' the minimum has passed and a sample reads zero, or once the maximum is exceeded. The elapsed
' milliseconds go to the variable named by WAITTIME in either case.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<QuateTor.Interfaces.ActionAttribute("{DB2255FA-BD7A-4CC5-80BA-9BAE22B604B9}", Name:="ME10_WaitForME10Done", Title:="ME10_ZEROCPU_TITLE", Description:="ME10_ZEROCPU_DESCRITPION", Category:="ME10_ZEROCPU_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clSME10WaitForJobsDone
    Implements QuateTor.Interfaces.IAction

    ''' <summary>
    ''' Ceiling in milliseconds. A value of 0 turns the ceiling off, so the loop waits for a zero
    ''' reading with no limit.
    ''' </summary>
    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_MAXWAIT")>
    <Description("ME10_MAXWAIT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property MaxWait As Long = 10000

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_INPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.First)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_MINWAIT")>
    <Description("ME10_MINWAIT_DESCRIPTION")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(False)>
    Public Property MinWait As Long = 0

    <QuateTor.Interfaces.CategoryOrderAttribute("GLOBAL_CATEGORY_OUTPUT", QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Second)>
    <QuateTor.Interfaces.PropertyOrderAttribute(0)>
    <DisplayName("ME10_DONEWAITTIME")>
    <Description("ME10_DONEWAITTIME_DESCRIPTION")>
    <DefaultValue("")>
    <QuateTor.Interfaces.RequiredAttribute()>
    <QuateTor.Interfaces.VariableAttribute(True)>
    Public Property WAITTIME As String

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Try

            ' Both numbers pass through Resolve as text and are parsed back to Long, so a
            ' non-numeric resolved value fails here.
            Dim minimumWait = CLng(context.Variable.Resolve(CStr(Me.MinWait)))
            Dim maximumWait = CLng(context.Variable.Resolve(CStr(Me.MaxWait)))

            Using cpuCounter = New PerformanceCounter("Process", "% Processor Time", "ME10F", True)
            ' A rate counter's first NextValue returns 0 because it has no earlier sample to
            ' compare with. This priming call keeps that 0 from ending the loop at once.
            cpuCounter.NextValue()

            Dim startTime = Now
            Do
                System.Threading.Thread.Sleep(100)
                ' With MaxWait 10000 the loop exits after about 100 sleeps. Exit Do still falls
                ' through to the Set below, so a timeout records roughly 10000 as well.
                If (Now - startTime).TotalMilliseconds > maximumWait And maximumWait <> 0 Then
                    Exit Do
                End If
            Loop Until (Now - startTime).TotalMilliseconds > minimumWait And cpuCounter.NextValue() = 0

            context.Variable.Set(Me.WAITTIME, (Now - startTime).TotalMilliseconds)
            End Using

        Catch ex As Exception
            ' Rewrapping keeps only the message text, so the original exception type and stack are
            ' not passed on.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
