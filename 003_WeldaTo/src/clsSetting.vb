Imports EPDM.Interop.epdm

''' <summary>
''' One trigger: when it fires (TriggerType, an eTrigger value), for which files, folder, users and
''' transitions, and the job row it writes. Stored with XmlSerializer in the vault dictionary.
''' </summary>
Public Class clsSetting
    Public Property TriggerType As Long = clsSettingsMaster.eTrigger.Inactive
    Public Property Triggername As String = String.Empty
    Public Property JobName As String = String.Empty
    Public Property MenueText As String = String.Empty
    Public Property SQLSetting As String = String.Empty
    Public Property FileExtensions As String = String.Empty
    Public Property RootFolder As Long
    Public Property DefinedUserIDs As New List(Of Integer)
    Public Property DefinedGroupIDs As New List(Of Integer)
    Public Property WriteMachineName As Boolean
    Public Property Priority As Long
    Public Property Transitions As New List(Of clsTransition)

    Public Sub New()
    End Sub

    ''' <summary>A new trigger starts at the vault's root folder.</summary>
    Public Sub New(ByVal oVault As IEdmVault14)
        RootFolder = oVault.RootFolder.ID
    End Sub
End Class
