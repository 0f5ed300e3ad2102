Imports System.ComponentModel
Imports System.Configuration
Imports QuateTor
Imports QuateTor.Interfaces

Namespace QuateTor
Public Class QuateTorConfiguration
    ''' <summary>
    ''' AssemblyHelper finds an assembly's file on disk. It prefers the code base when that is a
    ''' file URI and falls back to Assembly.Location in every other case.
    ''' </summary>
    Private Class AssemblyHelper

        Public Shared Function GetAssemblyPath(ByVal type As Type) As String
            Return GetAssemblyPath(type.Assembly)
        End Function

        Public Shared Function GetAssemblyPath(ByVal assembly As System.Reflection.Assembly) As String

            Dim assemblyPath As String

            Dim escapedCodeBase = assembly.EscapedCodeBase

            ' A file-URI code base is turned back into a local path here; any other scheme falls
            ' through to Location.
            If IsFileUri(escapedCodeBase) Then
                assemblyPath = GetAssemblyPathFromEscapedCodeBase(escapedCodeBase)
            Else
                assemblyPath = assembly.Location
            End If

            Return assemblyPath

        End Function

        Public Shared Function GetAssemblyPathFromEscapedCodeBase(ByVal escapedCodeBase As String) As String
            Dim uri As New Uri(escapedCodeBase)
            Return uri.LocalPath
        End Function

        Public Shared Function GetDirectoryName(assembly As Reflection.Assembly) As String
            Return IO.Path.GetDirectoryName(GetAssemblyPath(assembly))
        End Function

        Private Shared Function IsFileUri(ByVal uriString As String) As Boolean
            ' The string is lowercased before the prefix test so that an upper-case scheme also
            ' matches Uri.UriSchemeFile, which is "file".
            Return uriString.ToLower().StartsWith(Uri.UriSchemeFile)
        End Function
    End Class

    ''' <summary>
    ''' This holds the cached result of BinDirectory. It is worked out on the first read and reused
    ''' after that.
    ''' </summary>
    Private Shared _binDirectory As String
    ''' <summary>
    ''' Directory of the executing assembly
    ''' </summary>
    Public Shared ReadOnly Property BinDirectory() As String
        Get
            If _binDirectory Is Nothing Then
                ' This is the folder that contains the executing assembly, resolved through
                ' AssemblyHelper so that file-URI code bases are unescaped.
                _binDirectory = AssemblyHelper.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly())
            End If
            Return _binDirectory
        End Get
    End Property

    Private Shared _actionAssembliesDirectory As String
    ''' <summary>
    ''' Directory path to action assemblies (directories in this directory are static/singeltonActions and are shared in the session
    ''' scripts can define scriptActions directories for instanced actions this actions can have seperate settings and Runcontext)
    ''' </summary>
    Public Shared ReadOnly Property ActionAssembliesDirectory() As String
        Get
            ' Until SetActionAssembliesDirectory stores a value, the action folder is the bin
            ' folder. Because the test is Is Nothing, setting Nothing makes the next read fall
            ' back to BinDirectory again.
            If _actionAssembliesDirectory Is Nothing Then
                _actionAssembliesDirectory = BinDirectory
            End If

            Return _actionAssembliesDirectory
        End Get
    End Property

    ''' <summary>
    ''' Sets actons assemblies directory from default to path defined in a config file
    ''' </summary>
    ''' <param name="directory">Directory path of the configured path</param>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Shared Sub SetActionAssembliesDirectory(directory As String)
        _actionAssembliesDirectory = directory
    End Sub

    ''' <summary>
    ''' Each *.config file in the Actions folder under CommonApplicationData may give one extra
    ''' action folder through its "Path" appSetting. A missing folder gives an empty list, and a
    ''' file that cannot be read is skipped.
    ''' </summary>
    Public Shared Function AdditionalActionAssembliesDirectory() As List(Of String)
        Dim lReturn As New List(Of String)

        Dim dirpath As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "Actions")
        If IO.Directory.Exists(dirpath) Then
            For Each file As String In IO.Directory.GetFiles(dirpath, "*.config")
                Try
                    Dim config = ConfigurationManager.OpenMappedExeConfiguration(
                        New ExeConfigurationFileMap() With {.ExeConfigFilename = file},
                        ConfigurationUserLevel.None)
                    Dim settings As KeyValueConfigurationCollection = config.AppSettings.Settings
                    ' The key is matched without regard to case, and an empty or missing Path
                    ' value adds nothing.
                    If settings.AllKeys.Contains("Path", StringComparer.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(settings("Path").Value) Then
                        ' Duplicates are compared ignoring case, and the first spelling seen is
                        ' kept. For example, C:\Act and c:\act add only C:\Act, in file
                        ' enumeration order.
                        If Not lReturn.Contains(settings("Path").Value, StringComparer.OrdinalIgnoreCase) Then lReturn.Add(settings("Path").Value)
                    End If
                    settings = Nothing
                Catch ex As Exception

                End Try
            Next
        End If

        Return lReturn
    End Function

    ''' <summary>
    ''' This is the shared ActionList. It is created lazily by the getter.
    ''' </summary>
    Private Shared _actionList As ActionList = Nothing

    Public Shared Property ActionList As ActionList
        Get
            ' Assigning Nothing through the setter makes the next read create a fresh ActionList.
            If _actionList Is Nothing Then
                _actionList = New ActionList()
            End If
            Return _actionList
        End Get
        Set
            _actionList = value
        End Set
    End Property


    ''' <summary>
    ''' Writes the runtime Path of QuateTor.Lib to the shared interop config file
    ''' This allows Analysers at runtime access to Interop to interact with QuateTor during runtime
    ''' </summary>
    ''' <param name="pathQuateTorLib">Optional - If not set, Path of current Assembly, otherwise Path defined will be used to point Rundirectory of QuateTor</param>
    ''' <remarks>
    ''' Config file: %ProgramData%\SOLROTIA Software\QuateTor\QuateTor.Interop.config
    ''' </remarks>
    Public Shared Sub UpdateInteropPath(Optional pathQuateTorLib As String = "")
        Dim configFile As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", "QuateTor.Interop.config")


        'Einstellung speichern
        If String.IsNullOrEmpty(pathQuateTorLib) Then
            ' With no argument, the folder of the executing assembly's Location is written.
            pathQuateTorLib = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        End If

        Try
            Dim interopConfig = ConfigurationManager.OpenMappedExeConfiguration(
                  New ExeConfigurationFileMap() With {.ExeConfigFilename = configFile},
                  ConfigurationUserLevel.None)
            Dim Setting As KeyValueConfigurationCollection = interopConfig.AppSettings.Settings
            ' A count of zero means the file is new or has no appSettings. The file is then
            ' seeded, saved, and only in this branch given the extra access rule.
            If Setting.Count = 0 Then
                Setting.Add("InteropPath", pathQuateTorLib)
                interopConfig.Save()
                SetFileAccess(configFile)
            Else
                ' The file is rewritten only when the key is absent or the stored path differs by
                ' more than case. For example, a stored C:\App and a new c:\app cause no save.
                If Setting("InteropPath") Is Nothing OrElse Not pathQuateTorLib.Equals(Setting("InteropPath").Value, StringComparison.OrdinalIgnoreCase) Then
                    If Setting.AllKeys.Contains("InteropPath", StringComparer.InvariantCultureIgnoreCase) Then
                        Setting("InteropPath").Value = pathQuateTorLib
                    Else
                        Setting.Add("InteropPath", pathQuateTorLib)
                    End If

                    interopConfig.Save()
                End If
            End If

            Setting = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This appends an Allow FullControl rule for the well-known Authenticated Users SID to the
    ''' file's existing ACL, then writes the ACL back.
    ''' </summary>
    Private Shared Sub SetFileAccess(ByVal [file] As String)
        Dim fileInfo = New IO.FileInfo([file])
        Dim rules = fileInfo.GetAccessControl()
        Dim authenticatedUsers = New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.AuthenticatedUserSid, Nothing)

        rules.AddAccessRule(New Security.AccessControl.FileSystemAccessRule(authenticatedUsers, Security.AccessControl.FileSystemRights.FullControl, Security.AccessControl.AccessControlType.Allow))
        fileInfo.SetAccessControl(rules)
    End Sub
End Class
End Namespace
