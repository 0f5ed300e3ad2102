Imports System.Configuration
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports QuateTor.Lib

''' <summary>
''' Reads and writes connection and licence settings in a mapped .config file in the machine-wide
''' application data folder and seeds defaults on first use; setters only change the in-memory
''' configuration until Save is called.
''' </summary>
Public Class QuateTorServerSettings
    ''' <summary>
    ''' Stays Nothing if the constructor fails before the file is opened; GetValue then returns
    ''' defaults, and SetValue, DeleteValue and Save do nothing.
    ''' </summary>
    Private ReadOnly _config As System.Configuration.Configuration = Nothing
    Private ReadOnly _configFileName As String = "QuateTor.Server.config"

    ''' <summary>
    ''' A non-empty jbServerInstance names the config file in place of the default, and ".config" is
    ''' appended unless it is already there (checked ignoring case): "Test" becomes "Test.config",
    ''' while "Test.CONFIG" stays as given.
    ''' </summary>
    Public Sub New(jbServerInstance As String)
        Try

            If jbServerInstance IsNot Nothing AndAlso jbServerInstance.Length > 0 Then
                If Not jbServerInstance.ToLower.EndsWith(".config") Then jbServerInstance = jbServerInstance & ".config"
                _configFileName = jbServerInstance
            End If

            Dim configFileMap As New ExeConfigurationFileMap()
            ' The folder is fixed under CommonApplicationData; only the file name varies.
            Dim configFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software\QuateTor Server", _configFileName)

            ' A file left beside the executable is moved, not copied, into that folder the first
            ' time, creating the folder if needed, and its access rules are then extended.
            If Not File.Exists(configFile) Then
                If File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _configFileName)) Then
                    If Not Directory.Exists(Path.GetDirectoryName(configFile)) Then
                        Directory.CreateDirectory(Path.GetDirectoryName(configFile))
                    End If

                    File.Move(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _configFileName), configFile)
                    SetFileAccess(configFile)
                End If
            End If

            ' configFile is already a rooted path, so Path.Combine returns it unchanged and
            ' BaseDirectory has no effect.
            configFileMap.ExeConfigFilename = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, configFile)
            _config = ConfigurationManager.OpenMappedExeConfiguration(configFileMap, ConfigurationUserLevel.None)

            Dim appSettings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            ' An empty appSettings collection is treated as a first run: default LocalDB
            ' connection values, an empty licence and a 600-second timeout are written and saved,
            ' and the file's access rules are extended.
            If appSettings.Count = 0 Then
                appSettings.Add("Server", SOLROTIATools.Standard.LocalDb.Server)
                appSettings.Add("Database", SOLROTIATools.Standard.LocalDb.Database)
                appSettings.Add("integratedSecurity", IIf(SOLROTIATools.Standard.LocalDb.IntegradedSecurity, "True", "False"))
                appSettings.Add("User", SOLROTIATools.Standard.LocalDb.User)
                appSettings.Add("Password", SOLROTIATools.Standard.LocalDb.Password)
                appSettings.Add("License", "")
                appSettings.Add("GlobalTimeout", "600") 'Seconds
                _config.Save()
                SetFileAccess(configFile)
            Else
                'Upg to V2.0
                Dim list = appSettings.AllKeys.Where(Function(k) k.StartsWith("Variable_", StringComparison.OrdinalIgnoreCase) Or k.StartsWith("VariableStatic_", StringComparison.OrdinalIgnoreCase))
                ' Each Variable_ or VariableStatic_ key is moved into the shared settings store
                ' and then removed from this file; both stores are saved only if at least one such
                ' key was found.
                If list.Count > 0 Then
                    For Each key In list
                        If key.StartsWith("Variable_", StringComparison.OrdinalIgnoreCase) Then
                            If QuateTorSettings.VariableGetList.Where(Function(v) v.Key.Equals(key, StringComparison.OrdinalIgnoreCase)).Count = 0 Then
                                ' Substring(9) strips "Variable_" (9 characters), so
                                ' "Variable_Path" becomes the variable "Path"; the value is copied
                                ' as text.
                                QuateTorSettings.Variable(key.Substring(9)) = GetValue(key)
                            End If
                        ElseIf key.StartsWith("VariableStatic_", StringComparison.OrdinalIgnoreCase) Then
                            If QuateTorSettings.VariableGetList.Where(Function(v) v.Key.Equals(key, StringComparison.OrdinalIgnoreCase)).Count = 0 Then
                                ' Substring(15) strips "VariableStatic_"; the stored text becomes
                                ' True only when it equals "True" ignoring case.
                                QuateTorSettings.VariableStatic(key.Substring(15)) = GetValue(key).Equals("True", StringComparison.OrdinalIgnoreCase)
                            End If
                        End If
                        ' The key is removed even when the store already had a matching entry, and
                        ' that entry keeps its own value.
                        appSettings.Remove(key)
                    Next
                    Save()
                    QuateTorSettings.Save()
                End If
            End If

        Catch ex As Exception
            ' Any failure above, including in SetFileAccess or the key move, is reported in one
            ' message box, and the object is still created.
            MsgBox($"{My.Resources.Language.Msg_ErrorLoadingSettings}{vbNewLine}{vbNewLine}{ex.Message}", MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an allow rule for FullControl for the Authenticated Users group; errors other than a
    ''' missing ACL platform propagate to the caller.
    ''' </summary>
    Private Sub SetFileAccess(file As String)
        Dim fi As New FileInfo(file)
        Dim fs As System.Security.AccessControl.FileSecurity
        Try
            fs = fi.GetAccessControl()
        Catch ex As PlatformNotSupportedException
            ' No file ACLs here (Mono): the file keeps the rights it was created with.
            Return
        End Try
        ' Built from the well-known SID type, so the group resolves the same way whatever the
        ' system language.
        Dim IDtoAdd As New SecurityIdentifier(WellKnownSidType.AuthenticatedUserSid, Nothing)
        fs.AddAccessRule(New FileSystemAccessRule(IDtoAdd, FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow))
        fi.SetAccessControl(fs)
    End Sub

    Public Property Server As String
        Get
            Return GetValue("Server", "(localdb)\MSSQLLocalDB")
        End Get
        Set
            SetValue("Server", Value)
        End Set
    End Property

    Public Property Database As String
        Get
            Return GetValue("Database", "SOLROTIATools")
        End Get
        Set
            SetValue("Database", Value)
        End Set
    End Property

    Public Property User As String
        Get
            Return GetValue("User", "")
        End Get
        Set
            SetValue("User", Value)
        End Set
    End Property

    Public Property Password As String
        Get
            ' Stored as encrypted Base64 text; a stored value that cannot be decrypted reads as an
            ' empty string.
            Return Crypto.Decrypt(GetValue("Password", ""), "ENCRYPTION_KEY_PLACEHOLDER")
        End Get
        Set
            SetValue("Password", Crypto.Encrypt(Value, "ENCRYPTION_KEY_PLACEHOLDER"))
        End Set
    End Property

    Public Property WindowsAuthentication As Boolean
        Get
            ' A missing key, or any text other than "True" ignoring case, reads as False.
            Return GetValue("WindowsAuthentication", "False").Equals("True", StringComparison.OrdinalIgnoreCase)
        End Get
        Set
            SetValue("WindowsAuthentication", IIf(Value, "True", "False"))
        End Set
    End Property

    Public Property License As String
        Get
            Return GetValue("License", "")
        End Get
        Set
            SetValue("License", Value)
        End Set
    End Property

    Public Property Auth As String
        Get
            Return GetValue("Auth", "")
        End Get
        Set
            SetValue("Auth", Value)
        End Set
    End Property

    ''' <summary>
    ''' Falls back to 600 when the stored text is not a valid number; CInt rounds numeric text, so
    ''' "12.6" gives 13 while "abc" gives 600.
    ''' </summary>
    Public Property GlobalTimeout As Integer
        Get
            Dim result As Integer = 600
            Dim value As String = GetValue("GlobalTimeout", "600")
            Try
                result = CInt(value)
            Catch
            End Try
            Return result
        End Get
        Set
            SetValue("GlobalTimeout", Value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Key lookup ignores case; a missing key or an unopened configuration returns the default.
    ''' </summary>
    Private Function GetValue(key As String, Optional [default] As String = "") As String
        If Not _config Is Nothing Then
            Dim appSettings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            If appSettings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                Return appSettings(key).Value
            End If
        End If
        Return [default]
    End Function

    ''' <summary>
    ''' Updates an existing key or adds a new one; the change reaches the file only through Save.
    ''' </summary>
    Private Sub SetValue(key As String, value As String)
        If Not _config Is Nothing Then
            Dim appSettings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            If appSettings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                appSettings(key).Value = value
            Else
                appSettings.Add(key, value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the key if present; like SetValue, it needs Save to persist.
    ''' </summary>
    Private Sub DeleteValue(key As String)
        If Not _config Is Nothing Then
            Dim appSettings As KeyValueConfigurationCollection = _config.AppSettings.Settings
            If appSettings.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                appSettings.Remove(key)
            End If
        End If
    End Sub

    Public Sub Save()
        If Not _config Is Nothing Then
            _config.Save()
        End If
    End Sub

    ''' <summary>
    ''' Encrypts and decrypts for the Password property: AES keyed by the MD5 hash of the key text,
    ''' with Base64 for storage.
    ''' </summary>
    Private Class Crypto
        ''' <summary>
        ''' Shared instances, so every call sets Key and Mode again before creating a transform.
        ''' </summary>
        Private Shared ReadOnly Aes As New System.Security.Cryptography.AesCryptoServiceProvider
        Private Shared ReadOnly Md5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        ''' <summary>
        ''' MD5 yields 16 bytes, so AES runs with a 128-bit key.
        ''' </summary>
        Private Shared Function Md5Hash(value As String) As Byte()
            Return Md5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(value))
        End Function

        Public Shared Function Encrypt(stringToEncrypt As String, key As String) As String
            Aes.Key = Md5Hash(key)
            Aes.Mode = Security.Cryptography.CipherMode.ECB
            Dim encryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateEncryptor
            ' The text is encoded as UTF-8, and Decrypt decodes with UTF-8 to match.
            Dim Buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
        End Function

        ''' <summary>
        ''' Any failure, such as text that is not Base64 or bytes whose padding does not check out,
        ''' returns an empty string instead of throwing.
        ''' </summary>
        Public Shared Function Decrypt(encryptedString As String, key As String) As String
            Try
                Aes.Key = Md5Hash(key)
                Aes.Mode = Security.Cryptography.CipherMode.ECB
                Dim decryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateDecryptor
                Dim Buffer As Byte() = Convert.FromBase64String(encryptedString)
                Return System.Text.Encoding.UTF8.GetString(decryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Catch
                Return String.Empty
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Fixed identifier string; it is not read from the config file.
    ''' </summary>
    Public ReadOnly Property ApplicationId As String
        Get
            Return "SOLROTIA QuateTor Server 2.0"
        End Get
    End Property

End Class
