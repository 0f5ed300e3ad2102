' Extracts an archive into a folder through the SevenZip library and its native 7-Zip DLL. Run
' checks the archive and target settings both before and after variable resolution. It loads the
' native library from the folder of this assembly, opens the archive with or without a password,
' and extracts everything into the target path. Any failure during loading or extraction is
' rethrown as one ApplicationException that keeps the original as its inner exception.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.IO
Imports SevenZip
Imports SOLROTIA.FrameWork.Common

<Action("{E63E7886-FB54-4679-9769-0D7A3C16CE57}", Name:="UnzipFile", Title:="UnzipFile_DisplayName", Description:="UnzipFile_Description", Category:="CommonFileSystem_Category", Position:=31, AllowSubAction:=False)>
Public Class UnzipFile
    Implements IAction

    Public Sub New()
        Me.ZipFile = String.Empty
        Me.Password = String.Empty
        Me.Path = String.Empty
    End Sub

    Private _ZipFile As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("UnipFile_ZipFile_DisplayName")>
    <Description("UnzipFile_ZipFile_Description")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property ZipFile() As String
        Get
            Return Me._ZipFile
        End Get
        Set(ByVal value As String)
            Me._ZipFile = value
        End Set
    End Property

    Private _Password As String
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("UnzipFile_Password_DisplayName")>
    <Description("UnzipFile_Password_Description")>
    <PropertyOrder(2)>
    <PasswordPropertyText(True)>
    <Variable(False)>
    Public Overloads Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            Me._Password = value
        End Set
    End Property

    Private _Path As String
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("UnzipFile_Path_DisplayName")>
    <Description("UnzipFile_Path_Description")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Overloads Property Path() As String
        Get
            Return Me._Path
        End Get
        Set(ByVal value As String)
            Me._Path = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Each setting is checked twice, each time with its own message: once as entered, and once
        ' after resolution, since a non-empty reference can still resolve to an empty string.
        If String.IsNullOrEmpty(Me.ZipFile) Then Throw New ApplicationException(My.Resources.Language.UnzipFile_Msg_NoZipFile)
        Dim fileFullName As String = context.PathCompletion(context.Variable.Resolve(Me.ZipFile))
        If String.IsNullOrEmpty(fileFullName) Then Throw New ApplicationException(My.Resources.Language.UnzipFile_Msg_NoResolvedZipFile)

        If String.IsNullOrEmpty(Me.Path) Then Throw New ApplicationException(My.Resources.Language.UnzipFile_Msg_NoPath)
        Dim extractPath As String = context.PathCompletion(context.Variable.Resolve(Me.Path))
        If String.IsNullOrEmpty(extractPath) Then Throw New ApplicationException(My.Resources.Language.UnzipFile_Msg_NoResolvedPath)

        ' An empty resolved password selects the extractor constructor that takes no password
        ' below.
        Dim zipPassword = context.Variable.Resolve(Me.Password)

        Try

            ' EscapedCodeBase is a URI, so it goes through Uri.LocalPath to become a file path.
            ' The native library must sit beside this assembly and is registered before any
            ' extractor is created.
            Dim libFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.EscapedCodeBase).LocalPath), "7z64.dll")
            SevenZipBase.SetLibraryPath(libFile)
            Dim fil As SevenZipExtractor
            If (String.IsNullOrEmpty(zipPassword)) Then
                fil = New SevenZipExtractor(fileFullName)
            Else
                fil = New SevenZipExtractor(fileFullName, zipPassword)
            End If

            ' The inner Finally disposes the extractor whether extraction succeeds or throws,
            ' before the outer Catch wraps the error.
            Try
                fil.ExtractArchive(extractPath)
            Finally
                fil.Dispose()
            End Try

        Catch ex As Exception
            ' Validation errors above are thrown outside the Try, so they reach the caller
            ' unwrapped.
            Throw New ApplicationException(String.Format(My.Resources.Language.UnzipFile_Msg_ErrorUnzip), ex)
        End Try
    End Sub
End Class
