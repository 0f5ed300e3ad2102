' Creates a directory whose configured path may contain variables. The context resolves the path
' first, then the result is logged and created. A missing path is rejected before any resolving.
' Any failure after that is rethrown as an ApplicationException that carries only the original
' message.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Interfaces.Action(CreateFolder.IdAction, Name:="CreateFolder", Title:="CreateFolder_Title", Description:="CreateFolder_Description", Category:="CommonFileSystem_Category", Position:=10, AllowSubAction:=False)>
Public Class CreateFolder
    Implements Interfaces.IAction

#Region "Constants"
    Public Const IdAction As String = "{1F75CA77-8287-4CC8-BC20-B2457C7D26D0}"
#End Region

#Region "Properties"

    Private _Path As String
    <Interfaces.CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FileSystem_Directory_DisplayName")>
    <Description("CreateFolder_Directory_Description")>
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
        ' This check runs outside the Try, so its message reaches the caller as is. A path that
        ' resolves to an empty string is not caught here.
        If (Me.Path Is Nothing OrElse Me.Path.Length = 0) Then
            Throw New ApplicationException(My.Resources.Language.FileSystem_Msg_DirectoryWasNotSubmitted)
        End If
        Try
            Dim path_resolve As String = context.Variable.Resolve(Me.Path)
            context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1}", My.Resources.Language.CreateFolder_Title, path_resolve))
            ' CreateDirectory also creates any missing parent directories. It does nothing when
            ' the directory already exists, so running the action again is harmless.
            System.IO.Directory.CreateDirectory(path_resolve)
        Catch ex As Exception
            ' The caller sees only the message text; the original exception is not attached as an
            ' inner exception.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

#End Region
End Class
