''' <summary>
''' The contract for an action run with a context and per-run options.
''' </summary>
Public Interface IAction
    Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions)
End Interface
