' Groups nested actions: the action allows sub-actions, and running it simply runs its sub-job
' once. It does no logging and no progress reporting of its own.
Imports QuateTor.Interfaces

<Interfaces.Action(Folder.IdAction, Name:="Folder", Title:="Folder_Title", Description:="Folder_Description", Category:="Global_Category_Commands", Position:=1, AllowSubAction:=True)>
Public Class Folder
    Implements Interfaces.IAction

#Region "Constants"
    Public Const IdAction As String = "{C67F2DB9-B4FD-4E5B-99F8-8B552531A80D}"

#End Region

#Region "IAction Members"

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        options.SubJob.Run()
    End Sub

#End Region

End Class
