Imports QuateTor.Interfaces

Namespace QuateTor
    ''' <summary>
    ''' What RunJob hands to one action: its item id, its parent and its share of the progress.
    ''' SubJob is the job of its child items (AllowSubAction), else Nothing.
    ''' </summary>
    Public Class RunOptions
        Implements IRunOptions

        Public Sub New(subJob As Job, id As String, parent As String, stepStart As Double, stepPercent As Double)
            _SubJob = subJob
            _Id = id
            _Parent = parent
            _StepStart = stepStart
            _StepPercent = stepPercent
        End Sub

        Public ReadOnly Property Id As String Implements IRunOptions.Id
        Public ReadOnly Property Parent As String Implements IRunOptions.Parent
        Public ReadOnly Property SubJob As IJob Implements IRunOptions.SubJob
        Public ReadOnly Property StepStart As Double Implements IRunOptions.StepStart
        Public ReadOnly Property StepPercent As Double Implements IRunOptions.StepPercent
    End Class
End Namespace
