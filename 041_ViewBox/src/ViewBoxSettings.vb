' Keeps the ViewBox settings in two places: connection values and license text in a
' common-app-data config file, and named text values in the ViewBox_Settings database table. The
' shared constructor loads the file over LocalDb defaults. Initialize builds one cached data
' source from those values, checks or creates the database, then loads the shared lists, while
' Initialized later compares that load time with a LastModified value written by SetModified. Save
' writes the properties back and drops the cached connection. Export collects objects with their
' dependencies into type-sorted XML items, and Import adds only items whose GUID is not already
' listed.
Imports System.Drawing
Imports System.Xml
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.Interop
Imports System.IO
Imports System.Threading
Imports System.Globalization

Public NotInheritable Class ViewBoxSettings
    Private Const CConfigName As String = "ViewBox"
    Private Const CProductName As String = "ViewBox"
    ''' <summary>
    ''' Read by Initialized; Initialize clears both before loading, so a failed load leaves them
    ''' false and MinValue.
    ''' </summary>
    Private Shared _initialized As Boolean = False
    Private Shared _lastInitialized As Date = Date.MinValue

    Private Const CConfigFileName As String = "ViewBox.config"

    ''' <summary>
    ''' Built lazily by Datasource and set back to Nothing by Initialize and Save, so changed
    ''' connection properties take effect on the next call.
    ''' </summary>
    Private Shared _datasource As DataSourceViewBox = Nothing
    ''' <summary>
    ''' Field initializers run before the shared constructor body, so this object exists when the
    ''' constructor reads from it.
    ''' </summary>
    Private Shared _config As New Settings(Settings.Destination.CommonAppData, CConfigName, CProductName)

    ''' <summary>
    ''' Connection properties start from the LocalDb values and are then overwritten by whatever the
    ''' config file holds; if reading fails, the error is logged and shown and the LocalDb values
    ''' remain.
    ''' </summary>
    Shared Sub New()
        Server = DPSTools.Standard.LocalDb.Server
        Database = DPSTools.Standard.LocalDb.Database
        User = DPSTools.Standard.LocalDb.User
        Password = DPSTools.Standard.LocalDb.Password
        WindowsAuthentication = DPSTools.Standard.LocalDb.IntegradedSecurity

        Try
            ' The properties being filled are Shared, so values assigned through this throwaway
            ' instance apply class-wide.
            _config.ReadClassProperties(New ViewBoxSettings())
        Catch ex As Exception
            LogHelper.Log(LogHelper.LogLevel.Error, String.Format("ViewBoxSettings.LoadConfig: Error initializing ViewBox.config - {0}", ex.Message))
            MsgBox(My.Resources.Language.Msg_ErrorLoadingSettings & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End Try
    End Sub

    Public Shared Property Server As String
    Public Shared Property Database As String
    Public Shared Property User As String
    <Settings.SettingsCrypt>
    Public Shared Property Password As String
    Public Shared Property WindowsAuthentication As Boolean

    Public Shared Property License As String = ""

    ''' <summary>
    ''' Returns False at the first failing step and skips every later one. The order matters: the
    ''' database must exist before any list loads from it, and the datasource, icon, group, user and
    ''' action lists load before the class list.
    ''' </summary>
    Public Shared Function Initialize() As Boolean
        _lastInitialized = Date.MinValue
        _initialized = False

        _datasource = Nothing
        ' Forces a fresh connection object built from the current property values.
        If Datasource() Is Nothing Then Return False
        If Not Datasource().DbCheckOrCreate(DataSourceViewBox.DbCheck.CheckWithMessage) Then Return False
        If Not DatasourceList.Initialize Then Return False
        If Not IconList.Initialize Then Return False
        If Not GroupList.Initialize Then Return False
        If Not UserList.Initialize Then Return False
        If Not ActionList.Initialize Then Return False
        If Not ClassList.Initialize Then Return False

        ' Stamped only after every list loaded; Initialized compares this against the database
        ' LastModified value.
        _lastInitialized = Now
        _initialized = True
        Return True
    End Function

    ''' <summary>
    ''' Creates the connection once from the current Server, Database, authentication, User and
    ''' Password values and then returns the same instance until something clears it.
    ''' </summary>
    Public Shared Function Datasource() As DataSourceViewBox
        If _datasource Is Nothing Then
            _datasource = New DataSourceViewBox With {
                .Server = Server,
                .Database = Database,
                .WindowsAuthentication = WindowsAuthentication,
                .User = User,
                .Password = Password
                }
        End If

        Return _datasource
    End Function

    Public Enum LicenseModeEnum
        Unregistered
        Test
        Full
        ''' <summary>
        ''' Aliases: Release has the same value as Full and NotRegisterd the same as Unregistered,
        ''' so comparisons cannot tell them apart.
        ''' </summary>
        Release = Full
        NotRegisterd = Unregistered
    End Enum
    ''' <summary>
    ''' Each read builds a new license check: first against the full application id, then the test
    ''' id. A successful check with an updated serial stores it and calls Save, which also drops the
    ''' cached data source.
    ''' </summary>
    Public Shared ReadOnly Property LicenseMode() As LicenseModeEnum
        Get
            Dim licenseCheck As New DPS.FrameWork.Common.License(ApplicationIdFull, DPS.FrameWork.Common.License.GetKey1ForComputer(True), ViewBoxSettings.License)
            If licenseCheck.CheckLicenseKey Then
                If licenseCheck.SnUpdated Then
                    ViewBoxSettings.License = licenseCheck.Sn
                    ViewBoxSettings.Save()
                End If
                Return LicenseModeEnum.Full
            End If
            ' The same check object is reused with only its application id switched.
            licenseCheck.ApplicationId = ApplicationIdTest
            If licenseCheck.CheckLicenseKey Then
                If licenseCheck.SnUpdated Then
                    ViewBoxSettings.License = licenseCheck.Sn
                    ViewBoxSettings.Save()
                End If
                Return LicenseModeEnum.Test
            End If

            Return LicenseModeEnum.Unregistered
        End Get
    End Property

    <Settings.SettingsIgnore>
    Public Shared ReadOnly Property ApplicationIdTest() As String
        Get
            Return "DPS ViewBox 1.0 (Testversion)"
        End Get
    End Property
    <Settings.SettingsIgnore>
    Public Shared ReadOnly Property ApplicationIdFull() As String
        Get
            Return "DPS ViewBox 1.0"
        End Get
    End Property

    Public Shared ReadOnly Property LicenseTestClassCount() As Integer
        Get
            Return 2
        End Get
    End Property


    ''' <summary>
    ''' False until Initialize succeeds, and false again once another writer stores a newer
    ''' LastModified. Example: lists loaded at 10:00, SetModified called at 10:05, so the stored
    ''' time is later and this returns False.
    ''' </summary>
    <Settings.SettingsIgnore>
    Public Shared ReadOnly Property Initialized() As Boolean
        Get
            If _initialized = False Then Return False

            Dim sLast As String = ReadSettingDb("LastModified")
            If Not String.IsNullOrEmpty(sLast) Then
                Try
                    ' Parsed with the invariant culture to match how SetModified formats it; a
                    ' value that fails to parse falls into the empty Catch and the load counts as
                    ' current.
                    Dim tLast As Date = Convert.ToDateTime(sLast, CultureInfo.InvariantCulture)
                    If tLast > _lastInitialized Then Return False
                Catch
                End Try
            End If

            Return True
        End Get
    End Property
    <Settings.SettingsIgnore>
    Public Shared Property ActionsSettings() As String
        Get
            Return ReadSettingDb("ActionsSettings")
        End Get
        Set(value As String)
            WriteSettingDb("ActionsSettings", value)
        End Set
    End Property
    ''' <summary>
    ''' Any name reaches the same table as LastModified and ActionsSettings, so passing one of those
    ''' names reads or overwrites them.
    ''' </summary>
    Public Shared Property IndividualSettings(name As String) As String
        Get
            Return ReadSettingDb(name)
        End Get
        Set(value As String)
            WriteSettingDb(name, value)
        End Set
    End Property
    ''' <summary>
    ''' Marks the database as changed so every loaded copy reports Initialized as False on its next
    ''' check.
    ''' </summary>
    Public Shared Sub SetModified()
        WriteSettingDb("LastModified", Now.ToString(CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Returns the Data column of the first row with matching GUID. No data source, a null table or
    ''' no row all give an empty string, so a missing setting reads the same as an empty one.
    ''' </summary>
    Private Shared Function ReadSettingDb(id As String) As String
        If Datasource() Is Nothing Then Return ""

        Dim dt As DataTable = Datasource.Read("SELECT * FROM [ViewBox_Settings] WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(id) & "'", True)
        If dt Is Nothing Then Return ""
        If dt.Rows.Count > 0 Then Return dt.Rows(0)("Data").ToString

        Return ""
    End Function

    ''' <summary>
    ''' Counts matching rows first and then updates or inserts, so one call creates or replaces the
    ''' value; returns True only when the command touched at least one row.
    ''' </summary>
    Private Shared Function WriteSettingDb(id As String, value As String) As Boolean
        If Datasource() Is Nothing Then Return False

        Dim cmd As String
        If Datasource.Count("ViewBox_Settings", "WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(id) & "'") > 0 Then
            cmd = "UPDATE [ViewBox_Settings] SET Data='" & Global.ViewBox.Datasource.Apo2DblApo(value) & "' WHERE GUID='" & Global.ViewBox.Datasource.Apo2DblApo(id) & "'"
        Else
            cmd = "INSERT INTO [ViewBox_Settings] (GUID, Data) VALUES ('" & Global.ViewBox.Datasource.Apo2DblApo(id) & "','" & Global.ViewBox.Datasource.Apo2DblApo(value) & "')"
        End If
        Return Datasource.Execute(cmd, True) > 0
    End Function

    Private Shared _pathToQuateTor As String = ""
    Public Shared Property PathToQuateTor() As String
        Get
            ' Looked up again whenever the cached path is empty or that folder no longer exists;
            ' if the lookup throws, the path stays empty and the next read retries.
            If String.IsNullOrEmpty(_pathToQuateTor) OrElse Not IO.Directory.Exists(_pathToQuateTor) Then
                Try
                    Using quatetorLib As New Job(False, "")
                        If quatetorLib IsNot Nothing Then _pathToQuateTor = quatetorLib.LibPath
                    End Using
                Catch ex As Exception
                    _pathToQuateTor = ""
                End Try
            End If
            Return _pathToQuateTor
        End Get
        Set(value As String)
            ' A value set here is kept only while the folder exists; otherwise the getter replaces
            ' it.
            _pathToQuateTor = value
        End Set
    End Property
    ''' <summary>
    ''' Writes the config properties and clears the cached connection so a changed server or login
    ''' applies on the next Datasource call.
    ''' </summary>
    Public Shared Sub Save()
        If _config IsNot Nothing Then
            _config.WriteClassProperties(New ViewBoxSettings())
            _datasource = Nothing
        End If
    End Sub

    Public Shared Sub AddQuateTorActionPath(path As String)
        QuateTor.Interop.QuateTorLib.AdditionalActionAssembliesDirectory(CProductName, path)
    End Sub

    ''' <summary>
    ''' Resolves the library path on the calling thread, then starts a single-threaded-apartment
    ''' thread to load the action list; failures here and in the thread are swallowed and the caller
    ''' does not wait.
    ''' </summary>
    Public Shared Sub InitQuateTor()
        Try
            Dim t As New Thread(AddressOf QuateTorInit_Thread)
            t.SetApartmentState(ApartmentState.STA)
            Dim tp = PathToQuateTor
            t.Start(tp)
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub QuateTorInit_Thread(path As Object)
        Try
            QuateTorLib.GetActions(False, path.ToString)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs in two passes: first it expands each selected object into itself plus what it depends
    ''' on, without duplicates, then it serializes each collected object to XML, sorts the items by
    ''' type and writes one document.
    ''' </summary>
    Public Shared Function Export(lst As List(Of IViewBox)) As String
        Dim items As New List(Of IViewBox)

        For Each ivb As IViewBox In lst
            Select Case True
                Case TypeOf ivb Is [Class]
                    Dim clazz As [Class] = DirectCast(ivb, [Class])
                    If clazz IsNot Nothing AndAlso Not items.Contains(clazz) Then
                        items.Add(clazz)
                        ' The class's datasource instance travels with it.
                        If clazz.Datasource.Instance IsNot Nothing AndAlso Not items.Contains(clazz.Datasource.Instance) Then items.Add(clazz.Datasource.Instance)
                        ' The two double-click actions are wrapped as ActionItems so they go
                        ' through the same action, icon, group and user expansion as the listed
                        ' actions.
                        AddActionToList(New ActionItem(clazz.DoubleclickActionClassArea), items)
                        AddActionToList(New ActionItem(clazz.DoubleclickActionLinkArea), items)
                        For Each ai As ActionItem In clazz.ActionsClassArea
                            AddActionToList(ai, items)
                        Next
                        For Each ai As ActionItem In clazz.ActionsLinkArea
                            AddActionToList(ai, items)
                        Next
                    End If

                Case TypeOf ivb Is Action
                    AddActionToList(New ActionItem(DirectCast(ivb, Action)), items)

                Case TypeOf ivb Is Group
                    Dim grp As Group = DirectCast(ivb, Group)
                    If grp IsNot Nothing AndAlso Not items.Contains(grp) Then
                        items.Add(grp)
                        For Each u As User In grp.Users
                            If u IsNot Nothing AndAlso Not items.Contains(u) Then items.Add(u)
                        Next
                    End If

                ' Any other object, such as an icon, datasource or user, is added alone without
                ' dependencies.
                Case Else
                    If ivb IsNot Nothing AndAlso Not items.Contains(ivb) Then items.Add(ivb)
            End Select
        Next

        Dim lstItems As New List(Of ExportItem)

        ' An object matching none of the cases below keeps an empty XML string and is left out of
        ' the export.
        For Each iv In items
            Dim xml As String = ""
            Dim type As String = ""

            Select Case True
                Case TypeOf iv Is [Class]
                    xml = XmlUtils.ClassToXml(DirectCast(iv, [Class]))
                    type = "Class"

                ' Tested before Icon, User and Group, so an object implementing IDatasource is
                ' always exported as a datasource.
                Case TypeOf iv Is IDatasource
                    xml = XmlUtils.DatasourceToXml(DirectCast(iv, IDatasource))
                    type = "Datasource"

                Case TypeOf iv Is Icon
                    xml = XmlUtils.IconToXml(DirectCast(iv, Icon))
                    type = "Icon"

                Case TypeOf iv Is Action
                    xml = XmlUtils.ActionToXml(DirectCast(iv, Action))
                    type = "Action"

                Case TypeOf iv Is User
                    xml = XmlUtils.UserToXml(DirectCast(iv, User))
                    type = "User"

                Case TypeOf iv Is Group
                    xml = XmlUtils.GroupToXml(DirectCast(iv, Group))
                    type = "Group"
            End Select

            If Not String.IsNullOrEmpty(xml) Then lstItems.Add(New ExportItem(type, iv.Guid, iv.Name, xml))
        Next

        ' Orders items Class, Datasource, Action, Icon, Group, User; List.Sort is not stable, so
        ' items of one type may not keep their collection order.
        lstItems.Sort(New ExportItem.ExportItemComparer)

        Return XmlUtils.ExportItemsToXml(lstItems)
    End Function
    ''' <summary>
    ''' Adds the action, its icon looked up by GUID, and every group named in the item together with
    ''' that group's users; nothing is added when the action is Nothing or already present, so its
    ''' dependencies are not walked twice.
    ''' </summary>
    Private Shared Sub AddActionToList(ai As ActionItem, lst As List(Of IViewBox))
        Dim act As Action = ai.Action
        If act IsNot Nothing AndAlso Not lst.Contains(act) Then
            lst.Add(act)
            Dim ico As Icon = IconList.GetIconByGuid(act.IconGuid)
            If ico IsNot Nothing AndAlso Not lst.Contains(ico) Then lst.Add(ico)
            For Each grp In ai.Groups
                If grp IsNot Nothing AndAlso Not lst.Contains(grp) Then
                    lst.Add(grp)
                    For Each usr As User In grp.Users
                        If usr IsNot Nothing AndAlso Not lst.Contains(usr) Then lst.Add(usr)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads all export items, then adds them type by type: icons, actions, datasources, groups,
    ''' users and finally classes. Items whose GUID already exists in the matching list are skipped,
    ''' and the returned list holds only the objects that were new.
    ''' </summary>
    Public Shared Function Import(xml As String) As List(Of IViewBox)
        Dim strImports As New List(Of ExportItem)
        Dim [imports] As New List(Of IViewBox)

        XmlUtils.XmlToExportItems(xml, strImports)

        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "Icon")
            If IconList.GetIconByGuid(strItem.Guid) Is Nothing Then
                Dim ico As Icon = Nothing
                XmlUtils.XmlToIcon(strItem.Xml, ico)
                IconList.List.Add(ico)
                [imports].Add(ico)
            End If
        Next
        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "Action")
            If ActionList.GetActionByGuid(strItem.Guid) Is Nothing Then
                Dim act As Action = Nothing
                Dim complete As Boolean
                XmlUtils.XmlToAction(strItem.Xml, act, complete)
                ActionList.List.Add(act)
                [imports].Add(act)
            End If
        Next
        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "Datasource")
            If DatasourceList.GetDatasourceByGuid(strItem.Guid) Is Nothing Then
                Dim ds As Datasource = Nothing
                XmlUtils.XmlToDatasource(strItem.Xml, ds)
                DatasourceList.List.Add(ds)
                [imports].Add(ds)
            End If
        Next

        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "Group")
            If GroupList.GetGroupByGuid(strItem.Guid) Is Nothing Then
                Dim grp As Group = Nothing
                XmlUtils.XmlToGroup(strItem.Xml, grp)
                GroupList.List.Add(grp)
                [imports].Add(grp)
            End If
        Next

        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "User")
            If UserList.GetUserByGuid(strItem.Guid) Is Nothing Then
                Dim usr As User = Nothing
                XmlUtils.XmlToUser(strItem.Xml, usr)
                UserList.List.Add(usr)
                [imports].Add(usr)
            End If
        Next
        For Each strItem As ExportItem In strImports.Where(Function(ei) ei.Type = "Class")
            If ClassList.GetClassByGuid(strItem.Guid) Is Nothing Then
                Dim clazz As [Class] = Nothing
                XmlUtils.XmlToClass(strItem.Xml, clazz)
                ClassList.List.Add(clazz)
                [imports].Add(clazz)
            End If
        Next

        Return [imports]
    End Function

End Class

''' <summary>
''' One serialized object of an export document: its type label, GUID, display name and XML body.
''' </summary>
Friend Class ExportItem
    Public Property Type As String = ""
    Public Property Guid As String = ""
    Public Property Xml As String = ""
    Public Property Name As String = ""

    Public Sub New(type As String, guid As String, name As String, xml As String)
        Me.Type = type
        Me.Guid = guid
        Me.Name = name
        Me.Xml = xml
    End Sub

    Public Class ExportItemComparer
        Implements IComparer(Of ExportItem)

        ''' <summary>
        ''' Compares only by type rank. Example: x an Action (3) and y a Class (1) gives
        ''' 3.CompareTo(1) = 1, so the class sorts first.
        ''' </summary>
        Public Function Compare(x As ExportItem, y As ExportItem) As Integer Implements IComparer(Of ExportItem).Compare
            Dim xNum As Integer = GetNumber(x.Type)
            Dim yNum As Integer = GetNumber(y.Type)
            Return xNum.CompareTo(yNum)
        End Function
        Private Function GetNumber(s As String) As Integer
            Select Case s
                Case "Class" : Return 1
                Case "Datasource" : Return 2
                Case "Action" : Return 3
                Case "Icon" : Return 4
                Case "Group" : Return 5
                Case "User" : Return 6
            End Select
            ' Any unknown type label ranks 10 and sorts after all known types.
            Return 10
        End Function

    End Class

End Class
