Imports SOLROTIA.FrameWork.Common.SOLROTIATools
Imports QuateTor.Interfaces
Imports System.Text
Imports System.Reflection
Imports System.Configuration

Namespace QuateTor
Public Class QuateTorSettings


    ''' <summary>
    ''' This is the settings file, loaded once by the static constructor. It stays Nothing if
    ''' loading failed. In that case every getter returns its default and every setter,
    ''' VariableClear and Save do nothing.
    ''' </summary>
    Private Shared ReadOnly Config As System.Configuration.Configuration = Nothing
    Private Const CConfigFileName As String = "QuateTor.config"

    ''' <summary>
    ''' Opening the mapped file creates nothing on disk by itself. An empty appSettings section is
    ''' therefore seeded with a "QuateTor" key and saved, so that the file exists before the access
    ''' rule is applied.
    ''' </summary>
    Shared Sub New()
        Try
            Dim connFileMap As New ExeConfigurationFileMap()
            Dim configurationFile As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "QuateTor", CConfigFileName)
            ' When the second argument of Path.Combine is rooted, it wins. The
            ' CommonApplicationData path is rooted, so BaseDirectory has no effect here.
            connFileMap.ExeConfigFilename = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, configurationFile)
            Config = ConfigurationManager.OpenMappedExeConfiguration(connFileMap, ConfigurationUserLevel.None)
            Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings
            If Setting.Count = 0 Then
                Setting.Add("QuateTor", "")
                Config.Save()
                SetFileAccess(configurationFile)
            End If

            Setting = Nothing
        Catch ex As Exception
            ' A failure is logged as an exception and leaves Config as Nothing.
            Dim logger As New LogHelper
            logger.Log(IRunContext.LogLevel.Exception, My.Resources.Language.Msg_ErrorLoadingSettings, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <param name="assemblyname">Name of the assembly, e.g. "Actionname.dll"</param>
    ''' <value>Value of key "License_'ASSEMBLYNAME'"</value>
    Public Shared Property License(ByVal assemblyname As String) As String
        Get
            ' The key is built from the argument, so "Foo.dll" is read from "License_Foo.dll".
            ' Like every setter here, assigning a value changes only the in-memory settings until
            ' Save is called.
            Return GetValue("License_" & assemblyname)
        End Get
        Set(value As String)
            SetValue("License_" & assemblyname, value)
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbServer"</value>
    ''' <returns>Value of key "DbServer"</returns>
    Public Shared Property DbServer() As String
        Get
            ' When the key is absent, the value comes from the LocalDb defaults of the shared
            ' framework.
            Return GetValue("DbServer", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Server)
        End Get
        Set(value As String)
            SetValue("DbServer", value)
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbDatabase"</value>
    ''' <returns>Value of key "DbDatabase"</returns>
    Public Shared Property DbDatabase() As String
        Get
            Return GetValue("DbDatabase", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Database)
        End Get
        Set(value As String)
            SetValue("DbDatabase", value)
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbIntegratedSecurity"</value>
    ''' <returns>Value of key "DbIntegratedSecurity"</returns>
    Public Shared Property DbIntegratedSecurity() As Boolean
        Get
            ' The flag is stored as the text "True" or "False". Reading compares without regard to
            ' case, so "true" gives True and any other text gives False.
            Return GetValue("DbIntegratedSecurity", If(SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.IntegradedSecurity, "True", "False")).Equals("True", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            SetValue("DbIntegratedSecurity", If(value, "True", "False"))
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbUser"</value>
    ''' <returns>Value of key "DbUser"</returns>
    Public Shared Property DbUser() As String
        Get
            Return GetValue("DbUser", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.User)
        End Get
        Set(value As String)
            SetValue("DbUser", value)
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbPassword"</value>
    ''' <returns>Value of key "DbPassword"</returns>
    Public Shared Property DbPassword() As String
        Get
            ' The stored value is Base64 ciphertext. The default also goes through Decrypt, and
            ' anything that fails to decrypt reads as an empty string.
            Return Crypto.Decrypt(GetValue("DbPassword", SOLROTIA.FrameWork.Common.SOLROTIATools.Standard.LocalDb.Password), "<crypto-key>")
        End Get
        Set(value As String)
            ' The value is encrypted with the same key text that the getter uses. The two must
            ' stay identical, or stored passwords will read back as empty.
            SetValue("DbPassword", Crypto.Encrypt(value, "<crypto-key>"))
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "DbCheckOnStart"</value>
    ''' <returns>Value of key "DbCheckOnStart" (default: False)</returns>
    Public Shared Property DbCheckOnStart() As Boolean
        Get
            Return GetValue("DbCheckOnStart", "False").Equals("True", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            SetValue("DbCheckOnStart", If(value, "True", "False"))
        End Set
    End Property


    ''' <summary>
    ''' Method to restore QuateTor-Settings and remove all Variables
    ''' </summary>
    Public Shared Sub VariableClear()
        ' Both plain and static variable markers are removed. The removal lasts only in memory
        ' until Save is called.
        If Config Is Nothing Then Exit Sub
        Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings
        ' AllKeys returns an array, so removing keys while the query is enumerated does not
        ' disturb the enumeration.
        For Each key As String In From k As String In Setting.AllKeys Where k.StartsWith("Variable_", StringComparison.OrdinalIgnoreCase) Or k.StartsWith("VariableStatic_", StringComparison.OrdinalIgnoreCase)
            Setting.Remove(key)
        Next
        Setting = Nothing
    End Sub

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "Variable_'KEY'"</value>
    ''' <returns>Value of key "Variable_'KEY'"</returns>
    Public Shared Property Variable(ByVal key As String) As String
        Get
            Return GetValue("Variable_" & key)
        End Get
        Set(value As String)
            ' Assigning Nothing deletes the key. An empty string is stored as an empty value.
            If value Is Nothing Then
                DeleteValue("Variable_" & key)
            Else
                SetValue("Variable_" & key, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property to access QuateTor-Settings
    ''' </summary>
    ''' <value>Value of key "VariableStatic_'KEY'"</value>
    ''' <returns>Value of key "VariableStatic_'KEY'"</returns>
    Public Shared Property VariableStatic(ByVal key As String) As Boolean
        Get
            Return GetValue("VariableStatic_" & key, "False").Equals("True", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(value As Boolean)
            ' Only True is stored. False deletes the key, and since the getter defaults to
            ' "False", an absent key and a false flag read the same.
            If value Then
                SetValue("VariableStatic_" & key, IIf(value, "True", "False"))
            Else
                DeleteValue("VariableStatic_" & key)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Method to get all QuateTor-Setting variable
    ''' </summary>
    ''' <returns>List of QuateTorVariable objects</returns>
    Public Shared Function VariableGetList() As List(Of QuateTorVariable)
        Dim l As New List(Of QuateTorVariable)
        If Config Is Nothing Then Return l

        Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings
        ' The "VariableStatic_" keys are not matched here because their ninth character is "S"
        ' rather than "_".
        For Each key As String In From k As String In Setting.AllKeys Where k.StartsWith("Variable_", StringComparison.OrdinalIgnoreCase)
            ' Substring(9) strips the nine characters of "Variable_". For example,
            ' "Variable_Count" becomes "Count", and its flag is read from "VariableStatic_Count".
            l.Add(New QuateTorVariable(key.Substring(9), Setting(key).Value, VariableStatic(key.Substring(9))))
        Next
        Setting = Nothing

        Return l
    End Function


    ''' <summary>
    ''' The default is returned only when Config is missing or the key is absent. A key that is
    ''' present with an empty value returns the empty string.
    ''' </summary>
    Private Shared Function GetValue(key As String, Optional ByVal [default] As String = "") As String
        If Config IsNot Nothing Then
            Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings
            If Setting.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                Return Setting(key).Value
            End If
            Setting = Nothing
        End If
        Return [default]
    End Function

    ''' <summary>
    ''' An existing key is updated in place, and otherwise the key is added. Nothing is written to
    ''' disk here.
    ''' </summary>
    Private Shared Sub SetValue(key As String, value As String)
        If Config IsNot Nothing Then
            Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings

            If Setting.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                Setting(key).Value = value
            Else
                Setting.Add(key, value)
            End If
            Setting = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A missing key, or a missing Config, is silently ignored.
    ''' </summary>
    Private Shared Sub DeleteValue(key As String)
        If Config IsNot Nothing Then
            Dim Setting As KeyValueConfigurationCollection = Config.AppSettings.Settings

            If Setting.AllKeys.Contains(key, StringComparer.InvariantCultureIgnoreCase) Then
                Setting.Remove(key)
            End If
            Setting = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Method to save QuateTor-Settings
    ''' </summary>
    Public Shared Sub Save()
        ' This writes every pending change from the setters, VariableClear and the Variable
        ' members to the file in one call.
        If Config IsNot Nothing Then Config.Save()
    End Sub

    ''' <summary>
    ''' QuateTor-Id for Licence-Verification
    ''' </summary>
    Public Shared ReadOnly Property ApplicationId As String
        Get
            Return "SOLROTIA QuateTor 2.0"
        End Get
    End Property

    ''' <summary>
    ''' This grants Authenticated Users FullControl on the settings file by appending an Allow rule
    ''' to its ACL. It is called only when the constructor has just seeded the file.
    ''' </summary>
    Private Shared Sub SetFileAccess(ByVal [file] As String)
        Dim fileInfo = New IO.FileInfo([file])
        Dim rules = fileInfo.GetAccessControl()
        Dim authenticatedUsers = New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.AuthenticatedUserSid, Nothing)

        rules.AddAccessRule(New Security.AccessControl.FileSystemAccessRule(authenticatedUsers, Security.AccessControl.FileSystemRights.FullControl, Security.AccessControl.AccessControlType.Allow))
        fileInfo.SetAccessControl(rules)
    End Sub


    ''' <summary>
    ''' Crypto shares one AES provider and changes its Key and Mode on each call. Encrypt and
    ''' Decrypt therefore agree as long as the same key text is given to both.
    ''' </summary>
    Private Class Crypto
        Private Shared ReadOnly Aes As New Security.Cryptography.AesCryptoServiceProvider
        Private Shared ReadOnly Md5 As New Security.Cryptography.MD5CryptoServiceProvider

        Private Shared Function Md5Hash(ByVal value As String) As Byte()
            ' MD5 yields 16 bytes, so the AES key is 128 bits. The key text is read as ASCII.
            Return Md5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
        End Function

        Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal key As String) As String
            Aes.Key = Md5Hash(key)
            ' ECB mode uses no IV, so the ciphertext depends only on the key and the text, and
            ' Decrypt needs nothing else.
            Aes.Mode = Security.Cryptography.CipherMode.ECB
            Dim encryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateEncryptor
            Dim Buffer As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            ' The Base64 output keeps the ciphertext storable as an appSettings string.
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
        End Function

        Public Shared Function Decrypt(ByVal encryptedString As String, ByVal key As String) As String
            Try
                Aes.Key = Md5Hash(key)
                Aes.Mode = Security.Cryptography.CipherMode.ECB

                Dim decryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateDecryptor
                Dim Buffer As Byte() = Convert.FromBase64String(encryptedString)
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Catch
                ' Bad Base64, wrong padding or a mismatched key all end here as an empty string
                ' rather than an exception.
                Return String.Empty
            End Try
        End Function

    End Class

    ''' <summary>
    ''' QuateTorVariable is a read-only snapshot of one variable: its name without the prefix, its
    ''' value and its static flag. Only this assembly can build one, as VariableGetList does.
    ''' </summary>
    Public Class QuateTorVariable

        Friend Sub New(key As String, value As String, [static] As Boolean)
            _Key = key
            _Value = value
            _Static = [static]
        End Sub

        Private _Key As String = ""
        Public ReadOnly Property Key As String
            Get
                Return _Key
            End Get
        End Property

        Private _Value As String = ""
        Public ReadOnly Property Value As String
            Get
                Return _Value
            End Get
        End Property

        Private _Static As Boolean = False
        Public ReadOnly Property [Static] As Boolean
            Get
                Return _Static
            End Get
        End Property

    End Class

End Class
End Namespace
