' Test form that logs into an EPDM vault on load, lets the user edit settings through a dialog,
' saves only on OK, shows how many Post_Transition settings exist, then closes.
Imports EPDM.Interop.epdm

Public Class frmTest

    Private Sub frmTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim vault As IEdmVault14 = New EdmVault5Class()
            ' The form's window handle is passed to the login.
            vault.LoginAuto("TestTresor", CInt(Handle))
            Dim settingsMaster As clsSettingsMaster = New clsSettingsMaster(vault)
            Dim form As frmSettings = New frmSettings(settingsMaster)
            If form.ShowDialog() = DialogResult.OK Then
                settingsMaster.Save()
            End If
            form.Dispose()

            MsgBox(settingsMaster.GetSettingsForTrigger(clsSettingsMaster.eTrigger.Post_Transition).Count)

            Me.Close()
        Catch ex As Exception
            ' Any failure, including the login, only shows its message, and the close above is
            ' skipped, so the form stays open.
            MsgBox(ex.Message)

        End Try
    End Sub
End Class
