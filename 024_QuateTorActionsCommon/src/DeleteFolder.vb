' Deletes a directory and everything beneath it, at a path that may contain variables. The context
' resolves the path, the result is logged, and the directory is removed recursively. A missing
' path is rejected up front, and any later failure is rethrown as an ApplicationException with
' only the original message.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Interfaces.Action(DeleteFolder.IdAction, Name:="DeleteFolder", Title:="DeleteFolder_Title", Description:="DeleteFolder_Description", Category:="CommonFileSystem_Category", Position:=11, AllowSubAction:=False)>
Public Class DeleteFolder
    Implements Interfaces.IAction

#Region "Constants"
    Public Const IdAction As String = "{844B047E-248E-4503-BCC5-D779FC04A821}"
#End Region

#Region "Properties"

    Private _Path As String
    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FileSystem_Directory_DisplayName")>
    <Description("DeleteFolder_Directory_Description")>
    <Interfaces.PropertyOrder(1)>
    <Interfaces.Variable(False)>
    <Interfaces.Required()>
    Public Property Path As String
        Get
            Return Me._Path
        End Get
        Set(value As String)
            Me._Path = value
        End Set
    End Property

#End Region

#Region "IAction Members"

    Public Sub Run(context As Interfaces.IRunContext, options As Interfaces.IRunOptions) Implements Interfaces.IAction.Run
        If (Me.Path Is Nothing OrElse Me.Path.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.FileSystem_Msg_DirectoryWasNotSubmitted)
        End If
        Try
            Dim Path_Resolve As String = context.Variable.Resolve(Me.Path)
            context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1}", My.Resources.Language.DeleteFolder_Title, Path_Resolve))
            ' Passing True removes all files and subdirectories too. Without it, a non-empty
            ' directory would throw. A directory that does not exist raises an error, which is
            ' rewrapped below.
            System.IO.Directory.Delete(Path_Resolve, True)
        Catch ex As Exception
            ' The original exception type is not kept; only its message is passed on.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

#End Region
End Class
