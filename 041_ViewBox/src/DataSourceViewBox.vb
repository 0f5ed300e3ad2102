' Exposes SQL Server connection settings (server, database, authentication, user, password) for
' editing. It keeps them in step with the inherited DatabaseSql properties and with the stored
' ViewBoxSettings, and uses them to check, create or list databases. The constructor loads each
' value from ViewBoxSettings through the property setters, and Save writes them back and persists
' them. Each setter updates a local field, forwards the value to the shadowed base property and
' raises PropertyChanged, so bindings and the base connection see the same value. DbCheckOrCreate
' and GetDatabases read the current property values and report failures to the user in message
' boxes.
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.Common.DPSTools
Imports ViewBox.Interface.Contract
Imports DpsDatabase = SOLROTIA.FrameWork.Common.DPSTools.Database

''' <summary>
''' The connection properties shadow the base ones rather than override them, so code holding a
''' DatabaseSql reference reads the base values; that is why every setter here writes both the local
''' field and MyBase.
''' </summary>
Public Class DataSourceViewBox
  Inherits DatabaseSql
  Implements INotifyPropertyChanged

  <Category("DatabaseSql_Category_Database")>
  <DisplayName("DatabaseSql_Server_DisplayName")>
  <Description("DatabaseSql_Server_Description")>
  <DefaultValue("")>
  <Required>
  Public Shadows Property Server As String
    Get
      Return _server
    End Get
    Set(ByVal value As String)
      ' The setter only acts when the value differs, so assigning the same value raises no event
      ' and leaves the base property untouched; the other four properties follow the same pattern.
      If Not _server.Equals(value) Then
        _server = value
        MyBase.Server = value
        OnPropertyChanged(NameOf(Server))
      End If
    End Set
  End Property

  <Category("DatabaseSql_Category_Database")>
  <DisplayName("DatabaseSql_Database_DisplayName")>
  <Description("DatabaseSql_Database_Description")>
  <DefaultValue("")>
  Public Shadows Property Database As String
    Get
      Return _database
    End Get
    Set(ByVal value As String)
      If Not _database.Equals(value) Then
        _database = value
        MyBase.Database = value
        OnPropertyChanged(NameOf(Database))
      End If
    End Set
  End Property

  <Category("DatabaseSql_Category_Authenticate")>
  <DisplayName("DatabaseSql_WindowsAuthentication_DisplayName")>
  <Description("DatabaseSql_WindowsAuthentication_Description")>
  Public Shadows Property WindowsAuthentication As Boolean
    Get
      Return _windowsAuthentication
    End Get
    Set(ByVal value As Boolean)
      If Not _windowsAuthentication.Equals(value) Then
        _windowsAuthentication = value
        MyBase.WindowsAuthentication = value
        OnPropertyChanged(NameOf(WindowsAuthentication))
      End If
    End Set
  End Property

  <Category("DatabaseSql_Category_Authenticate")>
  <DisplayName("DatabaseSql_User_DisplayName")>
  <Description("DatabaseSql_User_Description")>
  <DefaultValue("")>
  Public Shadows Property User As String
    Get
      Return _user
    End Get
    Set(ByVal value As String)
      If Not _user.Equals(value) Then
        _user = value
        MyBase.User = value
        OnPropertyChanged(NameOf(User))
      End If
    End Set
  End Property

  <Category("DatabaseSql_Category_Authenticate")>
  <DisplayName("DatabaseSql_Password_DisplayName")>
  <Description("DatabaseSql_Password_Description")>
  <DefaultValue("")>
  <PasswordPropertyText(True)>
  Public Shadows Property Password As String
    Get
      Return _password
    End Get
    Set(ByVal value As String)
      If Not _password.Equals(value) Then
        _password = value
        MyBase.Password = value
        OnPropertyChanged(NameOf(Password))
      End If
    End Set
  End Property

  ''' <summary>Проверка наличия БД</summary>
  ''' <returns>Существует и доступна</returns>
  Public Function DbCheckOrCreate(ByVal msg As DbCheck) As Boolean
    ' Stays False unless the tools report Result.Created; every other code, including any not
    ' listed in the Select below, makes the method return False.
    Dim done As Boolean = False
    Dim code As DpsDatabase.Result
    Dim ex As Exception = Nothing

    Dim tool = DpsDatabase.DpsTool.DataSource

    ' CreateDb goes straight to creation with no message level; both check modes call Check
    ' instead, which takes the message level as an argument.
    If msg = DbCheck.CreateDb Then
      ' Создаем БД
      code = DpsDatabase.Create(Server, Database, WindowsAuthentication, User, Password, tool, ex)
    Else
      ' Only CheckAndCreateWithMessage asks for ShowAll; Check and CheckWithMessage both get
      ' ShowErrors.
      Dim useMsgBox = DpsDatabase.Message.ShowErrors
      If msg = DbCheck.CheckAndCreateWithMessage Then useMsgBox = DpsDatabase.Message.ShowAll

      ' Проверяем наличие БД
      code = DpsDatabase.Check(Server, Database, WindowsAuthentication, User, Password, tool, useMsgBox, ex)
    End If

    ' Each error code becomes a critical message box here, in addition to anything Check itself
    ' shows. Connection and creation errors append the exception text, while the not-exists cases
    ' name the database instead.
    Select Case code
      Case DpsDatabase.Result.ErrorConnect
        MsgBox(My.Resources.Language.Msg_ErrorConnectingDatabase & Environment.NewLine & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
      Case DpsDatabase.Result.ErrorCreating
        MsgBox(My.Resources.Language.Msg_ErrorCreatingDatabase & Environment.NewLine & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
      Case DpsDatabase.Result.ErrorCreatingTables
        MsgBox(My.Resources.Language.Msg_ErrorCreatingTables & Environment.NewLine & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
      Case DpsDatabase.Result.ErrorDatabaseNotExists
        MsgBox(String.Format(My.Resources.Language.Msg_ErrorDatabaseNotExists, Database), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
      Case DpsDatabase.Result.ErrorTablesNotExists
        MsgBox(String.Format(My.Resources.Language.Msg_ErrorTablesNotExists, Database), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
      Case DpsDatabase.Result.Created
        done = True
        ' A success box appears only for an explicit CreateDb; when Created comes back from a
        ' check, the caller gets True without a message.
        If msg = DbCheck.CreateDb Then MsgBox(String.Format(My.Resources.Language.Msg_DatabaseSuccessfullyCreated, Database), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Resources.Language.Global_Title)
    End Select

    Return done
  End Function

  ''' <summary>Enumerate databases</summary>
  ''' <returns>Databases list</returns>
  Public Function GetDatabases() As List(Of String)
    Dim dbList As List(Of String)
    Dim exError As Exception = Nothing

    ' The list is read from the server alone; the Database property plays no part.
    dbList = DpsDatabase.GetList(Server, WindowsAuthentication, User, Password, exError)
    ' An error is shown but not thrown, and a Nothing result is replaced by an empty list, so
    ' callers can always iterate the result.
    If exError IsNot Nothing Then MsgBox(exError.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
    If dbList Is Nothing Then dbList = New List(Of String)

    Return dbList
  End Function

  ''' <summary>
  ''' Mirrors the constructor: writes all five values back to ViewBoxSettings, then persists them in
  ''' one Save call.
  ''' </summary>
  Public Sub Save()
    ViewBoxSettings.Server = Server
    ViewBoxSettings.Database = Database
    ViewBoxSettings.WindowsAuthentication = WindowsAuthentication
    ViewBoxSettings.User = User
    ViewBoxSettings.Password = Password
    ViewBoxSettings.Save()
  End Sub

  ''' <summary>
  ''' Goes through the setters, so each stored value that differs from the LocalDb default held in
  ''' the backing fields raises PropertyChanged and is pushed to the base class. A stored value
  ''' equal to that default leaves the base property as it was.
  ''' </summary>
  Public Sub New()
    Server = ViewBoxSettings.Server
    Database = ViewBoxSettings.Database
    WindowsAuthentication = ViewBoxSettings.WindowsAuthentication
    User = ViewBoxSettings.User
    Password = ViewBoxSettings.Password
  End Sub

  ''' <summary>
  ''' Backing fields start at the LocalDb defaults; these are the values the setters compare against
  ''' during construction.
  ''' </summary>
  Private _server As String = Standard.LocalDb.Server, _database As String = Standard.LocalDb.Database
  Private _windowsAuthentication As Boolean = Standard.LocalDb.IntegradedSecurity
  Private _user As String = Standard.LocalDb.User, _password As String = Standard.LocalDb.Password

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Private Sub OnPropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub

  Public Enum DbCheck
    CheckWithMessage
    CreateDb
    CheckAndCreateWithMessage
    ''' <summary>
    ''' Check is a second name for CheckWithMessage (both 0), so passing either gives the same
    ''' behaviour.
    ''' </summary>
    Check = CheckWithMessage
  End Enum

End Class
