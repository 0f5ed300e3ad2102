' Wraps one clsSetting as an Aga.Controls tree node and exposes it as display properties: job
' name, folder path, file extensions, trigger name, SQL setting and an icon chosen by trigger
' type. The folder path is resolved through the vault from the setting's RootFolder ID, while
' Button triggers show neither folder nor extensions. The constructor loads a file-based resource
' manager, which is used here only for the folder-deleted message. Failures in the constructor are
' swallowed, so the fields can stay unset.
Imports Aga.Controls
Imports EPDM.Interop.epdm
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices.Marshal

Public Class clsNodeBridge
    Inherits Aga.Controls.Tree.Node


    Private moSetting As clsSetting
    Private moVault As IEdmVault14
    Private moLanguageResource As ResourceManager
    ''' <summary>
    ''' Never assigned in this class, so GetString receives Nothing and falls back to the current UI
    ''' culture.
    ''' </summary>
    Private moCulture As System.Globalization.CultureInfo

    Public Sub New(ByVal oSetting As clsSetting, ByVal oVault As IEdmVault14)
        Try
            moSetting = oSetting
            moVault = oVault

            ' The JBC_Language resource files are searched for in the directory of the assembly
            ' that called this constructor, not necessarily this one.
            moLanguageResource = System.Resources.ResourceManager.CreateFileBasedResourceManager("JBC_Language",
                                                                                                 System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location), Nothing)
            moLanguageResource.IgnoreCase = True

        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property Jobname As String
        Get
            ' An empty or whitespace-only job name shows nothing; "J1" is shown as "(J1)".
            If moSetting.JobName.Trim.Length = 0 Then
                Return String.Empty
            Else
                Return "(" & moSetting.JobName & ")"
            End If
        End Get
    End Property

    Public Property Setting() As clsSetting
        Get
            Return moSetting
        End Get
        Set(value As clsSetting)
            moSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so this property returns Object.
    ''' </summary>
    Public ReadOnly Property FolderPath()
        Get
            Dim oFolder As IEdmFolder5

            ' Button triggers are not bound to a folder, so they return an empty path before any
            ' vault lookup.
            Select Case CType(moSetting.TriggerType, clsSettingsMaster.eTrigger)
                Case clsSettingsMaster.eTrigger.Button
                    Return String.Empty

            End Select

            Try
                ' RootFolder is converted to Integer as the folder ID; any failure in this lookup
                ' is shown as the localized folder-deleted text instead of an error.
                oFolder = CType(moVault.GetObject(EdmObjectType.EdmObject_Folder, CInt(moSetting.RootFolder)), IEdmFolder5)

                If Not oFolder Is Nothing Then Return oFolder.LocalPath Else Return String.Empty
            Catch ex As Exception
                Return moLanguageResource.GetString(basLanguage.sLANGUAGE_TRIGGERSETTINGS_FOLDER_DELETED, moCulture)
            End Try
        End Get
    End Property

    Public ReadOnly Property Extensions()
        Get
            Select Case CType(moSetting.TriggerType, clsSettingsMaster.eTrigger)
                Case clsSettingsMaster.eTrigger.Button
                    Return String.Empty
            End Select

            ' For example, "sldprt;pdf" is shown as "(sldprt;pdf)".
            Return "(" & moSetting.FileExtensions & ")"
        End Get
    End Property

    Public ReadOnly Property Triggername() As String
        Get
            Return moSetting.Triggername
        End Get
    End Property

    Public ReadOnly Property SQLSetting() As String
        Get
            Return moSetting.SQLSetting
        End Get
    End Property

    Public ReadOnly Property Icon As Image
        Get
            ' Any TriggerType value outside the enum falls to the UnKnown icon, the same image
            ' Inactive uses.
            Select Case moSetting.TriggerType
                Case clsSettingsMaster.eTrigger.Inactive
                    Return My.Resources.resIcon.UnKnown
                Case clsSettingsMaster.eTrigger.Post_Add
                    Return My.Resources.resIcon.Add
                Case clsSettingsMaster.eTrigger.Post_Transition
                    Return My.Resources.resIcon.Workflow
                Case clsSettingsMaster.eTrigger.Post_Checkin
                    Return My.Resources.resIcon.CheckIn
                Case clsSettingsMaster.eTrigger.Button
                    Return My.Resources.resIcon.Card
                Case clsSettingsMaster.eTrigger.Menue
                    Return My.Resources.resIcon.Menu
                Case Else
                    Return My.Resources.resIcon.UnKnown
            End Select
        End Get
    End Property

End Class
