''' <summary>
''' Carries the run-control state: whether stop, pause and single step are enabled, plus a progress
''' value and its visibility. The constructor stores the visibility through CInt, so True becomes -1
''' and False becomes 0.
''' </summary>
Public Class RunStateEventArgs
        Inherits System.EventArgs


        Friend Sub New(stopEnable As Boolean, progressVisible As Boolean, progress As Integer, pauseEnable As Boolean, singleStepEnable As Boolean)
            Me.StopEnable = stopEnable
            Me.Progress = progress
            Me.ProgressVisible = CInt(progressVisible)
            Me.PauseEnable = pauseEnable
            Me.SingleStepEnable = singleStepEnable
        End Sub

        Public Property PauseEnable() As Boolean
        Public Property SingleStepEnable() As Boolean
        Public Property StopEnable() As Boolean
        Public Property Progress() As Integer
        Public Property ProgressVisible() As Integer

    End Class
