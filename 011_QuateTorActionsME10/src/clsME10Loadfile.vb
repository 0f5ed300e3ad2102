' One action loads a file into ME10 over DDE. Run checks the connection name, gets the DdeClient
' from ME10Connection.Get, resolves the Timeout and FilePath texts through context.Variable, and
' sends a single LOAD command. Any failure, including the two guard checks, is rethrown as an
' ApplicationException that keeps only the message.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{8216094D-D5DF-41A5-A77F-A7092FF2EF67}", Name:="ME10_Loadfile", Title:="ME10_LOADFILE_TITLE", Description:="ME10_LOADFILE_DESCRITPION", Category:="ME10_LOADFILE_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsME10Loadfile : Implements IAction

    Private _ME10 As String = "ME10"
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("ME10_CONNECTION"), Description("ME10_CONNECTION_DESCRIPTION")>
    <PropertyOrder(0)>
    <DefaultValue("ME10")>
    <Required()>
    <Variable(True)>
    Public Property ME10 As String
        Get
            Return Me._ME10
        End Get
        Set(value As String)
            Me._ME10 = value
        End Set
    End Property

    ''' <summary>
    ''' _FilePath starts empty. Run resolves it and places the result in quotes in the LOAD command.
    ''' </summary>
    Private _FilePath As String = ""
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("ME10_FILEPATH"), Description("ME10_FILEPATH_DESCRIPTION")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(False)>
    Public Property FilePath As String
        Get
            Return Me._FilePath
        End Get
        Set(value As String)
            Me._FilePath = value
        End Set
    End Property

    Private _Timeout As String = "60000"
    <CategoryOrder("GLOBAL_CATEGORY_INPUT", 1)>
    <DisplayName("ME10_TIMEOUT"), Description("ME10_TIMEOUT_DESCRIPTION")>
    <PropertyOrder(0)>
    <Required()>
    <Variable(False)>
    Public Property Timeout() As String
        Get
            Return Me._Timeout
        End Get
        Set(ByVal value As String)
            Me._Timeout = value
        End Set
    End Property

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Try
            If Me.ME10 Is Nothing OrElse Me.ME10.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_MISSING)
            End If
            Dim pServer As NDde.Client.DdeClient = ME10Connection.Get(context, Me.ME10)
            If pServer Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_ME10_OBJECT_ERROR)
            End If

            ' A non-numeric resolved timeout throws here. Values beyond Integer.MaxValue fit in
            ' Long and fail later, at the narrowing CType.
            Dim intTimeout As Long = CType(context.Variable.Resolve(Me.Timeout), Long)
            Dim pFilePath As String = String.Empty

            pFilePath = context.Variable.Resolve(Me.FilePath)
            ' This is a single Execute with no END afterwards. The resolved path goes between
            ' single quotes, so C:\d\part is sent as LOAD 'C:\d\part'.
            pServer.Execute("LOAD '" & pFilePath & "'", CType(intTimeout, Integer))

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
