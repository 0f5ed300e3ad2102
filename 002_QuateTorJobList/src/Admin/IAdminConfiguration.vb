Imports DPS.FrameWork.Common
Imports QuateTor.JobList.My.Resources
Imports QuateTor.JobList.Lib

Namespace Admin

#Region "Interfaces"

    ''' <summary>
    ''' Common interface for all configuration objects.
    ''' </summary>
    Public Interface IAdminConfiguration

        ''' <summary>
        ''' Checks the configuration for correctness.
        ''' </summary>
        ''' <returns>True if everything is ok.</returns>
        Function CheckConfiguration() As Boolean

    End Interface

#End Region

End Namespace
