Imports System.ComponentModel
Imports System.IO
Imports QuateTor.Interfaces
Imports SevenZip

<ActionAttribute("{91FA7925-81F3-4D13-911F-3C5596B40497}", Name:="ZipFiles", Category:="CommonFileSystem_Category",
                 Title:="ZipFiles_DisplayName", Description:="ZipFiles_Description",
                 Position:=30, AllowSubAction:=False)>
Public Class ZipFiles
    Implements IAction

    ''' <summary>
    ''' Values reach SevenZipCompressor.ArchiveFormat through their underlying numbers in Compress,
    ''' so reordering these members changes what the library receives.
    ''' </summary>
    Public Enum ArchiveFormat
        <System.ComponentModel.Description("ZipFiles_SevenZipExtension_DisplayName")>
        SevenZip

        <System.ComponentModel.Description("ZipFiles_ZipExtension_DisplayName")>
        Zip

        <System.ComponentModel.Description("ZipFiles_GZipExtension_DisplayName")>
        GZip
    End Enum

    ''' <summary>
    ''' Also passed by number to SevenZipCompressor.CompressionLevel in Compress, so member order
    ''' matters here too.
    ''' </summary>
    Public Enum CompressionLevel
        <System.ComponentModel.Description("ZipFiles_LevelNone_DisplayName")>
        None

        <System.ComponentModel.Description("ZipFiles_LevelFast_DisplayName")>
        Fast

        <System.ComponentModel.Description("ZipFiles_LevelLow_DisplayName")>
        Low

        <System.ComponentModel.Description("ZipFiles_LevelNormal_DisplayName")>
        Normal

        <System.ComponentModel.Description("ZipFiles_LevelHigh_DisplayName")>
        High

        <System.ComponentModel.Description("ZipFiles_LevelUltra_DisplayName")>
        Ultra
    End Enum

    ''' <summary>
    ''' Either a comma-separated list of file or folder paths or one %name% variable holding a
    ''' collection of paths; see Run.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrder(1)>
    <DisplayName("ZipFiles_FilePaths_DisplayName")>
    <Description("ZipFiles_FilePaths_Description")>
    <VariableAttribute(False)>
    <Required()>
    Public Property FilePaths As String = ""

    <CategoryOrder("Global_Category_Input", 1)>
    <PropertyOrder(2)>
    <DisplayName("ZipFiles_Password_DisplayName")>
    <Description("ZipFiles_Password_Description")>
    <PasswordPropertyText(True)>
    <VariableAttribute(False)>
    Public Property Password As String = ""

    ''' <summary>
    ''' DefaultValue(1) is the second member, Zip, matching the initializer; for Level below, 1 is
    ''' Fast.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", 2)>
    <PropertyOrder(1)>
    <DisplayName("ZipFiles_ArchiveFormat_DisplayName")>
    <Description("ZipFiles_ArchiveFormat_Description")>
    <DefaultValue(1)>
    Public Property Format As ArchiveFormat = ArchiveFormat.Zip

    <CategoryOrder("Global_Category_Options", 2)>
    <PropertyOrder(2)>
    <DisplayName("ZipFiles_CompressionLevel_DisplayName")>
    <Description("ZipFiles_CompressionLevel_Description")>
    <DefaultValue(1)>
    Public Property Level As CompressionLevel = CompressionLevel.Fast

    <CategoryOrder("Global_Category_Output", 3)>
    <PropertyOrder(1)>
    <DisplayName("ZipFiles_ZipFile_DisplayName")>
    <Description("ZipFiles_ZipFile_Description")>
    <VariableAttribute(False)>
    <Required()>
    Public Property ZipFile As String = ""

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If FilePaths Is Nothing OrElse FilePaths.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.ZipFiles_Msg_NoFiles)
        End If

        If ZipFile Is Nothing OrElse ZipFile.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.ZipFiles_Msg_NoZipFile)
        End If

        ' Exactly two percent signs, at both ends, mean a whole variable reference, read as the
        ' raw object so a list survives: "%files%" loses two characters to Replace and matches;
        ' anything else is resolved to text.
        Dim filePathsVar As Object = If(FilePaths.StartsWith("%") AndAlso FilePaths.EndsWith("%") AndAlso FilePaths.Replace("%", "").Length = FilePaths.Length - 2, context.Variable.[Get](FilePaths), context.Variable.Resolve(FilePaths))
        Dim zipFilePath As String = context.PathCompletion(context.Variable.Resolve(ZipFile))
        Dim filePassword = context.Variable.Resolve(Password)
        Dim compressionMethod = SevenZip.CompressionMethod.Copy

        ' The extension is appended unless it already matches: "out" becomes "out.zip" for Zip,
        ' and "data.tar" becomes "data.tar.gz" for GZip.
        Select Case Format
            Case ArchiveFormat.SevenZip
                compressionMethod = SevenZip.CompressionMethod.Lzma
                If Path.GetExtension(zipFilePath) <> ".7z" Then zipFilePath += ".7z"

            Case ArchiveFormat.Zip
                compressionMethod = SevenZip.CompressionMethod.Deflate
                If Path.GetExtension(zipFilePath) <> ".zip" Then zipFilePath += ".zip"

            Case ArchiveFormat.GZip
                compressionMethod = SevenZip.CompressionMethod.Default
                If Path.GetExtension(zipFilePath) <> ".gz" Then zipFilePath += ".gz"

        End Select

        ' create dictionary with file list
        Dim filesDictionary = New Dictionary(Of String, String)()

        If TypeOf (filePathsVar) Is String Then
            ' add one file to dictionary
            Dim filePathList = Split(CStr(filePathsVar), ",")

            ' Blank entries, for example from a trailing comma in "a.txt,", are skipped;
            ' GetAttributes throws for any listed path that does not exist.
            If filePathList.Count > 0 Then
                For Each filePath As String In filePathList
                    If Not String.IsNullOrWhiteSpace(filePath) Then
                        If (File.GetAttributes(filePath) And FileAttributes.Directory) <> FileAttributes.Directory Then
                            ' is a file
                            filesDictionary.Add(Path.GetFileName(filePath), filePath)
                        Else
                            ' is a directory
                            AddFilesFromDirectoryToDictionary(filesDictionary, filePath)
                        End If
                    End If
                Next
            End If
        ElseIf TypeOf (filePathsVar) Is System.Collections.IEnumerable Then
            ' add many file to dictionary
            For Each filePath In CType(filePathsVar, System.Collections.IEnumerable)
                ' Unlike the text branch, items are not checked for blanks, so an empty entry
                ' reaches GetAttributes.
                If (File.GetAttributes(filePath) And FileAttributes.Directory) <> FileAttributes.Directory Then
                    ' is a files
                    filesDictionary.Add(Path.GetFileName(filePath), filePath)
                Else
                    ' is a directory
                    AddFilesFromDirectoryToDictionary(filesDictionary, filePath)
                End If
            Next
        End If

        Compress(zipFilePath, filesDictionary, Format, Level, compressionMethod, filePassword)
    End Sub

    ''' <summary>
    ''' A file's archive name is its path relative to the folder's parent, so the folder's own name
    ''' is kept: C:\data\docs\a\b.txt under C:\data\docs becomes docs\a\b.txt.
    ''' </summary>
    Private Sub AddFilesFromDirectoryToDictionary(filesDictionary As Dictionary(Of String, String), pathToDirectory As String)
        Dim pathDirInfo = New DirectoryInfo(pathToDirectory)

        For Each fileInfo In pathDirInfo.GetFiles("*.*", SearchOption.AllDirectories)
            ' Dictionary.Add throws on a repeated name, so two inputs with the same file name, or
            ' a folder listed twice, fail the whole run.
            filesDictionary.Add(fileInfo.FullName.Replace(pathDirInfo.Parent.FullName + Path.DirectorySeparatorChar, ""), fileInfo.FullName)
        Next
    End Sub

    Private Function Compress(zipfilename As String, dictionary As Dictionary(Of String, String), archiveFormat As ArchiveFormat, compressionLevel As CompressionLevel, compressionMethod As SevenZip.CompressionMethod, Optional password As String = "") As String
        ' The native 7z64.dll is looked up in the folder of this assembly, so it must ship beside
        ' the DLL.
        Dim dllPath As String = Path.Combine(Path.GetDirectoryName(New Uri(Reflection.Assembly.GetExecutingAssembly().EscapedCodeBase).LocalPath), "7z64.dll")
        SevenZipBase.SetLibraryPath(dllPath)

        Dim compressor As SevenZipCompressor = New SevenZipCompressor() With {
            .ArchiveFormat = archiveFormat,
            .CompressionLevel = compressionLevel,
            .CompressionMethod = compressionMethod,
            .CompressionMode = SevenZip.CompressionMode.Create,
            .FastCompression = True
        }

        ' Any compression or access failure is rethrown as ApplicationException with only the
        ' original message kept.
        Try

            ' An empty password writes an unencrypted archive; the resolved variable text decides
            ' which overload runs.
            If String.IsNullOrEmpty(password) Then
                compressor.CompressFileDictionary(dictionary, zipfilename)
            Else
                compressor.CompressFileDictionary(dictionary, zipfilename, password)
            End If

            ' set access to the zip file
            SetFileAccess(zipfilename)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try

        ' Run ignores the returned path, which already carries any extension appended there.
        Return zipfilename
    End Function

    ''' <summary>
    ''' Adds a full-control allow rule for the current Windows user to the archive's existing access
    ''' rules, leaving the other rules in place.
    ''' </summary>
    Private Sub SetFileAccess(file As String)
        ' Access rules exist on Windows only.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return
        Dim fileInfo As New IO.FileInfo(file)

        Dim fileSecurity = fileInfo.GetAccessControl
        Dim sid As System.Security.Principal.SecurityIdentifier = System.Security.Principal.WindowsIdentity.GetCurrent().User
        fileSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(sid, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow))
        fileInfo.SetAccessControl(fileSecurity)
    End Sub

End Class
