' Runs the nested sub-job Count times while a counter goes from Start to Start+Count-1. Start and
' Count are strings: they are resolved through the context's variables and then converted to
' Int64. The loop's share of overall progress is split evenly across the iterations. Each sub-job
' run receives its own slice of that share, and the loop stops early when cancellation is pending.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Interfaces.Action(ForLoop.IdAction, Name:="Schleife", Title:="ForLoop_Title", Description:="ForLoop_Description", Category:="Global_Category_Commands", Position:=6, AllowSubAction:=True)>
Public Class ForLoop
    Implements Interfaces.IAction

#Region "Constants"

    Public Const IdAction As String = "{E68FBB0C-48F4-4C01-96BD-E47468CD6EBF}"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Kept as a string so it can hold a variable reference that is resolved at run time.
    ''' </summary>
    Private _Start As String = "1"
    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ForLoop_Start_DisplayName")>
    <Description("ForLoop_Start_Description")>
    <DefaultValue("1")>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Variable(False)>
    <Interfaces.Required()>
    Public Property Start As String
        Get
            Return Me._Start
        End Get
        Set(value As String)
            Me._Start = value
        End Set
    End Property

    Private _Count As String = "1"
    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ForLoop_Count_DisplayName")>
    <Description("ForLoop_Count_Description")>
    <Interfaces.PropertyOrder(2)>
    <Interfaces.Variable(False)>
    <Interfaces.Required()>
    Public Property Count As String
        Get
            Return Me._Count
        End Get
        Set(value As String)
            Me._Count = value
        End Set
    End Property

    ''' <summary>
    ''' An empty name means no counter variable is written and nothing is logged per iteration.
    ''' </summary>
    Private _Variable As String = ""
    <Interfaces.CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("ForLoop_Counter_DisplayName")>
    <Description("ForLoop_Counter_Description")>
    <Interfaces.PropertyOrder(3)>
    <Interfaces.Variable(True)>
    Public Property Variable As String
        Get
            Return Me._Variable
        End Get
        Set(value As String)
            Me._Variable = value
        End Set
    End Property

#End Region

#Region "IAction Members"

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        Dim indexstep As New Integer
        indexstep = 0
        Dim stepPercent As Double
        Dim tempCount As String = context.Variable.Resolve(Me.Count)
        Dim countResolve As Long
        Try
            countResolve = System.Convert.ToInt64(tempCount)
        Catch ex As Exception
            ' Text such as "abc" or "2.5" fails the conversion; the error message shows the
            ' resolved text.
            Throw New ApplicationException(String.Format(My.Resources.Language.ForLoop_Msg_ValueOfCountCouldntBeCastToInteger, tempCount))
        End Try
        Dim tempStart As String = context.Variable.Resolve(Me.Start)

        Dim startResolve As Long
        Try
            startResolve = System.Convert.ToInt64(tempStart)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.ForLoop_Msg_ValueOfStartCouldntBeCastToInteger, tempStart))
        End Try

        Try
            ' Each iteration gets an equal slice. For example, StepPercent 50 and Count 4 give
            ' 12.5 each.
            stepPercent = options.StepPercent / countResolve
        Catch ex As Exception
            Throw New ApplicationException("")
        End Try

        ' For example, Start 3 and Count 4 run idx 3, 4, 5 and 6. A Count of 0 or less puts the
        ' upper bound below Start, so the body never runs.
        For idx As Long = startResolve To startResolve + countResolve - 1
            If Not Me.Variable = String.Empty Then
                context.Variable.[Set](Me.Variable, idx)
                context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", My.Resources.Language.ForLoop_Title, Me.Variable, idx.ToString()))
            End If
            If context.Runner.CancellationPending Then Exit For
            ' indexstep counts from 0, independent of Start, so progress does not depend on the
            ' counter's values. With StepStart 10 and a 12.5 slice, the second pass reports
            ' CInt(22.5) = 22 and "For (2/4): ".
            context.Runner.ReportProgress(CInt(options.StepStart + indexstep * stepPercent), "For (" + (indexstep + 1).ToString() + "/" + countResolve.ToString() + "): ")
            ' These values must be set before Run so the sub-job's own progress stays inside this
            ' iteration's slice.
            options.SubJob.StepStart = options.StepStart + indexstep * stepPercent
            options.SubJob.StepPercent = stepPercent
            options.SubJob.Run()
            ' The increment comes before the "Next" report, so that report marks the end of the
            ' slice. For the second pass this is 10 + 2*12.5 = 35.
            indexstep += 1

            If context.Runner.CancellationPending Then Exit For
            context.Runner.ReportProgress(CInt(options.StepStart + indexstep * stepPercent), "Next")
        Next

    End Sub

#End Region
End Class
