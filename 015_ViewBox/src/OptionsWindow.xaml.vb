' Options dialog bound to a new settings view model, with the password box copied to and from the
' view model by hand.
Imports System.Threading
Imports System.Windows
Imports ViewBox.ViewModels

Public Class OptionsWindow


    Public Sub New()
        InitializeComponent()
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.IetfLanguageTag)

        Call SetBindings()
    End Sub

    Private Sub SetBindings()
        Dim vm As New ViewBoxSettingsViewModel
        DataContext = vm
        ' DataContext must be set first, because assigning Password raises PasswordChanged, and
        ' that handler casts DataContext and would fail on Nothing.
        DbPwd.Password = vm.Password
    End Sub

    Private Sub DbPwd_PasswordChanged(sender As Object, e As RoutedEventArgs)
        Dim vm As ViewBoxSettingsViewModel = CType(DataContext, ViewBoxSettingsViewModel)
        If vm.Password = DbPwd.Password Then
            Exit Sub
        End If
        vm.Password = DbPwd.Password
    End Sub
End Class
