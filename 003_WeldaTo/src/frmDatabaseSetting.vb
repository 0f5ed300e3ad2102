''' <summary>
''' Dialog for editing an SQL Server database setting object passed in by the caller. On load, the
''' object's values fill the input fields and the captions are localized. OK writes the edited
''' values back into that same object and closes with DialogResult.OK. Cancel closes without
''' touching the object. Test builds a connection string from the current, unsaved entries and runs
''' a one-row query against the JOBLIST table to report success or failure.
''' </summary>
Public Class frmDatabaseSetting

#Region "Variables"
    ''' <summary>
    ''' Held by reference, so the caller sees the edits made in cmdOK_Click once the dialog closes.
    ''' </summary>
    Private moDBSetting As clsSetting_Database
    Private moLanguageResource As System.Resources.ResourceManager
    ''' <summary>
    ''' When this is Nothing, GetString uses the thread's current UI culture.
    ''' </summary>
    Private moCulture As System.Globalization.CultureInfo
#End Region

#Region "Init"
    Public Sub New(ByVal oDatabaseSetting As clsSetting_Database)
        ' Dieser Aufruf ist fUr den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        moDBSetting = oDatabaseSetting

        ' Loads JBC_Language resource files from the folder of the assembly that called this
        ' constructor. Nothing selects the default ResourceSet type.
        moLanguageResource = System.Resources.ResourceManager.CreateFileBasedResourceManager("JBC_Language", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location), Nothing)
        moLanguageResource.IgnoreCase = True 'ignore case!
    End Sub
#End Region

#Region "Form Management"
    Private Sub frmDatabaseSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtDBSettingName.Text = moDBSetting.Name
            txtSQLServer.Text = moDBSetting.Server
            txtLoginname.Text = moDBSetting.Loginname
            txtSQLPassword.Text = moDBSetting.Password
            ' The database is set as combo box text, so a name not in the list is still shown.
            cboDatabase.Text = moDBSetting.Database

            ' Runs after the fields are filled, so an error while filling skips the caption
            ' localization.
            SetLanguage()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            moDBSetting.Name = txtDBSettingName.Text
            moDBSetting.Server = txtSQLServer.Text
            moDBSetting.Loginname = txtLoginname.Text
            moDBSetting.Password = txtSQLPassword.Text
            ' Copies happen only on OK, so Cancel leaves the caller's object exactly as it was.
            moDBSetting.Database = cboDatabase.Text

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        ' Uses the text box values as typed, so entries can be tested before pressing OK.
        Dim sConnectionString As String = "Server=" & txtSQLServer.Text & ";Database=" & cboDatabase.Text & ";User Id=" & txtLoginname.Text & ";Password=" & txtSQLPassword.Text & ";"
        Dim oDatabaseConnection As clsDatabaseConnection
        Try
            oDatabaseConnection = New clsDatabaseConnection(sConnectionString, clsDatabaseConnection.eConnectionType.SQL)

            Dim oResultTable As DataTable = oDatabaseConnection.Select_Entitys("Select TOP(1) JOB_ID FROM [JOBLIST]", False)
            ' A result table without columns counts as a failed test.
            If oResultTable.Columns.Count = 0 Then
                MsgBox(moLanguageResource.GetString(sLANGUAGE_MESSAGE_CONNECTIONTEST_FAILURE, moCulture), MsgBoxStyle.Exclamation, "")
            Else
                MsgBox(moLanguageResource.GetString(sLANGUAGE_MESSAGE_CONNECTIONTEST_SUCCESSFULL, moCulture), MsgBoxStyle.Information, "")
            End If


        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub SetLanguage()
        Try
            Me.Text = moLanguageResource.GetString(sLANGUAGE_DATABASESETTINGS, moCulture)
            Me.lblName.Text = moLanguageResource.GetString(sLANGUAGE_SQLSETTINGNAME, moCulture)
            Me.lblSQLDatabase.Text = moLanguageResource.GetString(sLANGUAGE_SQLDATABASE, moCulture)
            Me.lblSQLLoginname.Text = moLanguageResource.GetString(sLANGUAGE_SQLLOGINNAME, moCulture)
            Me.lblSQLPassword.Text = moLanguageResource.GetString(sLANGUAGE_SQLPASSWORD, moCulture)
            Me.lblSQLServer.Text = moLanguageResource.GetString(sLANGUAGE_SQLSERVERNAME, moCulture)
            Me.cmdCancel.Text = moLanguageResource.GetString(sLANGUAGE_CANCEL, moCulture)
            Me.cmdOK.Text = moLanguageResource.GetString(sLANGUAGE_OK, moCulture)
            Me.cmdTest.Text = moLanguageResource.GetString(sLANGUAGE_TEST, moCulture)
        Catch ex As Exception

        End Try
    End Sub

End Class
