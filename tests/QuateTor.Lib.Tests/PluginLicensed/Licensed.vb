Imports QuateTor.Interfaces

<Assembly: License(LicenseEnum.SingleComputer)>

''' <summary>
''' The assembly's License attribute makes the catalogue refuse this action, so LICENSED is never
''' set by a run.
''' </summary>
<Action("{0E5D1C2A-7B11-4C55-9A57-3C1D2E4F5A04}", Name:="Licensed", Title:="Licensed", Category:="<3>Test")>
Public Class Licensed
    Implements IAction
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        context.Variable.Set("LICENSED", True)
    End Sub
End Class
