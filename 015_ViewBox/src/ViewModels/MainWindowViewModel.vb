' Drives the main window for a single class area. The constructor applies the user's language,
' shows the test licence notice if needed, and keeps opening the options dialog until the settings
' initialize. It then resolves the class by GUID, by name, or through a selection window, and
' shuts the application down if none is found. ViewBoxInit builds the actions, loads the data and
' creates the standard and structured tabs with their connected-class views. ReloadData fetches
' the table through the class with the stored filter, annotates its columns and can reselect the
' previous row. Selection changes reach other parts through the global event hub, debounced by a
' 300 ms timer, and the class answers GetSelectedRows and RefreshClassArea messages from that hub.
Imports System.Windows.Input
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports ViewBox.Commands
Imports System.Data
Imports SOLROTIA.FrameWork.EventHub
Imports ViewBox.EventHub
Imports ViewBox.EventHub.GlobalEventHubs
Imports ViewBox.DragDropBase
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports ViewBox.IOService

Namespace ViewModels
    Public Class MainWindowViewModel
        Inherits ViewModel
        Implements ISubscriber(Of GetSelectedRows)
        Implements ISubscriber(Of RefreshClassArea)

        ''' <summary>
        ''' Class whose data this window shows; set once in the constructor and read by every data,
        ''' action and drag method through ClassAreaClass.
        ''' </summary>
        Private WithEvents _classClassArea As [Class]

#Region "Constructor"
        Private ReadOnly _ioService As IIoService
        ''' <summary>
        ''' Debounces row selection changes; stays Nothing until the end of the constructor.
        ''' </summary>
        Private ReadOnly _selectedClassItemChangedTimer As SelectedClassItemChangedTimer

        ''' <summary>
        ''' The order matters: culture before any dialog, settings before ActionList and ClassList
        ''' are used, and the class resolved before ViewBoxInit, which reads it throughout.
        ''' </summary>
        Public Sub New(ioService As IIoService)

            LogHelper.Log(LogHelper.LogLevel.Important, "ViewBox.Gui.WPF start")

            _ioService = ioService

            _RegisterFullCommand = New RegisterCommand(_ioService, False)
            _RegisterTestCommand = New RegisterCommand(_ioService, True)
            _ShowInfoCommand = New InfoCommand(_ioService)

            ' Setting both cultures before any window opens makes the options and selection
            ' dialogs use the stored language too.
            If Not String.IsNullOrEmpty(ViewBoxUserSettings.Language) Then
                Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(ViewBoxUserSettings.Language)
                Threading.Thread.CurrentThread.CurrentCulture = ci
                Threading.Thread.CurrentThread.CurrentUICulture = ci
            End If

            CheckForRegistration()

            Dim classGuid As String = (TryCast(Application.Current, Application)).ClassGuid
            Dim className As String = (TryCast(Application.Current, Application)).ClassName

            ' Each failed Initialize opens the options dialog again; cancelling it shuts down and
            ' leaves the constructor at once, so no class, commands or timer are created.
            Do While Not ViewBoxSettings.Initialize()
                Dim viewBoxSetting = New OptionsWindow
                If Not viewBoxSetting.ShowDialog() = True Then
                    Application.Current.Shutdown()
                    Exit Sub
                End If
            Loop

            ' Replaces the 16 x 16 default with the picture size from the action settings.
            ActionSize = New Windows.Size(ActionList.ActionsSettings.PictureSize.Width, ActionList.ActionsSettings.PictureSize.Height)

            ' A non-empty GUID takes precedence; the name is used only when the GUID is empty.
            If classGuid.Length > 0 Then
                _classClassArea = ClassList.GetClassByGuid(classGuid)
            ElseIf className.Length > 0 Then
                _classClassArea = ClassList.GetClassByName(className)
            End If

            'Direktstart ohne Klasse
            If _classClassArea Is Nothing Then
                ' When neither value resolves a class, the user picks one; a Nothing result means
                ' the selection was abandoned.
                Dim ClassListWindow As ClassListWindow = New ClassListWindow()
                _classClassArea = ClassListWindow.Selection()
            End If

            If _classClassArea Is Nothing Then
                Application.Current.Shutdown()
            Else
                LogHelper.Log(LogHelper.LogLevel.Important, $"ViewBox.Gui.WPF init class {_classClassArea.Name} ({ClassAreaClass.Guid})")

                ' Runs once a class is known and before ViewBoxInit.
                ViewBoxSettings.InitQuateTor()

                ViewBoxInit()

                DropCommand = New Commands.DropCommand()

                ' The key includes the class GUID, so each class area keeps its own saved column
                ' order.
                Dim UserSettingsKey As String = $"ClassArea_{_classClassArea.Guid}"
                _SaveOrderCommand = New SaveColumnOrderCommand(UserSettingsKey)
                _LoadOrderCommand = New LoadColumnOrderCommand(UserSettingsKey)
                _DeleteOrderCommand = New DeleteColumnOrderCommand(UserSettingsKey)
                _DefaultOrderCommand = New StandardColumnOrderCommand(UserSettingsKey)
            End If

            ' Created after ViewBoxInit, so the first row selected during init starts no timer and
            ' publishes no SelectedClassItemChanged.
            _selectedClassItemChangedTimer = New SelectedClassItemChangedTimer(300)

        End Sub

        ''' <summary>
        ''' Any failure while reading the key, for example a missing key or value, ends in the empty
        ''' Catch and returns False.
        ''' </summary>
        Private Shared Function IsWindows10() As Boolean

            ' For the given registry key
            Try
                Return CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion").GetValue("ProductName")).StartsWith("Windows 10")
            Catch ex As Exception

            End Try
            Return False

        End Function

        ''' <summary>
        ''' Shows the about dialog only in the unregistered mode, with the test licence text filled
        ''' with the allowed test class count.
        ''' </summary>
        Private Sub CheckForRegistration()

            ' 1 = Full Register, 2 = TestRegister 0 = Nothing
            If ViewBoxSettings.LicenseMode = ViewBoxSettings.LicenseModeEnum.NotRegisterd Then
                _ioService.ShowAbout(My.Application.Info.Title, String.Format(My.Resources.Language.Msg_TestlizenzDescription, ViewBoxSettings.LicenseTestClassCount.ToString), My.Application.Info.Version.ToString, My.Application.Info.Copyright, My.Application.Info.ProductName, My.Application.Info.Trademark, Nothing)
            End If

        End Sub

        ''' <summary>
        ''' Needs _classClassArea to be set. Data must be loaded before the first row is selected,
        ''' and the standard tab must exist before connected classes are attached to it.
        ''' </summary>
        Private Sub ViewBoxInit()

            ' Start time for the duration logged at the end of the method.
            Dim mStart As Date = Now

            Title = $"{_classClassArea.Name} - ViewBox"

            ' A non-empty application GUID restricts the area to the rows whose index column
            ' matches it.
            Dim _dpsGuid As String = (TryCast(Application.Current, Application)).SolrotiaGuid
            If _dpsGuid.Length > 0 Then
                ' Doubling single quotes keeps the value a single SQL string literal, for example
                ' ab'c becomes 'ab''c'.
                Dim quotedGuid As String = _dpsGuid.Replace("'", "''")
                ' String index columns are compared directly; other index types are cast to
                ' VarChar(max) so they can be compared with the text GUID. The filter is stored
                ' without WHERE, which ReloadData adds.
                If _classClassArea.Datasource.IndexType Is GetType(String) Then
                    UsedClassAreaFilter = $" [{_classClassArea.Datasource.Index}]='{quotedGuid}'"
                Else
                    UsedClassAreaFilter = $" CAST([{_classClassArea.Datasource.Index}] AS VarChar(max))='{quotedGuid}'"

                End If

            End If

            ' Actions aufbauen
            For Each actionItem In _classClassArea.ActionsClassArea.Where(Function(ai) ai.CanExecute(Environment.UserName))

                ' Only actions whose CanExecute accepts the current Windows user name are added.
                _actionsClassArea.Add(New ActionViewModel(actionItem, ActionInformation.CallingEnum.ClassArea))

            Next

            ' Actions refers to the same list instance, which SelectedStructuredClass restores
            ' when the standard tab is selected.
            Actions = _actionsClassArea

            ' Loads the data with no selection to restore.
            ReloadData(False)

            If ClassAreaData.Rows.Count > 0 Then
                ' Rows.IndexOf(Rows(0)) is 0, so this selects the first row of DefaultView.
                SelectedClassItem = ClassAreaData.DefaultView(ClassAreaData.Rows.IndexOf(ClassAreaData.Rows(0)))
            End If

            ' Without a configured double-click action the command stays Nothing.
            If _classClassArea.DoubleclickActionClassArea IsNot Nothing Then
                RowDoubleClickCommand = New ActionCommand(_classClassArea.DoubleclickActionClassArea, ActionInformation.CallingEnum.ClassArea)
            End If


            ' Subscribing after the first load means refresh and selection requests only arrive
            ' once data and selection exist.
            GlobalEventHubs.EventHub.Subscribe(Of GetSelectedRows)(Me)
            GlobalEventHubs.EventHub.Subscribe(Of RefreshClassArea)(Me)

            Dim _structuredClasses As New ObjectModel.ObservableCollection(Of StructuredClassViewModel)
            ' The first tab is a plain Standard entry built with False, unlike the class's
            ' structured classes added after it with True.
            Dim sc = New StructuredClassViewModel(New StructuredClass("", "Standard", ""), False, Me)
            _structuredClasses.Add(sc)

            For Each s In _classClassArea.StructuredClasses
                Dim _StructuredClass = New StructuredClassViewModel(s, True, Me)
                _structuredClasses.Add(_StructuredClass)
            Next
            Me.StructuredClasses = _structuredClasses
            ' Starts on the Standard tab.
            Me.SelectedStructuredClass = Me.StructuredClasses.First

            Dim _ConnectedClassesPre As New ObjectModel.ObservableCollection(Of ConnectedClassViewModel)
            ' A detail view entry with visible detail area is placed before the configured
            ' connected classes; all of them hang off the Standard tab only.
            Dim _DetailView = New ConnectedClassViewModel(New ConnectedClass("", "", "", "Detailbereich"), ClassAreaClass, Me, True, sc, Nothing) With {.DetailViewVisibility = Windows.Visibility.Visible}
            _ConnectedClassesPre.Add(_DetailView)

            For Each s In _classClassArea.ConnectedClasses
                Dim _ConnectedClass = New ConnectedClassViewModel(s, ClassAreaClass, Me, False, sc, Nothing)
                _ConnectedClassesPre.Add(_ConnectedClass)
            Next
            sc.ConnectedClasses = _ConnectedClassesPre
            ' The detail view is selected first.
            sc.SelectedConnectedClass = sc.ConnectedClasses.First


            ' Logs the time taken since mStart.
            LogHelper.Log(LogHelper.LogLevel.Important, $"ViewBox.Gui.WPF.ViewBoxInit({_classClassArea.Name})", Now.Subtract(mStart))

        End Sub

        ''' <summary>
        ''' Replies with a SelectedRows message for the class area. On the Standard tab it lists the
        ''' index value of each selected row; on a structured tab it lists only the selected node's
        ''' structured index under that node's class GUID, or nothing if no node is selected.
        ''' Reading SelectedClassItems may create its default one-row list, so the standard reply
        ''' can contain a row the user never clicked.
        ''' </summary>
        Public Sub Receive(subject As GetSelectedRows) Implements ISubscriber(Of GetSelectedRows).Receive
            If Me.SelectedStructuredClass Is Nothing OrElse Not Me.SelectedStructuredClass.IsStructuredClass Then
                Dim selectedRows = New SelectedRows With {.Area = ActionInformation.CallingEnum.ClassArea, .ClassGuid = _classClassArea.Guid}
                If Me.SelectedClassItems IsNot Nothing Then
                    For Each drv As DataRowView In Me.SelectedClassItems
                        selectedRows.SolrotiaGuids.Add(drv.Row(_classClassArea.Datasource.Index).ToString)
                    Next
                End If
                GlobalEventHubs.EventHub.Publish(selectedRows)
            Else
                If Me.SelectedStructuredClass.SelectedStructuredItem Is Nothing Then
                    Dim selectedRows = New SelectedRows With {.Area = ActionInformation.CallingEnum.ClassArea, .ClassGuid = _classClassArea.Guid}
                    GlobalEventHubs.EventHub.Publish(selectedRows)
                Else
                    Dim selectedRows = New SelectedRows With {.Area = ActionInformation.CallingEnum.ClassArea, .ClassGuid = Me.SelectedStructuredClass.SelectedStructuredItem.Class.Guid}
                    selectedRows.SolrotiaGuids.Add(Me.SelectedStructuredClass.SelectedStructuredItem("SOLROTIAStructuredIndex").ToString)
                    GlobalEventHubs.EventHub.Publish(selectedRows)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reloads the table, keeping the selection when asked. Then only the selected structured
        ''' tab, or every structured tab when none is selected, is reloaded; the others are cleared.
        ''' </summary>
        Public Sub Receive(subject As RefreshClassArea) Implements ISubscriber(Of RefreshClassArea).Receive
            ReloadData(subject.StoreSelection)

            If Me.StructuredClasses IsNot Nothing Then
                For Each sc In Me.StructuredClasses
                    If sc.IsStructuredClass Then
                        If Me.SelectedStructuredClass Is Nothing OrElse Me.SelectedStructuredClass Is sc Then
                            ' The old node is taken before ReloadData replaces the nodes; it is
                            ' then looked up again by class GUID and DpsGuid, falling back to the
                            ' first node.
                            Dim myStructure = sc.SelectedStructuredItem
                            sc.ReloadData()
                            If myStructure IsNot Nothing Then myStructure = FindStructure(sc.ClassAreaStructureData, myStructure)
                            If myStructure Is Nothing Then myStructure = sc.ClassAreaStructureData.FirstOrDefault
                            ' LastSelectedStructuredItem is set before SelectedStructuredItem so
                            ' both hold the same node.
                            sc.LastSelectedStructuredItem = myStructure
                            sc.SelectedStructuredItem = myStructure
                        Else
                            sc.ClearData()
                        End If
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Depth-first search matching class GUID and DpsGuid. It descends only into non-empty,
        ''' expanded nodes, so a node in a collapsed branch returns Nothing and the caller falls
        ''' back to the first node.
        ''' </summary>
        Private Function FindStructure(lst As ObjectModel.ObservableCollection(Of StructuredClassNodeViewModel), find As StructuredClassNodeViewModel) As StructuredClassNodeViewModel
            For Each _node In lst
                If _node.Class.Guid.Equals(find.Class.Guid) AndAlso _node.DpsGuid.Equals(find.DpsGuid) Then Return _node
                If Not _node.IsEmpty AndAlso _node.IsExpanded Then
                    Dim myNode = FindStructure(_node.Connected, find)
                    If myNode IsNot Nothing Then Return myNode
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Each change of SelectedClassItem stops and restarts the timer, so it only fires once the
        ''' selection has stayed unchanged for the interval. For example, with arrow-key steps 100
        ''' ms apart only the last row is published, 300 ms after the last key.
        ''' </summary>
        Friend Class SelectedClassItemChangedTimer
            Inherits Timers.Timer

            ''' <summary>
            ''' Without an argument System.Timers.Timer uses its default interval of 100 ms.
            ''' </summary>
            Public Sub New()
            End Sub

            Public Sub New(interval As Double)
                MyBase.New(interval)
            End Sub

            ''' <summary>
            ''' Row captured at the latest selection change; Nothing when the selection was cleared.
            ''' </summary>
            Public Property Value As DataRowView

            Public Property SelectedConnectedClass As ConnectedClassViewModel

            ''' <summary>
            ''' Stopping first keeps the timer from repeating. Two messages go out, one without a
            ''' connected class and one with the captured one. System.Timers.Timer raises Elapsed on
            ''' a thread-pool thread, so both publishes run off the UI thread.
            ''' </summary>
            Private Sub SelectedClassItemChangedTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles Me.Elapsed
                Me.Stop()
                GlobalEventHubs.EventHub.Publish(Of SelectedClassItemChanged)(New SelectedClassItemChanged(Me.Value, Nothing))
                GlobalEventHubs.EventHub.Publish(Of SelectedClassItemChanged)(New SelectedClassItemChanged(Me.Value, Me.SelectedConnectedClass))
            End Sub

        End Class

#End Region
        Private _title As String = "ViewBox"
        ''' <summary>
        ''' ViewBoxInit sets it to the class name followed by " - ViewBox".
        ''' </summary>
        Public Property Title As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
                OnPropertyChanged("Title")
            End Set
        End Property

        Private _navigationSource As Object
        Public Property NavigationSource As Object
            Get
                Return _navigationSource
            End Get
            Set(ByVal value As Object)
                _navigationSource = value
                OnPropertyChanged("NavigationSource")
            End Set
        End Property


        ''' <summary>
        ''' Used until the constructor replaces it with the action picture size from the settings.
        ''' </summary>
        Private _actionSize As Windows.Size = New Windows.Size(16.0, 16.0)
        Public Property ActionSize As Windows.Size
            Get
                Return _actionSize
            End Get
            Set(ByVal value As Windows.Size)
                _actionSize = value
                OnPropertyChanged("ActionSize")
            End Set
        End Property

        Private _OpenOptionsCommand As ICommand = New OptionsCommand()
        Public ReadOnly Property OpenOptionsCommand As ICommand
            Get
                Return _OpenOptionsCommand
            End Get
        End Property

        ''' <summary>
        ''' Built in the constructor with False; the test variant below uses True.
        ''' </summary>
        Private _RegisterFullCommand As ICommand
        Public ReadOnly Property RegisterFullCommand As ICommand
            Get
                Return _RegisterFullCommand
            End Get
        End Property

        Private _RegisterTestCommand As ICommand
        Public ReadOnly Property RegisterTestCommand As ICommand
            Get
                Return _RegisterTestCommand
            End Get
        End Property

        Private _ShowInfoCommand As ICommand
        Public ReadOnly Property ShowInfoCommand As ICommand
            Get
                Return _ShowInfoCommand
            End Get
        End Property

        Private _selectedIndex As Integer
        ''' <summary>
        ''' Holds the position in ClassAreaData.Rows, set by SelectedClassItem, and not the position
        ''' in a sorted view.
        ''' </summary>
        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set
                _selectedIndex = Value
                OnPropertyChanged(NameOf(Me.SelectedIndex))
            End Set
        End Property

        ''' <summary>
        ''' Snapshot of the index column and the selected key values that ReloadData takes before it
        ''' fetches; cleared on every reload.
        ''' </summary>
        Private _SelectionClassAreaBeforeReload As New Selection
        Public ReadOnly Property SelectionClassAreaBeforeReload As Selection
            Get
                Return _SelectionClassAreaBeforeReload
            End Get
        End Property

        Private _classAreaData As DataTable
        Public Property ClassAreaData As DataTable
            Get
                Return _classAreaData
            End Get
            Set(ByVal value As DataTable)
                _classAreaData = value
                OnPropertyChanged("ClassAreaData")
            End Set
        End Property

        Private _selectedClassItem As DataRowView
        ''' <summary>
        ''' Assigning the same instance does nothing, so no timer restart and no notification.
        ''' </summary>
        Public Property SelectedClassItem As DataRowView
            Get
                Return _selectedClassItem
            End Get
            Set(ByVal value As DataRowView)
                If Me.SelectedClassItem IsNot value Then
                    _selectedClassItem = value
                    ' The position comes from the underlying row, so in a sorted view the first
                    ' visible row may give, say, 5.
                    If value IsNot Nothing Then Me.SelectedIndex = Me.ClassAreaData.Rows.IndexOf(Me.SelectedClassItem.Row)
                    ' Once the timer exists, SelectedStructuredClass must be set, because its
                    ' SelectedConnectedClass is read here.
                    If _selectedClassItemChangedTimer IsNot Nothing Then
                        _selectedClassItemChangedTimer.Stop()
                        _selectedClassItemChangedTimer.Value = value
                        _selectedClassItemChangedTimer.SelectedConnectedClass = Me.SelectedStructuredClass.SelectedConnectedClass
                        _selectedClassItemChangedTimer.Start()
                    End If
                    OnPropertyChanged("SelectedClassItem")
                End If
            End Set
        End Property

        Private _selectedClassItems As List(Of Object)
        Public Property SelectedClassItems As List(Of Object)
            Get
                ' On first read, when the table has rows and no list was stored, a one-item list
                ' is built from the current item or, failing that, the first row.
                If Me.ClassAreaData IsNot Nothing And _selectedClassItems Is Nothing AndAlso Me.ClassAreaData.Rows.Count > 0 Then
                    _selectedClassItems = New List(Of Object)
                    If _selectedClassItem IsNot Nothing Then
                        _selectedClassItems.Add(_selectedClassItem)
                    Else
                        _selectedClassItems.Add(Me.ClassAreaData.DefaultView(Me.ClassAreaData.Rows.IndexOf(Me.ClassAreaData.Rows(0))))
                    End If
                End If
                Return _selectedClassItems
            End Get

            Set(ByVal value As List(Of Object))
                ' Every non-null value is published, even one that is then not stored; items that
                ' are not DataRowView are passed on as Nothing.
                If value IsNot Nothing Then
                    GlobalEventHubs.EventHub.Publish(Of SelectedClassItemsChanged)(New SelectedClassItemsChanged(value.Select(Function(r) TryCast(r, DataRowView)).ToList))
                    ' The value is stored only if it is a different instance and does not replace
                    ' a non-empty list with an empty one. For example, an empty list while two
                    ' rows are selected is published but the two rows stay. Storing also rebuilds
                    ' the drag data.
                    If value IsNot Nothing And Not Me.SelectedClassItems Is value AndAlso Not (Me.SelectedClassItems IsNot Nothing AndAlso Me.SelectedClassItems.Count > 0 AndAlso value.Count <= 0) Then
                        _selectedClassItems = value
                        SetDragData()
                        OnPropertyChanged("SelectedClassItems")
                    End If
                Else
                    ' Nothing is published as a cleared selection while the stored list stays
                    ' unchanged.
                    GlobalEventHubs.EventHub.Publish(Of SelectedClassItemsChanged)(New SelectedClassItemsChanged(Nothing))
                End If

            End Set

        End Property


#Region "Actions"
        ''' <summary>
        ''' Class-area actions, built once in ViewBoxInit.
        ''' </summary>
        Private _actionsClassArea As New List(Of ActionViewModel)

        Private _actions As New List(Of ActionViewModel)
        Public Property Actions As List(Of ActionViewModel)
            Get
                Return _actions
            End Get
            Set(ByVal value As List(Of ActionViewModel))
                _actions = value
                OnPropertyChanged("Actions")
            End Set
        End Property

#End Region

#Region "StructureClasses"

        Private _structuredClasses As ObjectModel.ObservableCollection(Of StructuredClassViewModel)

        Public Property StructuredClasses As ObjectModel.ObservableCollection(Of StructuredClassViewModel)
            Get
                ' Created on demand so callers never see Nothing.
                If _structuredClasses Is Nothing Then _structuredClasses = New ObjectModel.ObservableCollection(Of StructuredClassViewModel)
                Return _structuredClasses
            End Get
            Set(ByVal value As ObjectModel.ObservableCollection(Of StructuredClassViewModel))
                _structuredClasses = value
                OnPropertyChanged("StructuredClasses")
            End Set
        End Property

        Private _selectedStructuredClass As StructuredClassViewModel
        Public Property SelectedStructuredClass() As StructuredClassViewModel
            Get
                Return _selectedStructuredClass
            End Get
            Set(ByVal value As StructuredClassViewModel)
                ' With no tab, the action list is emptied. A structured tab remembers its current
                ' node and keeps the current actions. The Standard tab restores the class-area
                ' actions.
                If Not Me._selectedStructuredClass Is value Then
                    Me._selectedStructuredClass = value
                    If value Is Nothing Then
                        Actions = New List(Of ActionViewModel)
                    ElseIf value.IsStructuredClass Then
                        value.LastSelectedStructuredItem = value.SelectedStructuredItem
                    Else
                        Actions = Me._actionsClassArea
                    End If
                    OnPropertyChanged("SelectedStructuredClass")
                End If
            End Set
        End Property

        Public Property StructuredClassTabVisibility As Windows.Visibility
            Get
                ' Visible only when at least one structured class follows the Standard tab; the
                ' setter ignores assignments.
                If StructuredClasses.Count > 1 Then
                    Return Windows.Visibility.Visible
                Else
                    Return Windows.Visibility.Collapsed
                End If
            End Get
            Set(ByVal value As Windows.Visibility)

            End Set
        End Property

#End Region

        ''' <summary>
        ''' Condition without the WHERE keyword; empty means all rows are loaded.
        ''' </summary>
        Private _UsedClassAreaFilter As String = ""
        Public Property UsedClassAreaFilter As String
            Get
                Return _UsedClassAreaFilter
            End Get
            Set(ByVal value As String)
                _UsedClassAreaFilter = value
            End Set
        End Property

#Region "Commands"


        Private _dragableData As Object
        ''' <summary>
        ''' Serialized DragDropClass built by SetDragData, or Nothing when nothing is selected.
        ''' </summary>
        Public Property DragableData As Object
            Get
                Return _dragableData
            End Get
            Set(ByVal value As Object)
                _dragableData = value
                OnPropertyChanged("DragableData")
            End Set
        End Property

        Private _dragableDataType As Type
        Public Property DragableDataType As Type
            Get
                Return _dragableDataType
            End Get
            Set(ByVal value As Type)
                _dragableDataType = value
                OnPropertyChanged("DragableDataType")
            End Set
        End Property

        ''' <summary>
        ''' Created in the constructor only when a class was resolved.
        ''' </summary>
        Public Property DropCommand As ICommand
        Private _RefreshClassAreaCommand As ICommand = New RefreshAreaCommand(ActionInformation.CallingEnum.ClassArea)
        Public ReadOnly Property RefreshClassAreaCommand() As ICommand
            Get
                Return _RefreshClassAreaCommand
            End Get
        End Property

        Private _SaveOrderCommand As ICommand
        Public ReadOnly Property SaveOrderCommand() As ICommand
            Get
                Return _SaveOrderCommand
            End Get
        End Property

        Private _LoadOrderCommand As ICommand
        Public ReadOnly Property LoadOrderCommand() As ICommand
            Get
                Return _LoadOrderCommand
            End Get
        End Property

        Private _DeleteOrderCommand As ICommand
        Public ReadOnly Property DeleteOrderCommand() As ICommand
            Get
                Return _DeleteOrderCommand
            End Get
        End Property

        Private _DefaultOrderCommand As ICommand
        Public ReadOnly Property DefaultOrderCommand() As ICommand
            Get
                Return _DefaultOrderCommand
            End Get
        End Property


        ''' <summary>
        ''' Created during initialization of the instance, holding a reference to it.
        ''' </summary>
        Public Property GotFocusCommand As ICommand = New Commands.GotFocusCommand(Me)

        Public Property RowDoubleClickCommand As ICommand = Nothing

        Public Property ReloadDataCommand As ICommand = New RelayCommand(AddressOf ReloadDataArea, AddressOf CanReloadDataArea)
        Private Function CanReloadDataArea(parameter As Object) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Queues the reload on the UI dispatcher and returns at once. ClassAreaData is then set
        ''' on the UI thread.
        ''' </summary>
        Private Sub ReloadDataArea(parameter As Object)
            Application.Current.Dispatcher.BeginInvoke(New System.Action(Sub()
                                                                      Me.ReloadData(False)
                                                                  End Sub))
        End Sub


        Public Property ClearFilterCommand As ICommand = New RelayCommand(AddressOf ClearFilter, AddressOf CanClearFilter)
        Private Function CanClearFilter(parameter As Object) As Boolean
            Return True
        End Function
        Private Sub ClearFilter(parameter As Object)
            ' The message carries this view model as its source.
            GlobalEventHubs.EventHub.Publish(Of GlobalEventHubs.ClearFilter)(New GlobalEventHubs.ClearFilter(Me))
        End Sub

        Public Property FilterdListItemsCommand As ICommand = New RelayCommand(AddressOf FilterdListItems, AddressOf CanFilterdListItems)
        Private Function CanFilterdListItems(parameter As Object) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Fills a FilterdList with the distinct values of its column under its current filter,
        ''' read through the Read view; any other parameter is ignored.
        ''' </summary>
        Private Sub FilterdListItems(parameter As Object)
            Dim fil As Controls.FilterdList = TryCast(parameter, Controls.FilterdList)
            If fil IsNot Nothing Then
                fil.ListItems = Me.ClassAreaClass.Datasource.GetDistinctColumnValues(Datasource.ViewOriginEnum.Read, fil.ColumnName, fil.Filter)
            End If
        End Sub


#End Region


        Public ReadOnly Property ClassAreaClass As [Class]
            Get
                Return _classClassArea
            End Get
        End Property

        ''' <summary>
        ''' Snapshots the selection, fetches through the class with the stored filter, tags the
        ''' table with the class GUID, annotates the columns, assigns the table, and, when
        ''' storeSelection is True, reselects the row with the previous index value.
        ''' </summary>
        Public Sub ReloadData(storeSelection As Boolean)
            Dim whereClause As String = Me.UsedClassAreaFilter
            ' The filter " [Id]='x'" becomes "WHERE  [Id]='x'".
            If Not String.IsNullOrEmpty(whereClause) Then whereClause = "WHERE " & whereClause

            SelectionClassAreaBeforeReload.Clear()
            SelectionClassAreaBeforeReload.Index = Me.ClassAreaClass.Datasource.Index
            If Me.SelectedClassItem IsNot Nothing Then
                SelectionClassAreaBeforeReload.SelectedItem = Me.SelectedClassItem.Row.Item(Me.ClassAreaClass.Datasource.Index).ToString
            End If

            If Me.SelectedClassItems IsNot Nothing AndAlso Me.SelectedClassItems.Count > 0 Then
                ' Reading SelectedClassItems here may create its default list first.
                For Each item In Me.SelectedClassItems.Select(Function(drv) CType(drv, DataRowView)).Select(Function(drv) drv.Row(Me.ClassAreaClass.Datasource.Index))
                    SelectionClassAreaBeforeReload.SelectedItems.Add(item.ToString)
                Next
            End If


            Dim ClassAreaData As DataTable = _classClassArea.GetData(whereClause)
            ClassAreaData.ExtendedProperties.Add("GUID", _classClassArea.Guid)

            ' Die Spalten Order setzen 
            Dim _fields As List(Of IField) = _classClassArea.GetDataFieldsRead()

            ' Columns are renumbered 0, 1, 2 in configured order, so gaps disappear; configured
            ' orders 10, 20 and 5 become 1, 2 and 0.
            Dim _ColumnOrder As Integer = 0
            For Each _col In _classClassArea.ColumnsClassArea.List.OrderBy(Function(c) c.Order)
                ' Every configured column is looked up by name in the fetched table.
                Dim _column As DataColumn = ClassAreaData.Columns(_col.Name)
                If Not String.IsNullOrEmpty(_col.AliasName) Then
                    _column.Caption = _col.AliasName
                End If
                ' SelectionList, Visible, Order, Icon and TypeName travel with each column as
                ' extended properties.
                _column.ExtendedProperties.Add("SelectionList", _col.SelectionList)
                _column.ExtendedProperties.Add("Visible", _col.Visible)
                _column.ExtendedProperties.Add("Order", _ColumnOrder)
                _column.ExtendedProperties.Add("Icon", _col.Icon)
                'Type finden und einfügen
                _column.ExtendedProperties.Add("TypeName", _fields.Where(Function(f) f.Name = _col.Name).Select(Function(f) f.TypeName).FirstOrDefault)
                ' Counts only configured columns, so order numbers stay consecutive.
                _ColumnOrder += 1
            Next


            ' Die aktuelle Index-Spalte finden das Suchkriterium = der Wert in der Spalte "Index" der gefundenen Zeile
            Dim SelectedRow = Me.SelectedClassItem?.Row.Item(Me.ClassAreaClass.Datasource.Index)
            ' The old row's index value was taken above, before the new table replaces the old
            ' one.
            Me.ClassAreaData = ClassAreaData

            If storeSelection Then
                Try
                    ' Gefundene Zeile auswählen
                    Dim DataView As New DataView(Me.ClassAreaData)
                    Dim foundRow As DataRow = Me.ClassAreaData.Rows.Cast(Of Object).Select(Function(datarow) CType(datarow, DataRow)).Where(Function(datarow) datarow.Item(Me.ClassAreaClass.Datasource.Index) = SelectedRow).FirstOrDefault()
                    ' A new unsorted DataView keeps table order, so the Rows index is also the
                    ' view position. When no row matches, IndexOf returns -1 and the lookup
                    ' throws; the exception is swallowed and the selection is left as it was.
                    Me.SelectedClassItem = DataView.Item(Me.ClassAreaData.Rows.IndexOf(foundRow))
                Catch ex As Exception
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Builds the drag payload from the class GUID and the index values of all selected rows as
        ''' strings, and clears both properties when no class or no current item exists.
        ''' </summary>
        Private Sub SetDragData()
            If Me.ClassAreaClass Is Nothing OrElse Me.SelectedClassItem Is Nothing Then
                Me.DragableData = Nothing
                Me.DragableDataType = Nothing
            Else
                Dim selectedItems As List(Of String) = Me.SelectedClassItems.Select(Function(drv) CType(drv, DataRowView)).Select(Function(drv) drv.Item(Me.ClassAreaClass.Datasource.Index).ToString).ToList
                LogHelper.Log(LogHelper.LogLevel.Important, $"SetDragData: {String.Join(", ", selectedItems)}")
                Me.DragableData = DragDropClass.DragDropSer(New DragDropClass(Me.ClassAreaClass.Guid, selectedItems))
                Me.DragableDataType = GetType(DragDropClass)
            End If
        End Sub

    End Class

End Namespace
