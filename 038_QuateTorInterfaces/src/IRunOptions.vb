''' <summary>
''' Read-only options given to IAction.Run: identifiers, an IJob and two step values.
''' </summary>
Public Interface IRunOptions

    ReadOnly Property Id As String
    ReadOnly Property Parent As String
    ReadOnly Property SubJob As IJob

    ReadOnly Property StepStart As Double
    ReadOnly Property StepPercent As Double

End Interface
