Imports System.IO
Imports Xunit
Imports ViewBox

''' <summary>Options: the database until it is reachable, and the admin password.</summary>
Public Class OptionsTests

    ''' <summary>While the database can't be reached, the load shows the error and then Options until its
    ''' server is set right; OK keeps the connection in ViewBox.config and the tree loads.</summary>
    <Fact>
    Public Sub OptionsShownUntilTheDatabaseIsReachable()
        ViewBoxDb.Init()
        ' The working server and the config file's text are kept so Finally can put both back.
        Dim good = ViewBoxSettings.Server
        Dim before = ReadConfig()
        Dim seen As New List(Of String)
        ' A server address the load can't reach, so the connection fails at startup.
        ViewBoxSettings.Server = "127.0.0.1,1"
        ' Only the Options dialog is handled here: the working server is typed in and OK pressed.
        ' Other dialogs, such as the error message, are left to the default answer.
        Dim t = Answer(seen, Function(d, text)
                                 If TypeOf d IsNot Global.ViewBox.Admin.OptionsForm Then Return False
                                 Field(Of TextBox)(d, "txtDbServer").Text = good
                                 Invoke(d, "cmdOk_Click", Nothing, EventArgs.Empty)
                                 Return True
                             End Function)
        Try
            Using form As New Global.ViewBox.Admin.AdminForm
                form.Show()
                Application.DoEvents()
                t.Stop()
                ' The first dialog is the connection error and the second the Options dialog; no
                ' further dialog opens once the server is right.
                Assert.StartsWith("ViewBox: Fehler beim Verbinden", seen(0))
                Assert.Equal(2, seen.Count)
                Assert.Equal(good, ViewBoxSettings.Server)
                ' OK writes the server to the config file as well as to the settings.
                Assert.Contains("<Server>" & good & "</Server>", ReadConfig())
                Assert.Contains("Parts", Tree(form).Nodes(0).Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text))
            End Using
        Finally
            t.Stop()
            ViewBoxSettings.Server = good
            WriteConfig(before)
        End Try
    End Sub

    ''' <summary>A password set in Options is kept as its MD5 in the database; the next start asks for
    ''' it: a wrong one is refused and asked again, three wrong ones close the admin.</summary>
    <Fact>
    Public Sub AdminPasswordAskedOnStart()
        Dim seen As New List(Of String)
        ' The callback reads password each time a prompt opens, so changing the variable changes
        ' the later answers.
        Dim password = ""
        Dim t = Answer(seen, Function(d, text)
                                 If TypeOf d Is Global.ViewBox.Admin.OptionsForm Then
                                     Field(Of CheckBox)(d, "chkAdminProtection").Checked = True
                                     Field(Of TextBox)(d, "txtAdminPwd1").Text = "geheim"
                                     ' A differing second entry must be refused with a message
                                     ' before the matching one is accepted.
                                     Field(Of TextBox)(d, "txtAdminPwd2").Text = "anders"
                                     Invoke(d, "cmdOk_Click", Nothing, EventArgs.Empty)
                                     Assert.Contains("Die Kennwörter stimmen nicht überein.", seen.Last())
                                     Field(Of TextBox)(d, "txtAdminPwd2").Text = "geheim"
                                     Invoke(d, "cmdOk_Click", Nothing, EventArgs.Empty)
                                     Return True
                                 End If
                                 ' Any other dialog with a text box is taken as the password
                                 ' prompt; dialogs without one are left to the default answer.
                                 Dim box = d.Controls.OfType(Of TextBox).FirstOrDefault()
                                 If box Is Nothing Then Return False
                                 box.Text = password
                                 d.DialogResult = DialogResult.OK
                                 Return True
                             End Function)
        ' The protection type is fetched by name so Finally can call its Clear.
        Dim protection = GetType(Global.ViewBox.Admin.AdminForm).Assembly.GetType("ViewBox.Admin.AdminProtection")
        Dim before = ReadConfig()
        Try
            Using form = Open()
                Click(form, "tsmOptions")
            End Using
            ' The settings row is compared with a fixed expected value.
            Assert.Equal("1e8636ea013e682faf61f56ce1cb1ab5c", ViewBoxDb.Rows("SELECT Data FROM ViewBox_Settings WHERE GUID='AdminSettings'").Rows(0)(0))
            seen.Clear()
            password = "falsch"
            Dim form2 As New Global.ViewBox.Admin.AdminForm
            t.Interval = 50
            ' Once two dialogs have been seen (a refused try and its message), the password
            ' switches to the right one, so the third prompt succeeds and the form stays open.
            Dim rightOnThird As EventHandler = Sub() If seen.Count = 2 Then password = "geheim"
            AddHandler t.Tick, rightOnThird
            form2.Show()
            Application.DoEvents()
            Assert.Equal(3, seen.Count)
            Assert.Contains("Das Kennwort ist falsch.", seen(1))
            Assert.True(form2.Visible)
            form2.Close()
            RemoveHandler t.Tick, rightOnThird
            seen.Clear()
            password = "falsch"
            Dim form3 As New Global.ViewBox.Admin.AdminForm
            form3.Show()
            Application.DoEvents()
            ' With only wrong passwords, six dialogs are recorded, and the admin ends closed or
            ' hidden.
            Assert.Equal(6, seen.Count)
            Assert.True(form3.IsDisposed OrElse Not form3.Visible)
        Finally
            t.Stop()
            ' The settings row is set back to '0', the protection is cleared and the config is
            ' restored, so later starts aren't asked for a password.
            ViewBoxDb.Sql("UPDATE ViewBox_Settings SET Data='0' WHERE GUID='AdminSettings'")
            protection.GetMethod("Clear").Invoke(Nothing, Nothing)
            WriteConfig(before)
        End Try
    End Sub

    ''' <summary>Register asks for a key and refuses it (no key is valid): the licence stays unregistered;
    ''' Info then tells the limit of two classes.</summary>
    <Fact>
    Public Sub RegisterRefusedAndInfoTellsTheLimit()
        Dim seen As New List(Of String)
        Dim t = Answer(seen, Function(d, text)
                                 ' A key is typed into any dialog with a text box; returning False
                                 ' leaves every dialog to the OK answer.
                                 Dim box = d.Controls.OfType(Of TextBox).FirstOrDefault()
                                 If box IsNot Nothing Then box.Text = "1234-5678"
                                 Return False
                             End Function, DialogResult.OK)
        Try
            Using form = Open()
                Click(form, "tsmRegisterFull")
                Click(form, "tsmRegisterTest")
                Click(form, "tsmInfo")
            End Using
            ' Five dialogs in all: the refusal is the second and the class limit the fifth.
            Assert.Equal(5, seen.Count)
            Assert.Contains("The key is not valid for this computer.", seen(1))
            Assert.Contains("Testlizenz: höchstens 2 Klassen.", seen(4))
            ' After the refused keys the licence stays empty and the mode stays unregistered.
            Assert.Equal("", ViewBoxSettings.License)
            Assert.Equal(ViewBoxSettings.LicenseModeEnum.Unregistered, ViewBoxSettings.LicenseMode)
        Finally
            t.Stop()
        End Try
    End Sub

End Class
