' Loads the QuateTor.Lib.dll engine assembly at run time and reaches its types only by name,
' through late-bound calls on Object. The shared fields Ass and LibPath hold the loaded assembly
' and its folder for the whole process. Each public engine entry point calls Initialize first
' while Ass is Nothing. Initialize takes the folder from the argument, then from the InteropPath
' setting in a shared configuration file, and, when not quiet, from the user. Once the engine is
' loaded, callers can store the folder in the engine configuration, read its actions, set a logger
' file or check its version, and a separate routine records a program path in a per-program
' settings file.
Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Windows.Forms

Public Class QuateTorLib

    ''' <summary>
    ''' Interner Pfad zu den QuateTor-Dll Dateien
    ''' </summary>
    Friend Shared LibPath As String = ""
    ''' <summary>
    ''' Nothing until Initialize has loaded the engine; every CreateInstance below depends on it.
    ''' </summary>
    Friend Shared Ass As Assembly = Nothing
    ''' <summary>
    ''' Aktualisiert den Pfad zur Bibliothek
    ''' </summary>
    ''' <param name="quiet">Wenn True, dann keine Hinweisfenster anzeigen o.Ä.</param>
    ''' <param name="pathToQuateTorLib">Pfad zur Bibliotheksdatei QuateTor.Lib.dll</param>
    Public Shared Sub SetQuateTorLibPath(quiet As Boolean, pathToQuateTorLib As String)
        ' Any exception, including a missing library in quiet mode, is discarded, so the caller
        ' gets no sign of whether the path was stored.
        Try
            If Ass Is Nothing Then
                Initialize(quiet, pathToQuateTorLib)
            End If

            ' The instance is typed Object, so UpdateInteropPath is resolved by late binding at
            ' run time.
            Dim quateTorConfigurationInstance = Ass.CreateInstance("QuateTor.QuateTorConfiguration")

            Call quateTorConfigurationInstance.UpdateInteropPath(pathToQuateTorLib)
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Function GetActions(quiet As Boolean, pathToQuateTorLib As String) As List(Of Object)
        Try
            If Ass Is Nothing Then
                Initialize(quiet, pathToQuateTorLib)
            End If

            ' Each call creates a new configuration object and reads ActionList.Actions by late
            ' binding; the elements are then copied into a new List(Of Object).
            Dim actions = Ass.CreateInstance("QuateTor.QuateTorConfiguration").ActionList.Actions

            Dim c As New List(Of Object)
            c.AddRange(actions)

            GetActions = c
        Catch ex As Exception
            ' Nothing, not an empty list, tells the caller that loading or reading the engine
            ' failed.
            GetActions = Nothing
        End Try
    End Function

    Public Shared Sub SetLoggerConfigfile(quiet As Boolean, pathToQuateTorLib As String, configFile As String)
        Try
            If Ass Is Nothing Then
                Initialize(quiet, pathToQuateTorLib)
            End If

            ' Same pattern as above: the LogHelper type is created by name and its method is
            ' late-bound.
            Dim logHelper = Ass.CreateInstance("QuateTor.LogHelper")

            Call logHelper.SetLoggerConfigfile(configFile)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records pathToProgramm under the key Path in a file named after programName, inside the
    ''' Actions folder of the common application data directory.
    ''' </summary>
    Public Shared Sub AdditionalActionAssembliesDirectory(programName As String, pathToProgramm As String)
        Dim _appData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim _configPath = IO.Path.Combine(_appData, "SOLROTIA Software", "QuateTor", "Actions", programName & ".config")

        Try
            Dim fileMap = New ExeConfigurationFileMap() With {.ExeConfigFilename = _configPath}
            Dim config = ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None)
            Dim _appSettings = config.AppSettings.Settings

            ' A count of zero means the file is new or has no settings, so Path is added and
            ' saved, and only then is read access granted.
            If _appSettings.Count = 0 Then

                _appSettings.Add("Path", pathToProgramm)
                config.Save()

                Dim accessControl As FileSecurity
                Dim readRule As FileSystemAccessRule
                Dim fileInfo As FileInfo
                Dim securityIdentifier As SecurityIdentifier
                fileInfo = New FileInfo(_configPath)
                accessControl = fileInfo.GetAccessControl()
                ' WorldSid is the well-known Everyone group, which makes the new file readable for
                ' any account on the machine.
                securityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
                readRule = New FileSystemAccessRule(securityIdentifier, FileSystemRights.Read, AccessControlType.Allow)
                Call accessControl.AddAccessRule(readRule)
                fileInfo.SetAccessControl(accessControl)

            ElseIf _appSettings("Path") Is Nothing OrElse Not pathToProgramm.Equals(_appSettings("Path").Value, StringComparison.OrdinalIgnoreCase) Then

                ' Reached when Path is missing or differs ignoring case; for example, stored
                ' "C:\App" and passed "c:\app" cause no write, so the file is saved only on a real
                ' change.
                If _appSettings.AllKeys.Contains("Path", StringComparer.InvariantCultureIgnoreCase) Then
                    _appSettings("Path").Value = pathToProgramm
                Else
                    _appSettings.Add("Path", pathToProgramm)
                End If

                config.Save()

            End If

            _appSettings = Nothing

        Catch ex As Exception
            ' Unlike the engine entry points, this routine passes its errors on to the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prüft, ob eine in der Definitionsdatei quatetor.lib.interop.dll angegebene Version mit der tatsächlichen Version der QuateTor.Lib.dll Dateiversion übereinstimmt
    ''' </summary>
    Public Shared Function CheckRequiredQuateTorLibVersion(Optional pathToQuateTorLib As String = "", Optional ByRef versionRequired As Version = Nothing, Optional ByRef versionQuateTorLib As Version = Nothing) As Boolean
        ' Both ByRef outputs are always reset. versionQuateTorLib stays Nothing if the engine could
        ' not be loaded.
        versionRequired = New Version(2, 0, 1, 7820)
        versionQuateTorLib = Nothing

        Dim versionOk As Boolean
        Try
            ' quiet is True, so a missing library throws inside Initialize instead of opening a
            ' dialog, and the Catch turns that into False.
            If Ass Is Nothing Then
                Call Initialize(True, pathToQuateTorLib)
            End If

            If Ass Is Nothing Then
                Return False
            End If

            versionQuateTorLib = Ass.GetName.Version
            ' The required version or any newer one passes; for example, 2.0.1.7821 gives True and
            ' 2.0.1.7819 gives False.
            versionOk = (versionRequired.CompareTo(versionQuateTorLib) <= 0)

        Catch ex As Exception
            versionOk = False
        End Try

        Return versionOk
    End Function

    ''' <summary>
    ''' JobFile and NewJob do not call Initialize, so they need Ass to be loaded already; both
    ''' return Object.
    ''' </summary>
    Friend Shared Function JobFile()
        Return Ass.CreateInstance("QuateTor.JobFile")
    End Function

    Friend Shared Function NewJob()
        Return Ass.CreateInstance("QuateTor.Job")
    End Function

    Friend Shared Sub Initialize(quiet As Boolean, pathToQuateTorLib As String)
        ' Reloads when nothing is loaded or when a non-empty path differs, case-sensitively, from
        ' LibPath; an empty argument keeps the current folder.
        If Ass Is Nothing OrElse (Not String.IsNullOrEmpty(pathToQuateTorLib) AndAlso Not pathToQuateTorLib.Equals(LibPath)) Then
            Dim updated = False

            If Not String.IsNullOrEmpty(pathToQuateTorLib) Then LibPath = pathToQuateTorLib

            ' An empty folder or one without QuateTor.Lib.dll falls back to the shared settings
            ' file.
            If String.IsNullOrEmpty(LibPath) OrElse Not System.IO.File.Exists(System.IO.Path.Combine(LibPath, "QuateTor.Lib.dll")) Then
                LibPath = GetQuateTorLibPath()

                ' In quiet mode no dialog is shown; the exception names the searched folder when
                ' one is known.
                If quiet Then
                    If String.IsNullOrEmpty(LibPath) OrElse Not System.IO.File.Exists(System.IO.Path.Combine(LibPath, "QuateTor.Lib.dll")) Then
                        Dim libPathNew = ""
                        If Not String.IsNullOrEmpty(LibPath) Then libPathNew = "in '" & LibPath & "' "
                        Throw New Exception($"Die QuateTor wurde nicht {libPathNew}gefunden.")
                    End If
                Else
                    ' Asks again until the chosen folder contains QuateTor.Lib.dll; an empty
                    ' selection, as on cancel, returns and leaves Ass unchanged.
                    Do While String.IsNullOrEmpty(LibPath) OrElse Not System.IO.File.Exists(System.IO.Path.Combine(LibPath, "QuateTor.Lib.dll"))
                        Using fb As New FolderBrowserDialog
                            Dim libPathNew = ""
                            If Not String.IsNullOrEmpty(LibPath) Then libPathNew = "in '" & LibPath & "' "
                            fb.Description = $"Die QuateTor wurde nicht {libPathNew}gefunden.{vbNewLine}Bitte geben Sie den Pfad an, wo sich die QuateTor befindet."
                            fb.ShowDialog()
                            If String.IsNullOrEmpty(fb.SelectedPath) Then Return
                            LibPath = fb.SelectedPath
                            updated = True
                        End Using
                    Loop

                    If updated Then
                        ' Ass must be set before SetQuateTorLibPath, which would otherwise call
                        ' Initialize again. The chosen folder is then stored in the engine
                        ' configuration, and Return skips the second load below.
                        Ass = Assembly.LoadFrom(System.IO.Path.Combine(LibPath, "QuateTor.Lib.dll"))
                        Call SetQuateTorLibPath(quiet, LibPath)
                        Return
                    End If
                End If
            End If
            ' Reached when the folder came from the argument or from the settings file; a folder
            ' picked in the dialog has already returned above.
            Ass = Assembly.LoadFrom(System.IO.Path.Combine(LibPath, "QuateTor.Lib.dll"))
        End If
    End Sub

    ''' <summary>
    ''' Sucht den aktuellen Pfad zur QuateTor in der 'QuateTor.Interop.config' Datei
    ''' </summary>
    Private Shared Function GetQuateTorLibPath() As String
        ' Reads InteropPath from the shared QuateTor.Interop.config in the common application data
        ' directory; a missing file, a missing key or a read error gives "".
        Dim _appData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim _configPath = IO.Path.Combine(_appData, "SOLROTIA Software", "QuateTor", "QuateTor.Interop.config")

        Try
            Dim fileMap = New ExeConfigurationFileMap() With {.ExeConfigFilename = _configPath}
            Dim config = ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None)
            Dim _appSettings = config.AppSettings.Settings

            If _appSettings.AllKeys.Contains("InteropPath", StringComparer.InvariantCultureIgnoreCase) Then
                Return _appSettings("InteropPath").Value
            End If

            _appSettings = Nothing
        Catch ex As Exception

        End Try

        Return ""
    End Function

End Class
