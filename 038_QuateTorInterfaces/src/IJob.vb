''' <summary>
''' A job contract with a parameterless Run and two settable Double step values.
''' </summary>
Public Interface IJob

    Property StepStart As Double
    Property StepPercent As Double

    Sub Run()

End Interface
