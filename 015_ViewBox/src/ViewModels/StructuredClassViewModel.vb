' Drives the view of one structured class, or of a plain class area when the constructor flag is
' false. In structured mode it subscribes to class-item selection changes: Receive records the
' selected item's index key and discards loaded data when the key changes, and GetData later
' rebuilds the node tree through ReloadData. Selecting a node restarts a 300 ms timer, and the
' tick swaps the main window's action list, switches the connected classes and publishes the new
' node. SetSelectedConnectedClass keeps the GetSelectedRows subscription on the current non-detail
' connected class only.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Threading
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports SOLROTIA.FrameWork.EventHub
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports ViewBox.Commands
Imports ViewBox.EventHub.GlobalEventHubs

Namespace ViewModels

Partial Public Class StructuredClassViewModel
    Inherits ViewModel
    Implements DPS.FrameWork.EventHub.ISubscriber(Of ViewBox.EventHub.GlobalEventHubs.SelectedClassItemChanged)

    ''' <summary>
    ''' Index value of the item selected in the main class. While it is empty, ReloadData loads
    ''' nothing.
    ''' </summary>
    Private _selectedClassItemDpsGuid As String = String.Empty
    Private ReadOnly _mwViewModel As MainWindowViewModel
    ''' <summary>
    ''' Snapshot of the main window's actions taken at construction, restored whenever no node is
    ''' selected.
    ''' </summary>
    Private ReadOnly _mwViewModelActions As List(Of ActionViewModel)
    Private WithEvents _selectedStructuredItemChangedTimer As New DispatcherTimer
    Friend Property ID As String = Guid.NewGuid.ToString

    Private _ClassAreaStructureData As ObservableCollection(Of StructuredClassNodeViewModel) = Nothing
    Private _StructureVisibility As Visibility
    Private _ClassAreaVisibility As Visibility

    ''' <summary>
    ''' Column layout for structured data: four fixed bookkeeping columns, then one column per
    ''' main-class column, each flagged with a "Visible" extended property.
    ''' </summary>
    Public ReadOnly StructureDataTable As New DataTable()

    Public Sub New(sc As StructuredClass, isStructuredClass As Boolean, mwViewModel As MainWindowViewModel)

        _mwViewModel = mwViewModel
        _mwViewModelActions = mwViewModel.Actions
        _StructuredClass = sc
        _IsStructuredClass = isStructuredClass

        ' Exactly one of the two areas is visible, chosen once and never changed later.
        If isStructuredClass Then
            _StructureVisibility = Visibility.Visible
            _ClassAreaVisibility = Visibility.Collapsed
        Else
            _StructureVisibility = Visibility.Collapsed
            _ClassAreaVisibility = Visibility.Visible
        End If

        If isStructuredClass = True Then

            StructureDataTable.Columns.Add("SOLROTIAStructuredKey", GetType(String)).ExtendedProperties.Add("Visible", True)
            StructureDataTable.Columns.Add("SOLROTIAStructuredIndex", GetType(String)).ExtendedProperties.Add("Visible", False)
            StructureDataTable.Columns.Add("SOLROTIAPreview", GetType(String)).ExtendedProperties.Add("Visible", False)
            StructureDataTable.Columns.Add("SOLROTIAConnectedGUID", GetType(String)).ExtendedProperties.Add("Visible", False)

            ' Columns follow their Order value. Each is named by its structure field name, typed
            ' Object, captioned with the display name, and keeps its column definition for later
            ' lookup.
            For Each col In Me.StructuredClass.MainClass.Columns.OrderBy(Function(c) c.Order)
                Dim dc As DataColumn
                dc = StructureDataTable.Columns.Add(col.FieldnameStructure, GetType(Object))
                dc.Caption = col.Name
                dc.ExtendedProperties.Add("Visible", True)
                dc.ExtendedProperties.Add("StructuredClassColumn", col)
            Next

            ViewBox.EventHub.GlobalEventHubs.EventHub.Subscribe(Of SelectedClassItemChanged)(Me)
            _emptyConnectedClasses = New ObservableCollection(Of ConnectedClassViewModel)

            ' The starting connected-class list holds only a detail area built around a node model
            ' without data, so something is selected before any node exists.
            Dim nvm As New StructuredClassNodeViewModel(Nothing, Me, _mwViewModel)
            Dim detailArea As New ConnectedClassViewModel(New ConnectedClass("", "", "", "Detailbereich"),
                                                 Me.StructuredClass.MainClass.Class, mwViewModel, True, Me,
                                                 nvm
                                                ) With {.DetailViewVisibility = Visibility.Visible}
            _emptyConnectedClasses.Add(detailArea)
            ConnectedClasses = _emptyConnectedClasses
            SelectedConnectedClass = _emptyConnectedClasses.First
            ' Replacing the WithEvents field rewires its Tick handler to the new timer. The 300 ms
            ' interval gives the debounce delay.
            _selectedStructuredItemChangedTimer = New DispatcherTimer
            _selectedStructuredItemChangedTimer.Interval = TimeSpan.FromMilliseconds(300)
        End If
    End Sub
    Public ReadOnly Property StructureVisibility As Visibility
        Get
            Return _StructureVisibility
        End Get
    End Property

    Public ReadOnly Property ClassAreaVisibility As Visibility
        Get
            Return _ClassAreaVisibility
        End Get
    End Property

    Public Property ClassAreaStructureData As ObservableCollection(Of StructuredClassNodeViewModel)
        Get
            Return _classAreaStructureData
        End Get
        Set
            _classAreaStructureData = Value
            OnPropertyChanged(NameOf(ClassAreaStructureData))
        End Set
    End Property

    Private _StructuredClass As StructuredClass

    Public ReadOnly Property StructuredClass As StructuredClass
        Get
            Return _StructuredClass
        End Get
    End Property

    Private _IsStructuredClass As Boolean

    Public ReadOnly Property IsStructuredClass As Boolean
        Get
            Return _IsStructuredClass
        End Get
    End Property

    Private _selectedStructuredItem As StructuredClassNodeViewModel = Nothing

    Public Property SelectedStructuredItem As StructuredClassNodeViewModel
        Get
            Return _selectedStructuredItem
        End Get
        Set(value As StructuredClassNodeViewModel)
            ' Restarting the timer on each change means only the last selection within 300 ms
            ' reaches the tick handler.
            If Not _selectedStructuredItem Is value Then
                _selectedStructuredItem = value
                If Not _selectedStructuredItemChangedTimer Is Nothing Then
                    _selectedStructuredItemChangedTimer.Stop()
                    _selectedStructuredItemChangedTimer.Start()
                End If
                OnPropertyChanged(NameOf(SelectedStructuredItem))
            End If
        End Set
    End Property

    Private Sub _selectedStructuredItemChangedTimer_Tick(sender As Object, e As EventArgs) Handles _selectedStructuredItemChangedTimer.Tick
        ' Stopped first, so each selection change is handled once.
        _selectedStructuredItemChangedTimer.Stop()

        ' Non-structured instances always get the original action list back.
        If SelectedStructuredItem Is Nothing OrElse IsStructuredClass = False Then
            _mwViewModel.Actions = _mwViewModelActions
        Else
            _mwViewModel.Actions = SelectedStructuredItem.Actions
        End If

        If Not SelectedConnectedClass Is Nothing Then
            If Not SelectedConnectedClass.IsDetailArea Then
                ' The current connected class stores its state here, so the switch below passes
                ' false and does not store it again.
                SelectedConnectedClass.StoreSelectionsAndFilter()
            End If
        End If

        If SelectedStructuredItem Is Nothing Then
            ' With no node selected, the view falls back to the detail-area list built in the
            ' constructor.
            ConnectedClasses = _emptyConnectedClasses
            If _emptyConnectedClasses.Count > 0 Then
                SelectedConnectedClass = _emptyConnectedClasses.First
            Else
                _selectedConnectedClass = Nothing
            End If
            SelectedConnectedClass = ConnectedClasses.First
        Else ' auf Ansicht umstellen
            ' den gleichen Punkt anzeigen
            SetSelectedConnectedClass(False, SelectedStructuredItem.ConnectedClasses.First)
            ConnectedClasses = SelectedStructuredItem.ConnectedClasses
        End If
        ViewBox.EventHub.GlobalEventHubs.EventHub.Publish(New SelectedStructuredClassItemChanged(SelectedStructuredItem, Me))
    End Sub

    Public Property LastSelectedStructuredItem As StructuredClassNodeViewModel = Nothing

    Public ReadOnly Property Name() As String
        Get
            ' Returns Nothing when no structured class is set.
            Return StructuredClass?.Name
        End Get
    End Property

    Private _connectedClasses As ObservableCollection(Of ConnectedClassViewModel)
    Private _emptyConnectedClasses As ObservableCollection(Of ConnectedClassViewModel)
    Private _selectedConnectedClass As ConnectedClassViewModel
    Public Property ConnectedClasses As ObservableCollection(Of ConnectedClassViewModel)
        Get
            ' Created lazily, so binding always sees a collection, never Nothing.
            If _connectedClasses Is Nothing Then
                _connectedClasses = New ObservableCollection(Of ConnectedClassViewModel)
            End If
            Return _connectedClasses
        End Get
        Set(value As ObservableCollection(Of ConnectedClassViewModel))
            _connectedClasses = value
            ' Exceptions raised by change listeners are swallowed, so the assignment itself always
            ' takes effect.
            Try
                OnPropertyChanged(NameOf(ConnectedClasses))
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property SelectedConnectedClass As ConnectedClassViewModel
        Get
            Return _selectedConnectedClass
        End Get
        Set(value As ConnectedClassViewModel)
            ' Selection by binding always stores the outgoing class's selections and filter.
            SetSelectedConnectedClass(True, value)
        End Set
    End Property

    Private Sub SetSelectedConnectedClass(storeSelection As Boolean, value As ConnectedClassViewModel)
        ' A Nothing value is ignored and the previous selection stays.
        If Not value Is Nothing Then
            If Not _selectedConnectedClass Is Nothing Then
                ' Detail areas never store selections and never subscribe to GetSelectedRows, so
                ' only a regular connected class is unsubscribed here.
                If Not _selectedConnectedClass.IsDetailArea Then
                    If storeSelection = True Then
                        _selectedConnectedClass.StoreSelectionsAndFilter()
                    End If
                    ViewBox.EventHub.GlobalEventHubs.EventHub.Unsubscribe(Of GetSelectedRows)(_selectedConnectedClass)
                End If
            End If
            _selectedConnectedClass = value
            ' Announces the main window's selected item together with the newly chosen connected
            ' class.
            ViewBox.EventHub.GlobalEventHubs.EventHub.Publish(New SelectedClassItemChanged(_mwViewModel.SelectedClassItem, _selectedConnectedClass))
            If Not _selectedConnectedClass Is Nothing Then
                If Not _selectedConnectedClass.IsDetailArea Then
                    ViewBox.EventHub.GlobalEventHubs.EventHub.Subscribe(Of GetSelectedRows)(_selectedConnectedClass)
                End If
            End If
            ViewBox.EventHub.GlobalEventHubs.EventHub.Publish(New SelectedConnectedClassChanged(value))
            OnPropertyChanged(NameOf(SelectedConnectedClass))
        End If
    End Sub

    ''' <summary>
    ''' Loads at most once per ClearData cycle. It returns True only when this call actually ran
    ''' ReloadData.
    ''' </summary>
    Public Function GetData() As Boolean
        If _dataloaded = False Then
            ReloadData()
            _dataloaded = True
            Return True
        Else
            Return False
        End If
    End Function

    Private _dataloaded As Boolean = False

    ''' <summary>
    ''' Setting the selection to Nothing also restarts the timer, so the tick later restores the
    ''' original actions and the detail area.
    ''' </summary>
    Public Sub ClearData()
        _dataloaded = False
        SelectedStructuredItem = Nothing
        ClassAreaStructureData = New ObservableCollection(Of StructuredClassNodeViewModel)
    End Sub

    ''' <summary>
    ''' Does nothing unless the instance is structured and a key has been received.
    ''' </summary>
    Public Sub ReloadData()
        If IsStructuredClass Then
            If Not String.IsNullOrEmpty(_selectedClassItemDpsGuid) Then
                Dim dps As [Class] = Me.StructuredClass.MainClass.Class
                Dim dt As DataTable
                ' Single quotes are doubled for the SQL literal, so a key a'b becomes a''b.
                Dim selectedKey As String = _selectedClassItemDpsGuid.Replace("'", "''")
                If dps.Datasource.IndexType Is GetType(String) Then
                    dt = dps.GetData($"WHERE [{dps.Datasource.Index}]='{selectedKey}'")
                Else
                    ' Non-string index columns are cast to text so they can be compared with the
                    ' string key.
                    dt = dps.GetData($"WHERE CAST([{dps.Datasource.Index}] AS VarChar(max))='{selectedKey}'")
                End If

                dt.ExtendedProperties.Add("GUID", dps.Guid)

                ClassAreaStructureData = New ObservableCollection(Of StructuredClassNodeViewModel)

                ' Each main-class row becomes a root node. Its children are rows from connected
                ' classes, keyed by that row's index value.
                For Each dr As DataRow In dt.Rows
                    Dim nvm As StructuredClassNodeViewModel = StructuredClassNodeViewModel.CreateNodeFromData(Me, _mwViewModel, Me.StructuredClass.MainClass, Nothing, dr)
                    nvm.Connected = New ObservableCollection(Of StructuredClassNodeViewModel)

                    Dim haschild As Boolean = False
                    ' Only enabled, non-main classes contribute children. Each is matched to the
                    ' main class's connected class by GUID, ignoring case, and classes with no
                    ' match are skipped.
                    For Each usc In Me.StructuredClass.Classes.Where(Function(c) c.Enabled = True AndAlso c.IsMainClass = False)
                        Dim cc As ConnectedClass
                        cc = dps.ConnectedClasses.Where(Function(c) c.Class.Guid.Equals(usc.Guid, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                        If cc IsNot Nothing Then
                            Dim dt2 As DataTable = cc.GetData(dr(dps.Datasource.Index).ToString)
                            For Each dr2 As DataRow In dt2.Rows
                                Dim hasdata As Boolean = False
                                ' Connections is a bit set: 1 shows children, 2 equal, 4 parents.
                                ' For example, 5 shows children and parents but hides equal rows.
                                ' Any other SOLROTIAConnection value adds no node.
                                Select Case dr2("SOLROTIAConnection")
                                    Case ConnectionEnum.Child
                                        hasdata = (CInt(Me.StructuredClass.Connections) And 1) > 0
                                    Case ConnectionEnum.Parents
                                        hasdata = (CInt(Me.StructuredClass.Connections) And 4) > 0
                                    Case ConnectionEnum.Equal
                                        hasdata = (CInt(Me.StructuredClass.Connections) And 2) > 0
                                End Select

                                If hasdata = True Then
                                    Dim childNode As StructuredClassNodeViewModel = StructuredClassNodeViewModel.CreateNodeFromData(Me, _mwViewModel, usc, cc, dr2)
                                    nvm.Connected.Add(childNode)
                                    haschild = True ' wenn Daten in der Connection sind, dann auch "Linie" anzeigen
                                End If
                            Next
                        End If
                    Next

                    ' A root without children is marked empty, and one with children starts
                    ' expanded.
                    nvm.IsEmpty = Not haschild
                    If nvm.IsEmpty = False Then
                        nvm.IsExpanded = True
                    End If
                    ClassAreaStructureData.Add(nvm)
                Next

            End If
        End If
    End Sub

    Public Sub Receive(subject As SelectedClassItemChanged) Implements ISubscriber(Of SelectedClassItemChanged).Receive
        If IsStructuredClass Then
            Dim selected As String = String.Empty
            ' A Nothing item yields an empty key, which makes later reloads load nothing.
            If Not subject.SelectedClassItem Is Nothing Then
                selected = subject.SelectedClassItem(Me.StructuredClass.MainClass.Class.Datasource.Index).ToString
            End If
            If Not _selectedClassItemDpsGuid.Equals(selected) Then
                _selectedClassItemDpsGuid = selected
                ' Data that was never loaded needs no clearing. The new key is simply used by the
                ' first GetData.
                If _dataloaded = True Then
                    ClearData()
                End If
            End If
        End If
    End Sub
End Class

End Namespace
