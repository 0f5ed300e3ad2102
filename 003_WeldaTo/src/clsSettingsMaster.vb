' Keeps the trigger settings and database definitions in two lists. The constructor loads both as
' XML strings from the vault's "WeldaTo" dictionary under two keys, and Save writes them back.
' Callers add entries through SettingAdd or DatabaseAdd or edit the live lists directly, then
' query them by trigger type, by user and group permissions, or by transition plus file extension.
' Nothing is persisted until Save is called. Load and Save errors appear in a message box, while
' the query functions return Nothing on error.
Imports EPDM.Interop.epdm

'/ <summary>
'/ Management class for settings including read and write
'/ </summary> 
Public Class clsSettingsMaster
    ''' <summary>
    ''' Replaced by Load when the stored XML deserializes; Settings hands out this same list, so
    ''' edits made through it are what Save writes.
    ''' </summary>
    Private mlstSettings As New List(Of clsSetting)
    Private mlstDatabases As New List(Of clsSetting_Database)
    Private moVault As IEdmVault14

#Region "Constructor"
    ''' <summary>
    ''' Load runs at once, so the lists hold the vault's stored state as soon as construction
    ''' finishes; Load reports its own errors.
    ''' </summary>
    Public Sub New(ByVal oVault As IEdmVault14)
        Try
            Me.moVault = oVault

            Load()

        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "Methodes"
    Private Sub Load()
        Dim oDic As IEdmDictionary5
        Dim sBuffer As String = String.Empty

        Try
            ' The True argument asks for the "WeldaTo" dictionary to be created when it does not
            ' exist yet, so Load and Save both work on a new vault.
            oDic = moVault.GetDictionary("WeldaTo", True)

            '  Load trigger settings
            If oDic.StringGetAt("WeldaTo_Settings", sBuffer) = True Then
                If sBuffer.Trim <> String.Empty Then
                    Dim oObject_Converter As clsObject_Converter = New clsObject_Converter
                    ' The converter returns Nothing when the stored XML cannot be read, and the
                    ' list then stays empty.
                    Dim lstLoaded As List(Of clsSetting) = CType(oObject_Converter.Object_From_String(sBuffer, GetType(List(Of clsSetting))), List(Of clsSetting))
                    If lstLoaded IsNot Nothing Then mlstSettings = lstLoaded
                End If
            End If

            '  Load DatabaseSettings
            If oDic.StringGetAt("WeldaTo_Databases", sBuffer) = True Then
                If sBuffer.Trim <> String.Empty Then
                    Dim oObject_Converter As clsObject_Converter = New clsObject_Converter
                    Dim lstLoadedDatabases As List(Of clsSetting_Database) = CType(oObject_Converter.Object_From_String(sBuffer, GetType(List(Of clsSetting_Database))), List(Of clsSetting_Database))
                    If lstLoadedDatabases IsNot Nothing Then mlstDatabases = lstLoadedDatabases
                End If
            End If


        Catch ex As Exception
            MsgBox("clsSettingsMaster.Load: " & ex.Message)
        End Try
    End Sub

    Public Sub Save()
        Dim oDic As IEdmDictionary5
        Dim sBuffer As String = String.Empty
        Dim oObject_Converter As clsObject_Converter = New clsObject_Converter

        Try
            oDic = moVault.GetDictionary("WeldaTo", True)

            '  Save trigger settings
            sBuffer = oObject_Converter.Object_To_Sting(mlstSettings)
            ' Each call rewrites both keys with the whole serialized list, replacing the previous
            ' XML.
            oDic.StringSetAt("WeldaTo_Settings", sBuffer)

            '  Save DatabaseSettings
            sBuffer = oObject_Converter.Object_To_Sting(mlstDatabases)
            oDic.StringSetAt("WeldaTo_Databases", sBuffer)


        Catch ex As Exception
            MsgBox("clsSettingsMaster.Save: " & ex.Message)
        End Try
    End Sub
#End Region


#Region "Property"
    Public ReadOnly Property Vault() As IEdmVault14
        Get
            Return moVault
        End Get
    End Property

#Region "TriggerSettings"
    Public Sub SettingAdd(ByVal oSetting As clsSetting)
        Try
            ' Contains compares with Equals, so the same instance is never added twice.
            If mlstSettings.Contains(oSetting) = False Then mlstSettings.Add(oSetting)
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property Settings() As List(Of clsSetting)
        Get
            Return mlstSettings
        End Get
    End Property
#End Region


#Region "DatabaseSettings"
    Public Sub DatabaseAdd(ByVal oDatabase As clsSetting_Database)
        Try
            If mlstDatabases.Contains(oDatabase) = False Then mlstDatabases.Add(oDatabase)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Assigning a new list replaces the stored one, and the next Save persists that list.
    ''' </summary>
    Public Property Databases() As List(Of clsSetting_Database)
        Get
            Return mlstDatabases
        End Get
        Set(value As List(Of clsSetting_Database))
            mlstDatabases = value
        End Set
    End Property

    Public Function GetDatabaseSetting(ByVal sSettingName As String) As clsSetting_Database
        Try
            ' First throws when no name matches, and the Catch turns that into Nothing; with
            ' duplicate names, the earliest in list order is returned.
            GetDatabaseSetting = (From oDatabaseSetting As clsSetting_Database In mlstDatabases Where oDatabaseSetting.Name = sSettingName).First
        Catch ex As Exception
            GetDatabaseSetting = Nothing
        End Try
    End Function
#End Region


#Region "Functions"
    ''' <summary>
    ''' Returns a new list of the settings of this trigger type, which is empty when none match.
    ''' </summary>
    Public Function GetSettingsForTrigger(ByVal lTrigger As eTrigger) As List(Of clsSetting)
        Try
            GetSettingsForTrigger = (From oSetting As clsSetting In mlstSettings _
                Where oSetting.TriggerType = lTrigger _
                Select oSetting).ToList
        Catch ex As Exception
            GetSettingsForTrigger = Nothing
        End Try
    End Function


    Public Function GetSettingsForTrigger(ByVal lTrigger As eTrigger,
                                          ByVal oUser As IEdmUser8,
                                          ByVal lstGroupIDs As List(Of Integer)) As List(Of clsSetting)

        Try
            ' A setting matches when its type equals lTrigger and either the user's ID is in
            ' DefinedUserIDs or at least one of lstGroupIDs is in DefinedGroupIDs; groups {3,7}
            ' match a setting defined for group 7 even when the user is not listed. And and Or do
            ' not short-circuit here, so both sides are evaluated.
            GetSettingsForTrigger = (From oSetting As clsSetting In mlstSettings _
                Where (oSetting.TriggerType = lTrigger) And
                      (oSetting.DefinedUserIDs.Contains(oUser.ID) Or
                       (From i As Integer In lstGroupIDs Where oSetting.DefinedGroupIDs.Contains(i)).Count > 0) _
                Select oSetting).ToList

        Catch ex As Exception
            GetSettingsForTrigger = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The first query filters by extension and Post_Transition type; the second Where keeps
    ''' settings that have at least one transition with exactly this source and target state,
    ''' whatever its workflow ID. A transition 5→8 matches only source 5 with target 8.
    ''' </summary>
    Public Function GetSettingsForTransition(ByVal lSourceStateID As Long,
                                             ByVal lTargetStateID As Long,
                                             ByVal sFileExtension As String) As List(Of clsSetting)
        Try
            ' FileExtensions is a ";"-separated list compared case-insensitively against whole
            ' entries. For example, "sldprt;PDF" matches "pdf" but not ".pdf".
            GetSettingsForTransition = (From oSetting As clsSetting In mlstSettings _
                Where (oSetting.FileExtensions.ToUpper.Split(";"c).Contains(sFileExtension.ToUpper) And
                      oSetting.TriggerType = eTrigger.Post_Transition) _
                Select oSetting).ToList.
                Where(Function(oSetting) (From oTrans As clsTransition In oSetting.Transitions _
                                          Where (oTrans.SourceStateID = lSourceStateID And lTargetStateID = oTrans.TargetStateID)).
                                          Count > 0).ToList


        Catch ex As Exception
            GetSettingsForTransition = Nothing
        End Try
    End Function

#End Region
#End Region


#Region "Enum"
    ''' <summary>
    ''' TriggerType stores and is compared against these numbers, which are spaced by 10.
    ''' </summary>
    Enum eTrigger
        Inactive = 0
        Post_Add = 10
        Post_Transition = 20
        Post_Checkin = 30
        Button = 40
        Menue = 50
    End Enum
#End Region
End Class
