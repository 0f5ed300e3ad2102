' Code-behind for the general settings page, plus a validation rule for its settings-path box.
' When a SettingsViewModel becomes the DataContext, both password boxes and the protection
' checkbox are filled from it. Edits to the first box flow back into the view model, while the
' second box only serves the match check in PasswordOk. The folder picker writes the chosen
' settings path to the view model. A path box with a validation error keeps keyboard focus until
' the error clears.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports SOLROTIA.FrameWork.Common.Dialogs
Imports QuateTor.JobWorks.ViewModels
Imports QuateTor.JobWorks.My.Resources

Namespace UI
Public Class GeneralMenu
    Private Property Settings As Settings

    Public Sub New(settings As Settings)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Settings = settings
    End Sub

    ''' <summary>
    ''' Protection starts ticked only when a non-empty password is stored, so an empty stored
    ''' password leaves the checkbox clear.
    ''' </summary>
    Private Sub UserControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        Dim sVm As SettingsViewModel = TryCast(e.NewValue, SettingsViewModel)

        'InitializePasswordDialog
        Me.Pswd1.Password = sVm.Password
        Me.Pswd2.Password = sVm.Password
        Me.ChkPasswordProtection.IsChecked = Not String.IsNullOrEmpty(sVm.Password)
    End Sub


    ''' <summary>
    ''' Returns True when protection is unticked; otherwise both boxes must match exactly (ordinal,
    ''' case-sensitive), and the mismatch hint is shown or hidden as a side effect.
    ''' </summary>
    Public Function PasswordOk() As Boolean
        Dim ret As Boolean = True
        If Me.ChkPasswordProtection.IsChecked Then

            Dim pswd1Str As String = Pswd1.Password
            Dim pswd2Str As String = Pswd2.Password
            If pswd1Str Is Nothing Then
                pswd1Str = String.Empty
            End If
            If pswd2Str Is Nothing Then
                pswd1Str = String.Empty
            End If
            ret = pswd1Str.Equals(pswd2Str)
            Me.TxtPasswordIncorrect.Visibility = If(ret,
                                       Visibility.Collapsed,
                                       Visibility.Visible)
        Else
            Me.TxtPasswordIncorrect.Visibility = Visibility.Collapsed
        End If
        Return ret
    End Function

    Private Sub ChkPasswordProtection_Click(sender As Object, e As Windows.RoutedEventArgs)
        Call PasswordOk()
    End Sub

    ''' <summary>
    ''' Unticking yields an empty password without clearing the boxes.
    ''' </summary>
    Public ReadOnly Property Password As String
        Get
            Return If(Me.ChkPasswordProtection.IsChecked, Me.Pswd1.Password, String.Empty)
        End Get
    End Property

    Private Sub Pswd1_PasswordChanged(sender As Object, e As Windows.RoutedEventArgs)
        Dim sVm As SettingsViewModel = TryCast(Me.DataContext, SettingsViewModel)
        Dim pswd1Str As String = Pswd1.Password
        If pswd1Str Is Nothing Then
            pswd1Str = String.Empty
        End If
        ' Assigns only when the text actually differs from the stored value.
        If Not pswd1Str.Equals(sVm.Password) Then
            sVm.Password = pswd1Str
        End If
    End Sub


    Private Sub ButtonSettingsPath_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim sPath As String = Me.TextSettingsPath.Text
        ' Empty text falls back to the default folder, and a trailing backslash is appended before
        ' the path is preselected.
        If String.IsNullOrEmpty(sPath) Then sPath = AppSettings.MainSettings.SettingsPathDefault
        If Not sPath.EndsWith("\"c) Then sPath &= "\"c

        Dim dlg As New FolderBrowserDialog()
        dlg.UseDescriptionForTitle = True
        dlg.Description = My.Resources.Language.GeneralMenu_SettingsPath
        dlg.SelectedPath = sPath

        Dim result? As Boolean = dlg.ShowDialog()

        If result = True Then
            Dim sVm As SettingsViewModel = TryCast(Me.DataContext, SettingsViewModel)
            ' Choosing the default folder stores an empty string, matching the empty-means-default
            ' fallback at the top of this handler.
            If dlg.SelectedPath.Equals(AppSettings.MainSettings.SettingsPathDefault, StringComparison.OrdinalIgnoreCase) Then dlg.SelectedPath = ""
            ' The reopen notice appears only when the new value differs from SettingsPathOriginal,
            ' ignoring case.
            If Not sVm.SettingsPathOriginal.Equals(dlg.SelectedPath, StringComparison.OrdinalIgnoreCase) Then
                MessageBox.Show(My.Resources.Language.GeneralMenu_Msg_ReopenConfig, My.Resources.Language.GeneralMenu_Msg_ReopenConfigCaption, MessageBoxButton.OK, MessageBoxImage.Information)
            End If
            sVm.SettingsPath = dlg.SelectedPath
        End If
        dlg = Nothing
    End Sub

    Public Function HasErrors() As Boolean
        Return Validation.GetHasError(Me.TextSettingsPath)
    End Function
    ''' <summary>
    ''' Cancelling the focus change and capturing the mouse keep the user in the box until its
    ''' validation error clears.
    ''' </summary>
    Private Sub TextSettingsPath_PreviewLostKeyboardFocus(sender As Object, e As Input.KeyboardFocusChangedEventArgs)
        If Validation.GetHasError(Me.TextSettingsPath) Then
            e.Handled = True
            Me.TextSettingsPath.Focus()
            Me.TextSettingsPath.CaptureMouse()
        Else
            e.Handled = False
            Me.TextSettingsPath.ReleaseMouseCapture()
        End If
    End Sub
End Class

Public Class PathExistsValidationRule
    Inherits ValidationRule

    ''' <summary>
    ''' Empty text or an existing directory passes. Any exception, such as ToString on Nothing, is
    ''' swallowed and reported as the localized path-not-found failure.
    ''' </summary>
    Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult
        Try
            If String.IsNullOrEmpty(value.ToString()) OrElse Directory.Exists(value.ToString()) Then
                Return New ValidationResult(True, Nothing)
            End If
        Catch ex As Exception
        End Try
        Return New ValidationResult(False, My.Resources.Language.GeneralMenu_Msg_PathNotExists)
    End Function
End Class

End Namespace
