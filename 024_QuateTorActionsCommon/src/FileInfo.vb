' Reports properties of one file through run variables. Run resolves FilePath and checks whether
' the file exists. It then writes only the outputs whose variable name is filled in: existence,
' folder, name without extension, extension and size. Folder, name and extension come from the
' path text alone, so they are set even when the file does not exist.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Interfaces.ActionAttribute
Imports QuateTor.Interfaces.VariableAttribute
Imports QuateTor.Interfaces.PropertyOrderAttribute
Imports QuateTor.Interfaces.RequiredAttribute

Imports System.IO


''' <summary>
''' In den Properties können verschiedene Eigenschaft einer Datei ermittelt werden.
''' </summary>
<Action("{503CE290-D452-4B3D-953F-B32AEB4F7429}", Name:="FileInfo",
        Title:="FileInfo_Title",
        Description:="FileInfo_Description",
        Category:="CommonFileSystem_Category",
        UseTimeout:=False,
        Position:=3)>
Public Class FileInfo
    Implements IAction

    ''' <summary>
    ''' Input path; it may contain variable references, which Run resolves.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)> <DisplayName("FileInfo_FilePath_DisplayName")> <Description("FileInfo_FilePath_Description")>
    <PropertyOrder(1), Variable(False), Required()>
    Public Property FilePath() As String = String.Empty

    ''' <summary>
    ''' Each output property holds the name of a target variable; an empty name skips that output.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)> <DisplayName("FileInfo_FileExists_DisplayName")> <Description("FileInfo_FileExists_Description")>
    <PropertyOrder(1), Variable(True)>
    Public Property FileExists() As String = String.Empty

    <CategoryOrder("Global_Category_Output", 2)> <DisplayName("FileInfo_FolderPath_DisplayName")> <Description("FileInfo_FolderPath_Description")>
    <PropertyOrder(2), Variable(True)>
    Public Property FolderPath() As String = String.Empty

    <CategoryOrder("Global_Category_Output", 2)> <DisplayName("FileInfo_Name_DisplayName")> <Description("FileInfo_Name_Description")>
    <PropertyOrder(3), Variable(True)>
    Public Property Name() As String = String.Empty

    <CategoryOrder("Global_Category_Output", 2)> <DisplayName("FileInfo_Extension_DisplayName")> <Description("FileInfo_Extension_Description")>
    <PropertyOrder(4), Variable(True)>
    Public Property Extension() As String = String.Empty

    <CategoryOrder("Global_Category_Output", 2)> <DisplayName("FileInfo_Size_DisplayName")> <Description("FileInfo_Size_Description")>
    <PropertyOrder(5), Variable(True)>
    Public Property Size() As String = String.Empty

    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        If String.IsNullOrEmpty(Me.FilePath) Then
            Throw New ApplicationException(My.Resources.Language.FileInfo_Msg_NoPath)
        End If

        ' Only the unresolved text is checked for emptiness; an empty resolved path makes
        ' File.Exists return False.
        Dim fullPath As String = context.Variable.Resolve(Me.FilePath)

        Dim exists As Boolean = File.Exists(fullPath)

        If Not String.IsNullOrEmpty(Me.FileExists) Then
            context.Variable.Set(Me.FileExists, exists)
        End If

        If Not String.IsNullOrEmpty(Me.FolderPath) Then
            Dim folder As String = String.Empty
            If Not String.IsNullOrEmpty(fullPath) Then
                ' GetDirectoryName returns Nothing for a root such as "C:\", so GetPathRoot is
                ' used instead. Example: "C:\data\a.txt" gives "C:\data", and "C:\" gives "C:\".
                folder = If(System.IO.Path.GetDirectoryName(fullPath), System.IO.Path.GetPathRoot(fullPath))
            End If
            ' The folder always ends with a backslash, so "C:\data" becomes "C:\data\", while
            ' "C:\" stays as it is.
            If Not String.IsNullOrEmpty(folder) AndAlso Not folder.EndsWith("\") Then
                folder &= "\"
            End If

            context.Variable.Set(Me.FolderPath, folder)
        End If

        If Not String.IsNullOrEmpty(Me.Name) Then
            ' Only the last extension is removed: "C:\data\report.v2.xlsx" gives "report.v2".
            Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(fullPath)
            context.Variable.Set(Me.Name, filename)
        End If

        If Not String.IsNullOrEmpty(Me.Extension) Then
            ' The extension includes the dot, e.g. ".xlsx". It is an empty string when the name
            ' has no extension.
            Dim ext As String = System.IO.Path.GetExtension(fullPath)
            context.Variable.Set(Me.Extension, ext)
        End If

        If Not String.IsNullOrEmpty(Me.Size) Then
            ' The size in bytes is written only for an existing file; otherwise the target
            ' variable keeps its previous value.
            If exists Then
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fullPath)
                context.Variable.Set(Me.Size, fi.Length)
            End If
        End If
    End Sub
End Class
