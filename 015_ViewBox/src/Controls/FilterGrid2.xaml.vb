Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data
Imports System.Linq
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports SOLROTIA.FrameWork.EventHub
Imports ViewBox.DragDropBase
Imports ViewBox.EventHub
Imports DataTable = System.Data.DataTable

Namespace Controls
    Partial Public Class FilterGrid2
        Implements IDragSource, INotifyPropertyChanged, ISubscriber(Of GlobalEventHubs.ClearFilter)

        ''' <summary>
        ''' Debounce timer for filter edits, constructed with 500. FilterValue_OnValueChanged stops
        ''' and restarts it and stores the last changed FilterValue and its event args on it.
        ''' DoFilterDelegate stops it and uses that stored FilterValue to accept or undo the filter.
        ''' The Elapsed handler in this class only writes a log entry.
        ''' </summary>
        Private WithEvents _filterTimer As New FilterTimer(500)
        ''' <summary>
        ''' Set to True when DataFilterGrid has loaded. FilterColumnsGenerated then runs
        ''' OnLoadedCommand once and sets it back to False, so a later column rebuild does not run
        ''' the command again unless the caller asks for it.
        ''' </summary>
        Private Property AfterLoaded As Boolean = False
        ''' <summary>
        ''' Written by ItemsSourcePropertyChanged and read by DataContentGrid_AutoGeneratedColumns.
        ''' True means the filter row must be rebuilt from the new table's columns. False means the
        ''' existing filter columns are only re-linked to the regenerated content columns.
        ''' </summary>
        Private Property GenerateNewFilter As Boolean = False
        ''' <summary>
        ''' Horizontal offset of the content grid, taken in DoFilterDelegate just before data is
        ''' reloaded. It is written back to the filter grid's scroll viewer at the end of
        ''' DataContentGrid_AutoGeneratedColumns, and stays 0 until the first accepted filter.
        ''' </summary>
        Private _dataContentGridScrollViewerHorizontalPosBeforeFilter As Double = 0
        ''' <summary>
        ''' The default Point (0,0) means no drag is pending. It is set on left mouse down and reset
        ''' on mouse up and after a drag completes, so a press exactly at (0,0) cannot start a drag.
        ''' </summary>
        Private _dragDropStartPoint As Point = New Point()
        ''' <summary>
        ''' True only until ItemsSourcePropertyChanged first passes its gate. After that, the change
        ''' counter alone decides which ItemsSource changes are processed.
        ''' </summary>
        Private _isInitial As Boolean = True
        ''' <summary>
        ''' Counts ItemsSource changes since the last processed one. The first change is always
        ''' processed because _isInitial is still True. After that the gate needs a count of 2:
        ''' change two increments to 1 and is skipped, change three reaches 2 and is processed, and
        ''' the count goes back to 0.
        ''' </summary>
        Private _callCount As Integer = 0
        ''' <summary>
        ''' Holds the previous ItemsSource only when the property is cleared to Nothing, for example
        ''' by ClearValue on Unloaded. A direct swap from one table to another leaves it unchanged.
        ''' The next non-null value is compared with it to decide whether to skip or keep the filter
        ''' row.
        ''' </summary>
        Private _oldItemSourceValue As Object = Nothing
        ''' <summary>
        ''' Backing field for ContentItemsSource. It is only assigned through the property setter,
        ''' so every change raises PropertyChanged.
        ''' </summary>
        Private _contentItemsSource As Object

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            InitializeComponent()
            ' Registers for ClearFilter events from the shared hub. Receive then reacts only when
            ' the event's ViewModel is this control's DataContext.
            GlobalEventHubs.EventHub.Subscribe(Of GlobalEventHubs.ClearFilter)(Me)
        End Sub

        '*** Start CanUserAddRows Property

        Public Shared ReadOnly CanUserAddRowsProperty As DependencyProperty = DependencyProperty.Register(NameOf(CanUserAddRows), GetType(System.Boolean), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf CanUserAddRowsPropertyChanged})

        ''' <summary>
        ''' The change callback does no work, so a new value is seen only by readers of the
        ''' property.
        ''' </summary>
        Private Shared Sub CanUserAddRowsPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Registered with BindsTwoWayByDefault, so a binding without an explicit Mode writes
        ''' changes back to its source. No default value is given, so an unset value reads as False.
        ''' </summary>
        Public Property CanUserAddRows As Boolean
            Get
                Return CBool(GetValue(CanUserAddRowsProperty))
            End Get
            Set(value As Boolean)
                SetValue(CanUserAddRowsProperty, value)
            End Set
        End Property

        '*** End CanUserAddRows Property

        '*** Start DataToDrag Property

        Public Shared ReadOnly DataToDragProperty As DependencyProperty = DependencyProperty.Register(NameOf(DataToDrag), GetType(Object), GetType(FilterGrid2), New PropertyMetadata(True))

        ''' <summary>
        ''' Registered with the Boolean True as its default. An unset DataToDrag therefore is not
        ''' Nothing, and it passes the null check before a drag starts.
        ''' </summary>
        Public Property DataToDrag As Object Implements IDragSource.DataToDrag
            Get
                Return GetValue(DataToDragProperty)
            End Get
            Set(Value As Object)
                SetValue(DataToDragProperty, Value)
            End Set
        End Property

        '*** End DataToDrag Property

        '*** Start DragDataType Property

        Public Shared ReadOnly DragDataTypeProperty As DependencyProperty = DependencyProperty.Register(NameOf(DragDataType), GetType(Object), GetType(FilterGrid2), New PropertyMetadata(True))

        ''' <summary>
        ''' Its default is also the Boolean True, which is not a Type. The getter's TryCast then
        ''' returns Nothing, so no drag can start until a real Type is assigned.
        ''' </summary>
        Public Property DragDataType As Type Implements IDragSource.DragDataType
            Get
                Return TryCast(GetValue(DragDataTypeProperty), Type)
            End Get
            Set(Value As Type)
                SetValue(DragDataTypeProperty, Value)
            End Set
        End Property

        '*** End DragDataType Property

        '*** Start DragDrop Events

        Private Sub FilterGrid_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseLeftButtonDown
            ' Position relative to the root element, compared later in PreviewMouseMove against
            ' the current position to measure how far the pointer has moved.
            _dragDropStartPoint = e.GetPosition(Nothing)
        End Sub

        ''' <summary>
        ''' A drag starts only when a press was recorded, the pointer is over the cell content of
        ''' the row bound to SelectedItem, the left button is still down, and the movement is beyond
        ''' the system minimum drag distance on either axis.
        ''' </summary>
        Private Sub FilterGrid_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles Me.PreviewMouseMove

            ' Dont drags if point is empty (unusable point, Mouse down at filtergrid)
            If _dragDropStartPoint = New Point() Then
                Return
            End If

            ' Handles Me.PreviewMouseMove, so the sender is normally this control. It is passed to
            ' DoDragDrop as the drag source.
            Dim firstSender As FilterGrid2 = TryCast(sender, FilterGrid2)

            If firstSender Is Nothing Then
                Return
            End If

            ' The element directly under the pointer must have a logical parent. That parent's
            ' DataContext is what identifies the row being dragged.
            If TryCast(Input.Mouse.DirectlyOver, FrameworkElement).Parent Is Nothing Then
                Return
            End If

            ' Reference comparison. Dragging from a row that is not the bound SelectedItem does
            ' nothing, so the user must select a row before dragging it.
            If TryCast(TryCast(Input.Mouse.DirectlyOver, FrameworkElement).Parent, FrameworkElement).DataContext IsNot SelectedItem Then
                Return
            End If
            Dim position As Point = e.GetPosition(Nothing)
            ' Vector from the current position back to the start point. Only its absolute
            ' components matter.
            Dim diff As Vector = _dragDropStartPoint - position
            ' Example: start (100,50), current (103,57) gives diff (-3,-7). A drag starts if 7
            ' exceeds MinimumVerticalDragDistance, even when 3 does not exceed the horizontal
            ' minimum. And and Or here evaluate every operand.
            If (e.LeftButton = MouseButtonState.Pressed) And ((Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance) Or (Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance)) Then

                ' DragStart
                If SelectedItem IsNot Nothing AndAlso DataToDrag IsNot Nothing AndAlso DragDataType IsNot Nothing Then
                    ' The data format name is the Type's full name from ToString. A drop target
                    ' must ask for exactly that format string to get DataToDrag back.
                    Dim dragData As DataObject = New DataObject(DragDataType.ToString, DataToDrag)
                    ' DoDragDrop blocks until the drop ends. Only the Link effect is offered, so
                    ' targets accepting only Copy or Move cannot take the data.
                    DragDrop.DoDragDrop(firstSender, dragData, DragDropEffects.Link)
                    ' Cleared after the drag so further mouse moves with the button still down do
                    ' not start a second drag.
                    _dragDropStartPoint = New Point()
                End If
            End If
        End Sub

        Private Sub FilterGrid_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseUp
            ' Any mouse button release cancels a pending drag start.
            _dragDropStartPoint = New Point()
        End Sub

        '*** End DragDrop Events

        '*** Start GotFocusCommand Property

        Public Shared ReadOnly GotFocusCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(GotFocusCommand), GetType(ICommand), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf GotFocusCommandPropertyChanged})

        Private Shared Sub GotFocusCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Executed from FilterGrid_GotFocus with DataContentGrid as its parameter, and only when
        ''' CanExecute agrees.
        ''' </summary>
        Public Property GotFocusCommand As ICommand
            Get
                Return CType(GetValue(GotFocusCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(GotFocusCommandProperty, value)
            End Set
        End Property

        '*** End GotFocusCommand Property

        '*** Start GridLinesVisibility Property

        Public Shared ReadOnly GridLinesVisibilityProperty As DependencyProperty = DependencyProperty.Register(NameOf(GridLinesVisibility), GetType(DataGridGridLinesVisibility), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf GridLinesVisibilityPropertyChanged})

        Private Shared Sub GridLinesVisibilityPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' No default value is given at registration, so the unset value is the enum's default
        ''' member. The getter converts the stored value through Integer to the return type.
        ''' </summary>
        Public Property GridLinesVisibility As DataGridGridLinesVisibility
            Get
                Return CInt(GetValue(GridLinesVisibilityProperty))
            End Get
            Set(value As DataGridGridLinesVisibility)
                SetValue(GridLinesVisibilityProperty, value)
            End Set
        End Property

        '*** End GridLinesVisibility Property

        '*** Start HorizontalGridLinesBrush Property

        Public Shared ReadOnly HorizontalGridLinesBrushProperty As DependencyProperty = DependencyProperty.Register(NameOf(HorizontalGridLinesBrush), GetType(Brush), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf HorizontalGridLinesBrushPropertyChanged})

        Private Shared Sub HorizontalGridLinesBrushPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        Public Property HorizontalGridLinesBrush As Brush
            Get
                Return CType(GetValue(HorizontalGridLinesBrushProperty), Brush)
            End Get
            Set(value As Brush)
                SetValue(HorizontalGridLinesBrushProperty, value)
            End Set
        End Property

        '*** End HorizontalGridLinesBrush Property

        '*** Start IsReadOnly Property

        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsReadOnly), GetType(System.Boolean), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf IsReadOnlyPropertyChanged})

        Private Shared Sub IsReadOnlyPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        Public Property IsReadOnly As Boolean
            Get
                Return CBool(GetValue(IsReadOnlyProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property

        '*** End IsReadOnly Property

        '*** Start ItemsSource Property

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(ItemsSource), GetType(Object), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf ItemsSourcePropertyChanged})

        ''' <summary>
        ''' Decides how a new ItemsSource reaches the grids. It gates changes through the call
        ''' counter, skips re-assignment of the table that was just cleared, and sets
        ''' GenerateNewFilter by comparing old and new DataTable columns and GUIDs. It then hands
        ''' the value on to ContentItemsSource.
        ''' </summary>
        Private Shared Sub ItemsSourcePropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            ' The property is registered with FilterGrid2 as owner, so d is the FilterGrid2
            ' instance whose value changed.
            Dim filterGrid As FilterGrid2 = CType(d, FilterGrid2)
            ' Incremented on every change, including changes the gate below skips.
            filterGrid._callCount += 1

            ' Only a transition from a value to Nothing is remembered. The stored old value stays
            ' until the next clear, so it may refer to a source several changes back.
            If e.OldValue IsNot Nothing AndAlso e.NewValue Is Nothing Then
                filterGrid._oldItemSourceValue = e.OldValue
            End If

            ' Trace: the first call has _isInitial True, so the condition inside Not is False and
            ' the change is processed. Afterwards, with _isInitial False, a call leaving the count
            ' at 1 is skipped and a call reaching 2 is processed. Processing resets the count to
            ' 0.
            If Not (filterGrid._isInitial = False And filterGrid._callCount < 2) Then
                filterGrid._isInitial = False
                filterGrid._callCount = 0

                ' Returning to the same source object that was cleared before does nothing:
                ' GenerateNewFilter and ContentItemsSource keep their values. A Nothing NewValue
                ' never takes this path.
                If e.NewValue IsNot Nothing AndAlso If(filterGrid._oldItemSourceValue?.Equals(e.NewValue), False) Then
                    Return
                End If

                ' Starts from assuming a rebuild. The DataTable checks below may turn it off, and
                ' the GUID check may turn it back on.
                filterGrid.GenerateNewFilter = True

                ' The column comparison runs only when both the remembered old value and the new
                ' value are DataTables. Any other source type always rebuilds the filter row.
                If filterGrid._oldItemSourceValue IsNot Nothing AndAlso TypeOf filterGrid._oldItemSourceValue Is DataTable AndAlso TypeOf e.NewValue Is DataTable Then

                    ' Check if columns are equals
                    Dim oldSourceDataTable As DataTable = DirectCast(filterGrid._oldItemSourceValue, DataTable)
                    Dim newSourceDataTable As DataTable = DirectCast(e.NewValue, DataTable)

                    ' Columns must match in count and in name at each position. For example, old
                    ' [Id, Name] and new [Id, Name] keep the filter row, while new [Name, Id]
                    ' stops at index 0 and forces a rebuild.
                    If oldSourceDataTable.Columns.Count = newSourceDataTable.Columns.Count Then
                        Dim columnsAreEquals As Boolean = True

                        For i As Integer = 0 To oldSourceDataTable.Columns.Count - 1
                            If oldSourceDataTable.Columns(i).ColumnName.Equals(newSourceDataTable.Columns(i).ColumnName) = False Then
                                columnsAreEquals = False
                                Exit For
                            End If
                        Next

                        If columnsAreEquals = True Then
                            filterGrid.GenerateNewFilter = False
                        End If
                    End If

                    ' Check if GUIDs are equals
                    If oldSourceDataTable.ExtendedProperties.ContainsKey("GUID") AndAlso newSourceDataTable.ExtendedProperties.ContainsKey("GUID") AndAlso oldSourceDataTable.ExtendedProperties("GUID").ToString.Equals(newSourceDataTable.ExtendedProperties("GUID").ToString) = False Then
                        ' Runs after the column check. Both tables carry a "GUID" extended
                        ' property and their text differs, so the rebuild is forced even for
                        ' identical columns. If either table lacks the key, the column result
                        ' stands.
                        filterGrid.GenerateNewFilter = True
                    End If
                End If

                filterGrid.ContentItemsSource = e.NewValue
            End If
        End Sub

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        '*** End ItemsSource Property

        ' *** Start FilterItemsSource Property   

        Public Shared ReadOnly FilterItemsSourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(FilterItemsSource), GetType(Object), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf FilterItemsSourcePropertyChanged})

        Private Shared Sub FilterItemsSourcePropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

        End Sub

        Public Property FilterItemsSource As Object
            Get
                Return GetValue(FilterItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(FilterItemsSourceProperty, value)
                OnPropertyChanged(NameOf(FilterItemsSource))
            End Set
        End Property

        ''' <summary>
        ''' Plain CLR property with change notification. ItemsSourcePropertyChanged is the only
        ''' writer shown.
        ''' </summary>
        Public Property ContentItemsSource As Object
            Get
                Return _contentItemsSource
            End Get
            Set(value As Object)
                _contentItemsSource = value
                OnPropertyChanged(NameOf(ContentItemsSource))
            End Set
        End Property

        ' *** End FilterItemsSource Property

        '*** Start OnLoadedCommand Property

        Public Shared ReadOnly OnLoadedCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(OnLoadedCommand), GetType(ICommand), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf OnLoadedCommandPropertyChanged})

        Private Shared Sub OnLoadedCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Executed by FilterColumnsGenerated with DataFilterGrid as its parameter, after column
        ''' widths and display order have been linked.
        ''' </summary>
        Public Property OnLoadedCommand As ICommand
            Get
                Return CType(GetValue(OnLoadedCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(OnLoadedCommandProperty, value)
            End Set
        End Property

        '*** End OnLoadedCommand Property

        '*** Start RowDoubleClickCommand Property

        Public Shared ReadOnly RowDoubleClickCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(RowDoubleClickCommand), GetType(ICommand), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf RowDoubleClickCommandPropertyChanged, .DefaultValue = Nothing})

        Private Shared Sub RowDoubleClickCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Executed with a Nothing parameter by DataContentGrid_MouseDoubleClick. CanExecute is not
        ''' consulted, so the command has to read the selected row itself, for example through a
        ''' binding of SelectedItem.
        ''' </summary>
        Public Property RowDoubleClickCommand As ICommand
            Get
                Return CType(GetValue(RowDoubleClickCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(RowDoubleClickCommandProperty, value)
            End Set
        End Property

        '*** End RowDoubleClickCommand Property

        '*** Start RowHeaderWidth Property

        Public Shared ReadOnly RowHeaderWidthProperty As DependencyProperty = DependencyProperty.Register(NameOf(RowHeaderWidth), GetType(Global.System.Windows.GridLength), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf RowHeaderWidthPropertyChanged})

        Private Shared Sub RowHeaderWidthPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        Public Property RowHeaderWidth As Global.System.Windows.GridLength
            Get
                ' GetValue returns the boxed GridLength. Returning Nothing from a structure-typed
                ' property yields that structure's default value.
                Dim value As Object = GetValue(RowHeaderWidthProperty)

                If value Is Nothing Then
                    Return Nothing
                End If

                Return CType(value, Global.System.Windows.GridLength)
            End Get
            Set(value As Global.System.Windows.GridLength)
                SetValue(RowHeaderWidthProperty, value)
            End Set
        End Property

        '*** End RowHeaderWidth Property

        '*** Start SelectedItem Property

        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedItem), GetType(Object), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf SelectedItemPropertyChanged})

        Private Shared Sub SelectedItemPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Besides being bindable, it is scrolled into view on every selection change. The drag
        ''' logic compares it by reference with the DataContext under the pointer.
        ''' </summary>
        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property

        '*** End SelectedItem Property

        '*** Start SelectedItems Property

        Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedItems), GetType(IEnumerable(Of Object)), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .DefaultUpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged, .PropertyChangedCallback = AddressOf SelectedItemsPropertyChanged})

        ''' <summary>
        ''' Every new SelectedItems value is pushed into DataContentGrid through SetSelectedItems.
        ''' This includes the lists that DataContentGrid_SelectionChanged writes back itself.
        ''' </summary>
        Private Shared Sub SelectedItemsPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim grid As FilterGrid2 = TryCast(d, FilterGrid2)
            grid?.SetSelectedItems()
        End Sub

        ''' <summary>
        ''' DataContentGrid_SelectionChanged assigns a new List on each selection change, so this
        ''' property always holds a snapshot, not the grid's live collection.
        ''' </summary>
        Public Property SelectedItems As IEnumerable(Of Object)
            Get
                Return CType(GetValue(SelectedItemsProperty), IEnumerable(Of Object))
            End Get
            Set(value As IEnumerable(Of Object))
                SetValue(SelectedItemsProperty, value)
            End Set
        End Property

        '*** End SelectedItems Property

        '*** Start Selection Property

        Public Shared ReadOnly SelectionPropertyProperty As DependencyProperty = DependencyProperty.Register(NameOf(Selection), GetType(Selection), GetType(FilterGrid2), New PropertyMetadata(Nothing))

        ''' <summary>
        ''' Holds saved view state that survives reloads: filter values, sort column and direction,
        ''' and the selected key with its column index. DataContentGrid_AutoGeneratedColumns reads
        ''' it, and the sorting handler writes the sort part. Its metadata does not bind two-way by
        ''' default.
        ''' </summary>
        Public Property Selection As Selection
            Get
                Return CType(GetValue(SelectionPropertyProperty), Selection)
            End Get
            Set(value As Selection)
                SetValue(SelectionPropertyProperty, value)
            End Set
        End Property

        '*** End Selection Property

        '*** Start UsedFilter Property

        Public Shared ReadOnly UsedFilterProperty As DependencyProperty = DependencyProperty.Register(NameOf(UsedFilter), GetType(String), GetType(FilterGrid2), New FrameworkPropertyMetadata("") With {.DefaultUpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged, .PropertyChangedCallback = AddressOf UsedFilterPropertyChanged})

        Private Shared Sub UsedFilterPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Receives the filter expression built by ApplyFilters, with "" as default. Updates its
        ''' binding source immediately. ApplyFilters leaves it unchanged when the filter is
        ''' rejected.
        ''' </summary>
        Public Property UsedFilter As String
            Get
                Return CStr(GetValue(UsedFilterProperty))
            End Get
            Set(value As String)
                SetValue(UsedFilterProperty, value)
            End Set
        End Property

        '*** End UsedFilter Property

        '*** Start VerticalGridLinesBrush Property

        Public Shared ReadOnly VerticalGridLinesBrushProperty As DependencyProperty = DependencyProperty.Register(NameOf(VerticalGridLinesBrush), GetType(Brush), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf VerticalGridLinesBrushPropertyChanged})

        Private Shared Sub VerticalGridLinesBrushPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        Public Property VerticalGridLinesBrush As Brush
            Get
                Return CType(GetValue(VerticalGridLinesBrushProperty), Brush)
            End Get
            Set(value As Brush)
                SetValue(VerticalGridLinesBrushProperty, value)
            End Set
        End Property

        '*** End VerticalGridLinesBrush Property

        '*** Start ReloadDataCommand Property

        Public Shared ReadOnly ReloadDataCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(ReloadDataCommand), GetType(ICommand), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf ReloadDataCommandPropertyChanged})

        Private Shared Sub ReloadDataCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Executed with a Nothing parameter by DoFilterDelegate after a filter is accepted, and
        ''' only when CanExecute(Nothing) is True.
        ''' </summary>
        Public Property ReloadDataCommand As ICommand
            Get
                Return CType(GetValue(ReloadDataCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(ReloadDataCommandProperty, value)
            End Set
        End Property

        '*** End ReloadDataCommand Property

        '*** Start FilterdListItemsCommand Property

        Public Shared ReadOnly FilterdListItemsCommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(FilterdListItemsCommand), GetType(ICommand), GetType(FilterGrid2), New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True, .PropertyChangedCallback = AddressOf FilterdListItemsCommandPropertyChanged})

        Private Shared Sub FilterdListItemsCommandPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Executed with a FilterdList request and no CanExecute check. The handler is expected to
        ''' fill ListItems, which FilterValue_OnUpdateSelectionList then copies into the selection
        ''' list.
        ''' </summary>
        Public Property FilterdListItemsCommand As ICommand
            Get
                Return CType(GetValue(FilterdListItemsCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(FilterdListItemsCommandProperty, value)
            End Set
        End Property

        '*** End FilterdListItemsCommand Property

        ''' <summary>
        ''' FilterGrid loaded event. Set focus.
        ''' </summary>
        ''' <param name="sender">Sender object.</param>
        ''' <param name="e">Event arguments.</param>
        ''' <remarks></remarks>
        Private Sub FilterGrid_OnLoaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

            ' Focusing the control raises GotFocus, which moves focus on to DataContentGrid when
            ' no inner element has focus.
            Focus()

        End Sub

        ''' <summary>
        ''' FilterGrid unloaded event. Clear all data.
        ''' </summary>
        ''' <param name="sender">Sender object.</param>
        ''' <param name="e">Event arguments.</param>
        ''' <remarks></remarks>
        Private Sub FilterGrid_OnUnloaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded

            ' Clear data
            ClearValue(ItemsSourceProperty)

        End Sub

        ''' <summary>
        ''' GotFocus bubbles from inner elements too. The content grid is only focused when no
        ''' visual descendant already holds focus, so focus inside the filter row is not taken away.
        ''' </summary>
        Private Sub FilterGrid_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus

            ' FindFocusedChild walks the visual tree depth first. Nothing means no
            ' FrameworkElement below this control has focus.
            If FindFocusedChild(Me) Is Nothing Then
                DataContentGrid.Focus()
            End If

            ' The command receives DataContentGrid, not this control, as its parameter.
            If GotFocusCommand IsNot Nothing AndAlso GotFocusCommand.CanExecute(DataContentGrid) Then
                GotFocusCommand.Execute(DataContentGrid)
            End If

        End Sub

        ''' <summary>
        ''' Setzt das DataGrid als CommandParameter der Items des ContextMenu
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub FilterGrid_OnContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles Me.ContextMenuOpening

            ' Just before the menu opens, each MenuItem gets DataFilterGrid as its
            ' CommandParameter. Entries that are not MenuItems, such as separators, are skipped.
            ' Nested submenu items are not visited.
            For Each menuEntry As Object In ContextMenu.Items
                Dim item As MenuItem = TryCast(menuEntry, MenuItem)
                If item IsNot Nothing Then
                    item.CommandParameter = DataFilterGrid
                End If
            Next

        End Sub

        ''' <summary>
        ''' Depth-first search returning the first visual descendant that is a focused
        ''' FrameworkElement. A child that is not a FrameworkElement becomes Nothing, and the
        ''' recursive call returns Nothing at once, so that child's subtree is never searched.
        ''' </summary>
        Private Shared Function FindFocusedChild(ByVal parent As DependencyObject) As FrameworkElement
            If parent IsNot Nothing Then
                ' walk visual children of parent
                For childIndx As Integer = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
                    Dim child As FrameworkElement = TryCast(VisualTreeHelper.GetChild(parent, childIndx), FrameworkElement)
                    If child IsNot Nothing AndAlso child.IsFocused Then
                        Return child
                    Else
                        ' Recursion with a Nothing argument skips the If block and returns
                        ' Nothing.
                        Dim grandChild As FrameworkElement = FindFocusedChild(child)
                        If grandChild IsNot Nothing Then
                            Return grandChild
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function

#Region "DataFilterGrid Mouse Drop and Drag Methods"

        ''' <summary>
        ''' Handles the loaded event of the filter grid.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataFilterGrid_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles DataFilterGrid.Loaded

            ' Focus goes to the filter row. The flag makes the next FilterColumnsGenerated call
            ' run OnLoadedCommand.
            DataFilterGrid.Focus()
            AfterLoaded = True

        End Sub

        ''' <summary>
        ''' Handles preview key down to manage F2 and Enter events
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataFilterGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles DataFilterGrid.PreviewKeyDown

            ' Enter queues an immediate filter run and is marked handled so the DataGrid's own
            ' Enter handling does not run. F2 is swallowed entirely, so it neither begins cell
            ' editing nor filters.
            Select Case e.Key

                Case Key.Enter
                    DoFilter()
                    e.Handled = True
                Case Key.F2
                    e.Handled = True

            End Select

        End Sub

        ''' <summary>
        ''' Rebuilds DataFilterGrid's columns from the FilterValues of the first Filter in
        ''' FilterItemsSource. It skips invisible columns and picks a column type per value, then
        ''' calls FilterColumnsGenerated to link widths and order to the content grid.
        ''' </summary>
        Private Sub GenerateFilterColumns()
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GenerateFilterColumns: Enter")

            ' Cleared first. When there is no current filter, the filter row stays empty and
            ' FilterColumnsGenerated is not called.
            DataFilterGrid.Columns.Clear()

            ' Define filter bindings
            Dim currentFilter As Filter = TryCast(FilterItemsSource, ObservableCollection(Of Filter))?.Item(0)
            ' Only an ObservableCollection(Of Filter) is read, and only its first Filter.
            If currentFilter Is Nothing Then
                Exit Sub
            End If

            ' Generate Columns
            For Each fv As FilterValue In currentFilter.FilterValues
                ' These are the same extended properties that DataGrid_OnAutoGeneratingColumn uses
                ' to cancel hidden content columns. That keeps both grids' column sets aligned for
                ' the name and SortMemberPath matching used elsewhere.
                If fv.ExtendedProperties("Visible") = False Then
                    Continue For
                End If

                Dim filterColumn As DataGridColumn
                ' Select Case True takes the first matching case. For example, a Boolean column
                ' with a selection list gets a combo-box column, because the selection-list test
                ' comes before the Boolean test.
                Select Case True
                    Case fv.ExtendedProperties("Icon") = True
                        ' The icon column gets only a header and a sort path, with no binding to
                        ' the FilterValues.
                        filterColumn = New DataGridTemplateColumn() With {.Header = fv.Caption, .SortMemberPath = fv.ColumnName}
                    Case fv.ExtendedProperties("SelectionList") <> Column.SelectionListEnum.None
                        ' Every bound filter column binds to the row item's "FilterValues".
                        ' FilterConverter gets the column name as its parameter to choose the
                        ' matching value.
                        filterColumn = New DataFilterGridComboBoxColumn() With {.Header = fv.Caption, .SortMemberPath = fv.ColumnName, .Binding = New Binding("FilterValues") With {.Converter = New FilterConverter(), .ConverterParameter = fv.ColumnName}}
                    Case fv.DataType Is GetType(Boolean)
                        filterColumn = New DataGridCheckBoxColumn() With {.Header = fv.Caption, .SortMemberPath = fv.ColumnName, .Binding = New Binding("FilterValues") With {.Converter = New FilterConverter(), .ConverterParameter = fv.ColumnName}}
                    Case Else
                        filterColumn = New DataFilterGridTextColumn() With {.Header = fv.Caption, .SortMemberPath = fv.ColumnName, .Binding = New Binding("FilterValues") With {.Converter = New FilterConverter(), .ConverterParameter = fv.ColumnName}}
                End Select

                DataGridColumnUtil.SetName(filterColumn, fv.ColumnName)
                DataFilterGrid.Columns.Add(filterColumn)
            Next

            ' Add bindings for width
            FilterColumnsGenerated()

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GenerateFilterColumns: Exit")
        End Sub

        ''' <summary>
        ''' Links each filter column to the content column with the same SortMemberPath. Width is
        ''' bound two-way and display index one-way, and filter columns get display indices in
        ''' ascending "Order". It then optionally runs OnLoadedCommand.
        ''' </summary>
        Private Sub FilterColumnsGenerated(Optional loadColumnSort As Boolean = False)
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.FilterColumnsGenerated: Enter")

            ' Define filter bindings
            Dim currentFilter As Filter = TryCast(FilterItemsSource, ObservableCollection(Of Filter))?.Item(0)
            If currentFilter IsNot Nothing Then
                ' Next display index to assign, counting up from 0 in "Order" sequence.
                Dim displayIndex As Integer = 0
                ' Inner join. Filter columns without a FilterValue of the same name are left out,
                ' and so is any FilterValue without a column. The icon template column takes part
                ' because its SortMemberPath is the column name.
                Dim joinedColumns = From column As DataGridColumn In DataFilterGrid.Columns
                                    Join fv As FilterValue In currentFilter.FilterValues On column.SortMemberPath Equals fv.ColumnName
                                    Select column, datacolumn = fv
                ' FilterValues without an "Order" extended property are excluded. Their columns
                ' get no width or order binding and keep their current display index.
                Dim orderedColums = From c In joinedColumns
                                    Where c.datacolumn.ExtendedProperties("Order") IsNot Nothing
                                    Order By c.datacolumn.ExtendedProperties("Order")
                                    Select c

                For Each dg In orderedColums
                    ' Content columns are matched by SortMemberPath. A filter column with no match
                    ' is skipped and does not use up a display index.
                    Dim targetColumn = (From col In DataContentGrid.Columns
                                        Where col.SortMemberPath.Equals(dg.column.SortMemberPath)).FirstOrDefault
                    If targetColumn IsNot Nothing Then

                        ' Bind filterColumn.Width to contentColumn.Width
                        Dim bindingWidth = New Binding() With {.Mode = BindingMode.TwoWay, .Source = dg.column, .Path = New PropertyPath(DataGridColumn.WidthProperty)}
                        ' The binding is set on the content column with the filter column as its
                        ' source. Two-way mode means resizing either column resizes the other.
                        BindingOperations.SetBinding(targetColumn, DataGridColumn.WidthProperty, bindingWidth)

                        ' Bind filterColumn.DisplayIndex to contentColumn.DisplayIndex
                        Dim bindingDisplayIndex = New Binding() With {.Mode = BindingMode.OneWay, .Source = dg.column, .Path = New PropertyPath(DataGridColumn.DisplayIndexProperty)}
                        ' The content column follows the filter column's DisplayIndex one way.
                        ' DataFilterGrid_OnColumnDisplayIndexChanged also copies user reordering
                        ' across.
                        BindingOperations.SetBinding(targetColumn, DataGridColumn.DisplayIndexProperty, bindingDisplayIndex)
                        ' Assigned after binding so the value flows to the content column.
                        ' Example: "Order" values 2, 1 and 3 give the columns ordered 1, 2 and 3
                        ' the indices 0, 1 and 2.
                        dg.column.DisplayIndex = displayIndex
                        displayIndex = displayIndex + 1
                    End If
                Next
            End If

            If OnLoadedCommand IsNot Nothing AndAlso (AfterLoaded Or loadColumnSort) Then
                If OnLoadedCommand.CanExecute(DataFilterGrid) Then
                    OnLoadedCommand.Execute(DataFilterGrid)
                End If
                ' Cleared even when CanExecute refused, so a later regeneration does not retry the
                ' command unless loadColumnSort is set.
                AfterLoaded = False
            End If

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.FilterColumnsGenerated: Exit")
        End Sub

        ''' <summary>
        ''' Handles the selected event of the filter grid cells.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataFilterGrid_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs)

        End Sub

        ''' <summary>
        ''' Sortiere alle Daten bei Spaltenaufforderung.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataFilterGrid_OnSorting(sender As Object, e As DataGridSortingEventArgs) Handles DataFilterGrid.Sorting

            ' Toggles from the filter column's current direction. Ascending becomes Descending,
            ' and Descending or no direction becomes Ascending, so a first click on an unsorted
            ' column sorts ascending.
            Dim sortDirection As ListSortDirection = If(e.Column.SortDirection = ListSortDirection.Ascending, ListSortDirection.Descending, ListSortDirection.Ascending)
            ' Sorting is keyed by the name set through DataGridColumnUtil.SetName, not by the
            ' SortMemberPath of the clicked column.
            Dim columnName As String = DataGridColumnUtil.GetName(e.Column)
            ' Saved into Selection so DataContentGrid_AutoGeneratedColumns can re-apply the same
            ' sort after the data is reloaded.
            If Selection IsNot Nothing Then
                Selection.SortColumnName = columnName
                Selection.SortColumnDirection = sortDirection
            End If

            SortColumn(columnName, sortDirection)

        End Sub

        ''' <summary>
        ''' Sorts the content grid by a single column found by name. It replaces any previous sort
        ''' description, clears the direction arrows of all content columns and sets the arrow only
        ''' on the target, then refreshes the items.
        ''' </summary>
        Private Sub SortColumn(colName As String, direction As ListSortDirection)

            Dim contentColumn As DataGridColumn = (From col In DataContentGrid.Columns
                                                   Where DataGridColumnUtil.GetName(col).Equals(colName)).FirstOrDefault()
            ' No content column has that name, for example when the column was hidden through its
            ' "Visible" property. Nothing is sorted and existing sort state is kept.
            If contentColumn Is Nothing Then
                Return
            End If

            ' Clearing first keeps exactly one sort description. Earlier sorts are not kept as
            ' secondary keys.
            DataContentGrid.Items.SortDescriptions.Clear()
            DataContentGrid.Items.SortDescriptions.Add(New SortDescription(contentColumn.SortMemberPath, direction))

            For Each item In DataContentGrid.Columns
                item.SortDirection = Nothing
            Next
            contentColumn.SortDirection = direction

            ' Refresh re-evaluates the view so the new sort description takes effect.
            DataContentGrid.Items.Refresh()
        End Sub

        ''' <summary>
        ''' Copies a filter column reorder onto the content grid. It is skipped while either grid
        ''' has no columns or the column counts differ, for example during regeneration. Single
        ''' requires exactly one content column with the same SortMemberPath.
        ''' </summary>
        Private Sub DataFilterGrid_OnColumnDisplayIndexChanged(sender As Object, e As DataGridColumnEventArgs) Handles DataFilterGrid.ColumnDisplayIndexChanged
            If DataFilterGrid.Columns.Count = 0 Or DataFilterGrid.Columns.Count <> DataContentGrid.Columns.Count Then
                Exit Sub
            End If
            Dim col = (From contentCol In DataContentGrid.Columns
                       Where e.Column.SortMemberPath.Equals(contentCol.SortMemberPath)).Single
            col.DisplayIndex = e.Column.DisplayIndex
        End Sub

        ''' <summary>
        ''' Load selection list.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">EventArgs.</param>
        ''' <remarks></remarks>
        Private Sub FilterValue_OnUpdateSelectionList(sender As Object, e As EventArgs)

            ' Refills the selection list of the FilterValue that raised the event. The list starts
            ' with an empty entry, then takes the items returned by FilterdListItemsCommand. The
            ' handler is attached to each FilterValue in DataContentGrid_AutoGeneratedColumns.
            Dim changedValue As FilterValue = TryCast(sender, FilterValue)
            If changedValue Is Nothing Then
                Exit Sub
            End If

            ' Load selection list
            Dim table As DataTable = TryCast(ItemsSource, DataTable)
            ' The matching DataColumn supplies the "SelectionList" mode that decides whether other
            ' filters narrow the list.
            Dim tableColumn As DataColumn = (From c In table.Columns.OfType(Of DataColumn)() Where c.ColumnName = changedValue.ColumnName).FirstOrDefault
            ' Clearing first prevents duplicates from earlier loads. The empty string is always
            ' the first entry.
            changedValue.SelectionList.Clear()
            changedValue.SelectionList.Add("") 'Add an empty selection item

            ' Get data for selectionlist and bind to filter column
            Dim fileldName As String = changedValue.ColumnName
            ' Request object passed to FilterdListItemsCommand. Only ColumnName and, in Distinct
            ' mode, Filter are set here.
            Dim filterdList As New FilterdList() With {.ColumnName = fileldName}

            ' All sets no Filter, so the list is requested unfiltered. Distinct passes the other
            ' columns' current filters, ignoring this column, so its own entry does not narrow its
            ' choices. Example: Name holding "Sm*" gives "WHERE [Name] LIKE 'Sm%'" for a string
            ' column.
            Select Case tableColumn.ExtendedProperties("SelectionList")
                Case Column.SelectionListEnum.All
                Case Column.SelectionListEnum.Distinct
                    Dim listFilter As String = GetFilter(table, fileldName)
                    ' The "WHERE " prefix is added only to a non-blank expression. Otherwise the
                    ' Filter stays empty.
                    listFilter = If(String.IsNullOrWhiteSpace(listFilter), listFilter, "WHERE " & listFilter)
                    filterdList.Filter = listFilter
            End Select

            ' Get items
            If FilterdListItemsCommand IsNot Nothing Then
                ' The command fills ListItems synchronously. Without a command the list holds only
                ' the empty entry.
                FilterdListItemsCommand.Execute(filterdList)

                If filterdList.ListItems IsNot Nothing Then

                    ' Bind items
                    For Each listItem In filterdList.ListItems
                        ' Items are trimmed. Blank ones are skipped so the leading empty entry
                        ' stays the only blank. Other duplicates are added as the command returns
                        ' them.
                        Dim itemValue As String = listItem.ToString.Trim
                        If Not String.IsNullOrEmpty(itemValue) Then
                            changedValue.SelectionList.Add(itemValue)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each value change restarts the debounce timer and replaces the stored FilterValue and
        ''' args. Only the most recently changed value is remembered for the later accept or undo.
        ''' </summary>
        Private Sub FilterValue_OnValueChanged(ByVal sender As Object, e As FilterValueChangedEventArgs)
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.FilterValue_OnValueChanged: Timer restart ({e.ColumnName} old:{e.OldValue?.ToString} new:{e.NewValue?.ToString}")

            ' Restart timer on value changed
            _filterTimer.Stop()
            ' The handler is attached only to FilterValue events, so the sender can be converted
            ' directly.
            _filterTimer.FilterValue = CType(sender, FilterValue)
            _filterTimer.FilterValueChangedEventArgs = e
            _filterTimer.Start()
        End Sub

        Private Sub _filterTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _filterTimer.Elapsed
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2._filterTimer_Elapsed")
        End Sub

        ''' <summary>
        ''' Queued on the dispatcher so the filter runs on the UI thread after the current input
        ''' handler returns. Enter in the filter row and ClearFilter both come through here.
        ''' </summary>
        Private Sub DoFilter()
            Dispatcher.BeginInvoke(Sub() DoFilterDelegate(_filterTimer))
        End Sub

        ''' <summary>
        ''' Stops the timer, then validates the filter with ApplyFilters. A rejected filter beeps
        ''' and undoes the last changed value. An accepted one records the scroll offset, accepts
        ''' the value and executes ReloadDataCommand.
        ''' </summary>
        Private Sub DoFilterDelegate(filterTimer As FilterTimer)
            filterTimer.Stop()
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Enter")

            If (ApplyFilters() = False) Then
                LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Cancel filter")
                ' If filter is invalid, reset filter and use old value
                Beep()
                ' Only the FilterValue stored by the last ValueChanged is undone. It is Nothing
                ' when no value has changed since the control was created, and then nothing is
                ' undone.
                filterTimer.FilterValue?.UndoFilter()
            Else
                LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Filter ok")

                ' Get position for later restore
                _dataContentGridScrollViewerHorizontalPosBeforeFilter = FindVisualChild(Of ScrollViewer)(DataContentGrid).HorizontalOffset

                LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Accept filter")
                ' Accept filter
                filterTimer.FilterValue?.AcceptFilter()

                ' Reload data
                If ReloadDataCommand IsNot Nothing AndAlso ReloadDataCommand.CanExecute(Nothing) Then
                    LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Reload data")
                    ' ApplyFilters has already stored the new expression in UsedFilter, so the
                    ' command can read it.
                    ReloadDataCommand.Execute(Nothing)
                End If
            End If

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DoFilter: Exit")
        End Sub
#End Region

#Region "DataContentGrid"

        ''' <summary>
        ''' Bind/unbind filter grid width to the target grid visible width
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataContentGrid_OnSizeChanged(sender As Object, e As SizeChangedEventArgs) Handles DataContentGrid.SizeChanged

            ' The filter grid gets a right margin equal to the vertical scroll bar width while the
            ' content grid shows one, so its columns stay aligned above the content columns.
            Dim scroll As ScrollViewer = FindVisualChild(Of ScrollViewer)(CType(sender, DependencyObject))
            ' If no ScrollViewer is found, the null-conditional comparison is not True, and the
            ' margin falls back to 0.
            If scroll?.ComputedVerticalScrollBarVisibility = Visibility.Visible Then
                DataFilterGrid.Margin = New Thickness(0, 0, SystemParameters.VerticalScrollBarWidth, 0)
            Else
                DataFilterGrid.Margin = New Thickness(0)
            End If

        End Sub

        ''' <summary>
        ''' Search for an elements of a certain type in the visual tree.
        ''' </summary>
        ''' <typeparam name="TChildItem">The type of element to find.</typeparam>
        ''' <param name="obj">The parent element.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function FindVisualChild(Of TChildItem As DependencyObject)(ByVal obj As DependencyObject) As TChildItem
            ' Depth-first, pre-order search that returns the first descendant of the requested
            ' type, or Nothing. An exception at any level is logged and ends the search at that
            ' level, which then counts as no match.
            Try
                For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(obj) - 1
                    Dim child As DependencyObject = VisualTreeHelper.GetChild(obj, i)

                    If child IsNot Nothing AndAlso TypeOf child Is TChildItem Then
                        Return CType(child, TChildItem)
                    Else
                        Dim childOfChild As TChildItem = FindVisualChild(Of TChildItem)(child)

                        If childOfChild IsNot Nothing Then
                            Return childOfChild
                        End If
                    End If
                Next
            Catch ex As Exception
                LogHelper.Log(LogHelper.LogLevel.Error, "ViewBox.Gui.WPF.FilterGrid2.FindVisualChild: ERROR", ex)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Setze die Spalten-Bindungen zur DataContentGrid
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DataGrid_OnAutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs) Handles DataContentGrid.AutoGeneratingColumn

            Dim boundColumn As DataGridBoundColumn = TryCast(e.Column, DataGridBoundColumn)
            ' This only runs when the content grid's ItemsSource is a DataView. Otherwise columns
            ' are generated unchanged and untagged.
            Dim view As DataView = TryCast(TryCast(sender, DataGrid).ItemsSource, DataView)

            If view IsNot Nothing AndAlso boundColumn IsNot Nothing Then
                Dim tableColumn As DataColumn = view.Table.Columns.OfType(Of DataColumn).FirstOrDefault(Function(c) c.ColumnName = e.PropertyName)
                If tableColumn IsNot Nothing Then
                    ' Cancelled columns never appear in the content grid. GenerateFilterColumns
                    ' skips the same columns, so the column counts of both grids can match.
                    If tableColumn.ExtendedProperties("Visible") = False Then
                        e.Cancel = True
                    ElseIf tableColumn.ExtendedProperties("Icon") = True Then
                        ' The replacement keeps the generated column's SortMemberPath, so width,
                        ' order and sort linking by SortMemberPath still find it. If the
                        ' "ImageCell" resource is missing, CellTemplate is Nothing.
                        Dim imageColumn = New DataGridImageColumn() With {.Header = tableColumn.Caption, .CellTemplate = TryCast(TryFindResource("ImageCell"), DataTemplate), .SortMemberPath = e.Column.SortMemberPath}
                        e.Column = imageColumn
                    Else
                        boundColumn.Header = tableColumn.Caption
                    End If

                    ' Runs for replaced and cancelled columns alike. SortColumn relies on this
                    ' name to find the column.
                    DataGridColumnUtil.SetName(e.Column, tableColumn.ColumnName)
                    Dim textColumn As DataGridTextColumn = TryCast(e.Column, DataGridTextColumn)
                    If textColumn IsNot Nothing Then
                        ' Sets the binding's ConverterCulture to the thread's current culture for
                        ' number and value formatting, instead of the culture from the element's
                        ' Language.
                        Dim nfi As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                        CType(textColumn.Binding, Binding).ConverterCulture = nfi
                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Generate filter columns.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">Arguments.</param>
        ''' <remarks></remarks>
        Private Sub DataContentGrid_AutoGeneratedColumns(sender As Object, e As EventArgs) Handles DataContentGrid.AutoGeneratedColumns

            ' Runs after the content grid has generated its columns for new data. It rebuilds or
            ' re-links the filter row, restores the saved filter, selection and sort from
            ' Selection, and then aligns the horizontal scrolling of the two grids.
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Enter")

            Dim selectedRow As System.Data.DataRowView = Nothing
            Dim selectedRows As New List(Of DataRowView)

            Dim contentGrid As DataGrid = CType(sender, DataGrid)

            ' The flag set by ItemsSourcePropertyChanged decides between a full filter rebuild and
            ' only re-linking the existing filter columns.
            If GenerateNewFilter Then

                ' Leaving here also skips the selection, sort and scroll restore below.
                If ItemsSource Is Nothing Then
                    Exit Sub
                End If

                ' Release old filter events
                If FilterItemsSource IsNot Nothing Then
                    ' Old FilterValues are detached so discarded values can no longer restart the
                    ' timer or refill selection lists.
                    Dim filters = TryCast(FilterItemsSource, ObservableCollection(Of Filter))
                    If filters IsNot Nothing Then
                        For Each fi As Filter In filters
                            For Each fv As FilterValue In fi.FilterValues
                                RemoveHandler fv.ValueChanged, AddressOf FilterValue_OnValueChanged
                                RemoveHandler fv.UpdateSourceListEvent, AddressOf FilterValue_OnUpdateSelectionList
                            Next
                        Next
                    End If
                End If

                ' Setze FilterItemsSource neu auf
                FilterItemsSource = New ObservableCollection(Of Filter)()

                ' Neues FilterDatenObject
                Dim filterItem As New Filter()

                ' Default Filter loaded
                Dim hasFilter As Boolean = False
                ' Hat ItemSource  Daten?
                For Each dc As DataColumn In (CType(ItemsSource, DataTable)).Columns

                    ' Add FilterValue to filter
                    Dim fv As New FilterValue() With {.Caption = dc.Caption, .ColumnName = dc.ColumnName, .DataType = dc.DataType, .ExtendedProperties = dc.ExtendedProperties}
                    ' For columns with a selection list, the FilterValue's DataType becomes
                    ' Object(), replacing the column's own type.
                    If dc.ExtendedProperties("SelectionList") <> Column.SelectionListEnum.None Then
                        fv.DataType = GetType(Object())
                    End If

                    ' A saved value with the same column name is copied into the new FilterValue.
                    ' hasFilter records that at least one such value was restored.
                    If Selection IsNot Nothing AndAlso Selection.FilteredItems IsNot Nothing Then
                        Dim found As FilterValue = (From f As FilterValue In Selection.FilteredItems Where f.ColumnName.Equals(fv.ColumnName)).FirstOrDefault
                        If found IsNot Nothing Then
                            ' The value is set before the handlers are attached, so restoring it
                            ' does not reach FilterValue_OnValueChanged or restart the timer.
                            fv.Value = found.Value
                            hasFilter = True
                        End If
                    End If

                    AddHandler fv.ValueChanged, AddressOf FilterValue_OnValueChanged
                    AddHandler fv.UpdateSourceListEvent, AddressOf FilterValue_OnUpdateSelectionList

                    filterItem.FilterValues.Add(fv)
                Next

                ' Add filter to filteritemsource
                FilterItemsSource.Add(filterItem)

                ' GenerateFilterColumns
                GenerateFilterColumns()
                ' Cleared after the rebuild, so later column generations with the same data only
                ' re-link columns.
                GenerateNewFilter = False

                ' The result of ApplyFilters is not checked and no reload is triggered here. On
                ' success UsedFilter holds the restored expression, and on failure it keeps its
                ' previous value.
                If hasFilter Then 'Filter found in table selection filter list
                    ' ApplyFilters
                    ApplyFilters()
                End If
            Else
                ' The content columns are newly created, so the filter columns' width and order
                ' bindings are set up again. Passing True also runs OnLoadedCommand.
                If DataFilterGrid.Columns.Count > 0 Then
                    FilterColumnsGenerated(True)
                End If
            End If

            ' Selection.SelectedItem is the text of a key value, and Selection.Index is the column
            ' it is read from.
            If Selection IsNot Nothing AndAlso String.IsNullOrEmpty(Selection.SelectedItem) = False Then
                ' Find selected item in table
                Try
                    If (contentGrid Is Nothing) Then
                        LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: DataContendGrid Is Nothing")
                    Else
                        If (contentGrid.Items Is Nothing) Then
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: DataContendGrid.Items Is Nothing")
                        Else
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: SelectedItem={Selection.SelectedItem}")
                            ' Picks the first row whose value in that column, as text, equals the
                            ' saved key. Items that are not DataRowViews cause an exception, which
                            ' the Catch below logs.
                            selectedRow = (From r As System.Data.DataRowView In contentGrid.Items.Cast(Of Object)
                                           Where r(Selection.Index).ToString.Equals(Selection.SelectedItem)).FirstOrDefault

                            ' Find selected rows in table
                            contentGrid.SelectedItems.Clear()
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Build selection list")
                            ' Collects every row whose key value, converted with CStr, is in
                            ' Selection.SelectedItems. These rows are added after the single
                            ' selection is restored.
                            For Each r As System.Data.DataRowView In (From row As System.Data.DataRowView In contentGrid.Items.Cast(Of Object)
                                                                      Where Selection.SelectedItems.Contains(CStr(row.Row(Selection.Index))))
                                selectedRows.Add(r)
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' A failure here leaves selectedRow and selectedRows as collected so far. The
                    ' restore below still runs.
                    LogHelper.Log(LogHelper.LogLevel.Error, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: ERROR in resolve rows for selection.", ex)
                End Try
            End If

            ' Re-applies the saved sort to the content grid unless no column name is saved or the
            ' saved direction is -1.
            If Selection IsNot Nothing AndAlso String.IsNullOrEmpty(Selection.SortColumnName) = False AndAlso Selection.SortColumnDirection <> -1 Then
                SortColumn(Selection.SortColumnName, Selection.SortColumnDirection)
                ' The filter column's arrow is set only if it shows none, so an arrow already
                ' present on the filter row is left unchanged.
                Dim filterCol As DataGridColumn = DataFilterGrid.Columns.FirstOrDefault(Function(c) DataGridColumnUtil.GetName(c).Equals(Selection.SortColumnName))
                If filterCol IsNot Nothing Then
                    If filterCol.SortDirection Is Nothing Then
                        filterCol.SortDirection = Selection.SortColumnDirection
                    End If
                End If
            End If

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Restore selection")

            ' Select (multiple) row(s)
            Try
                ' The saved row is selected when found. Otherwise the first row is selected
                ' whenever there are rows.
                If selectedRow IsNot Nothing Then
                    ' Select row
                    contentGrid.SelectedItem = selectedRow
                ElseIf contentGrid.Items.Count > 0 Then
                    ' Auswahl path exists, select first row
                    contentGrid.SelectedIndex = 0
                End If

                ' Additional saved rows are added unless already selected. Each Add raises
                ' SelectionChanged, which copies the selection into SelectedItems.
                If selectedRows.Count > 0 Then
                    LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Selection list count={selectedRows.Count}")
                    For Each row As DataRowView In selectedRows
                        If contentGrid.SelectedItems.Contains(row) = False Then
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Select row")
                            contentGrid.SelectedItems.Add(row)
                        End If
                    Next
                End If

            Catch ex As Exception
                LogHelper.Log(LogHelper.LogLevel.Error, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: ERROR in select rows", ex)
            End Try

            ' Join grid scroll bar.
            Try
                ' Make sure that even with no records, column headers are visible
                Dim scrollBarVisibility As ScrollBarVisibility
                ' With rows present, the filter grid's own horizontal scroll bar is hidden. With
                ' no rows it is set to Auto, so the filter row can still be scrolled.
                If (DataContentGrid.Items.Count = 0) Then
                    scrollBarVisibility = ScrollBarVisibility.Auto
                Else
                    scrollBarVisibility = ScrollBarVisibility.Hidden
                End If

                ' The filter grid's scroll viewer supplies the offset for the content grid. It is
                ' then scrolled to the offset saved before filtering.
                Dim dataFilterGridScrollViewer As ScrollViewer = FindVisualChild(Of ScrollViewer)(DataFilterGrid)

                ' Only a change of visibility acts. When switching to Hidden, the content grid is
                ' first scrolled to the filter grid's current offset so both start aligned.
                If DataFilterGrid.HorizontalScrollBarVisibility <> scrollBarVisibility Then
                    If scrollBarVisibility = ScrollBarVisibility.Hidden Then
                        FindVisualChild(Of ScrollViewer)(DataContentGrid).ScrollToHorizontalOffset(dataFilterGridScrollViewer.HorizontalOffset)
                        DataFilterGrid.HorizontalScrollBarVisibility = ScrollBarVisibility.Hidden
                    Else
                        DataFilterGrid.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto
                    End If
                End If

                ' The offset saved by DoFilterDelegate, or 0 before the first accepted filter.
                dataFilterGridScrollViewer.ScrollToHorizontalOffset(_dataContentGridScrollViewerHorizontalPosBeforeFilter)
            Catch ex As Exception
                ' A missing scroll viewer or any other error here is logged, and the scroll
                ' alignment is left as it is.
                LogHelper.Log(LogHelper.LogLevel.Error, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: ERROR in setting scrollbar", ex)
            End Try

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.DataContentGrid_AutoGeneratedColumns: Exit")
        End Sub

        ''' <summary>
        ''' Runs the command only for a double-click on an element whose logical parent is a
        ''' DataGridCell, with exactly one selected item that is a DataRowView. Headers, scroll bars
        ''' and multi-row selections are ignored.
        ''' </summary>
        Private Sub DataContentGrid_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles DataContentGrid.MouseDoubleClick
            If RowDoubleClickCommand IsNot Nothing Then
                Dim targetElement = e.MouseDevice.DirectlyOver
                If targetElement IsNot Nothing AndAlso TypeOf targetElement Is FrameworkElement AndAlso TypeOf DirectCast(targetElement, FrameworkElement).Parent Is DataGridCell Then
                    Dim grid As DataGrid = TryCast(sender, DataGrid)
                    If grid IsNot Nothing AndAlso grid.SelectedItems IsNot Nothing AndAlso grid.SelectedItems.Count = 1 AndAlso TypeOf grid.SelectedItem Is DataRowView Then
                        RowDoubleClickCommand.Execute(Nothing)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Scrolls the bound SelectedItem into view, which may differ from the grid's own selected
        ''' item, then publishes a snapshot of the grid's selection to SelectedItems.
        ''' </summary>
        Private Sub DataContentGrid_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles DataContentGrid.SelectionChanged
            Dim grid As DataGrid = TryCast(sender, DataGrid)

            If grid IsNot Nothing Then
                If SelectedItem IsNot Nothing Then
                    grid.ScrollIntoView(SelectedItem)
                End If

                ' ToList makes a new list each time. A new reference always counts as a changed
                ' value, so the SelectedItems callback runs on every selection change.
                Dim selectedList = grid.SelectedItems.Cast(Of Object).ToList
                SelectedItems = selectedList
            End If
        End Sub

        ''' <summary>
        ''' Pushes an externally set SelectedItems into the content grid, but only while the grid
        ''' has nothing selected. When the grid already has a selection, including the echo from
        ''' SelectionChanged, it returns at once, which stops the two handlers from calling each
        ''' other repeatedly.
        ''' </summary>
        Private Sub SetSelectedItems()
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.SetSelectedItems: Enter")

            ' Example: the user selects two rows, SelectionChanged assigns a two-item list, this
            ' callback sees a grid count of 2 and returns without touching the grid.
            If DataContentGrid.SelectedItems Is Nothing OrElse DataContentGrid.SelectedItems.Count > 0 Then
                Return
            End If

            DataContentGrid.SelectedItems.Clear()

            If SelectedItems Is Nothing Then
                Return
            End If

            ' Each Add raises SelectionChanged, which assigns a new SelectedItems list. The loop
            ' keeps enumerating the collection it started with, and the nested callback returns
            ' early because the grid is no longer empty.
            For Each item As Object In SelectedItems
                DataContentGrid.SelectedItems.Add(item)
            Next

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.SetSelectedItems: Exit")
        End Sub

#End Region

        ''' <summary>
        ''' Filtert die ItemSource gemäß der Filtereinstellungen.
        ''' </summary>
        ''' <remarks></remarks>
        Private Function ApplyFilters() As Boolean
            ' Builds the filter expression from the current FilterValues and stores it in
            ' UsedFilter. The collection view itself is not filtered here. It returns False when
            ' GetFilter answers "-1" or throws, and True otherwise, including when the source has
            ' no BindingListCollectionView or it cannot custom-filter.
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.ApplyFilters: Enter")

            ' The default view comes from ItemsSource. For a DataTable or DataView this is a
            ' BindingListCollectionView, whose source collection is the DataView.
            Dim view As BindingListCollectionView = TryCast(CollectionViewSource.GetDefaultView(ItemsSource), BindingListCollectionView)
            If view IsNot Nothing Then
                If view.CanCustomFilter = True Then
                    Try
                        Dim dv As DataView = TryCast(view.SourceCollection, DataView)
                        Dim newFilter As String = GetFilter(dv.Table)

                        ' "-1" is GetFilter's rejection value. UsedFilter keeps its previous
                        ' expression, and DoFilterDelegate reacts by beeping and undoing the last
                        ' edit.
                        If newFilter = "-1" Then
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.ApplyFilters: Exit with False")
                            Return False
                        Else
                            UsedFilter = newFilter
                        End If
                    Catch ex As Exception
                        LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.ApplyFilters: Error {ex.Message}")
                        Return False
                    End Try
                End If
            End If

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.ApplyFilters: Exit with True")
            ' True is also returned when no view was available and UsedFilter was not updated.
            Return True
        End Function

        ''' <summary>
        ''' Build filter string
        ''' </summary>
        ''' <param name="table"></param>
        ''' <remarks></remarks>
        Private Function GetFilter(table As DataTable, Optional ignoreColumn As String = "") As String
            ' Builds one And-joined condition string from the non-empty values of the first
            ' Filter, skipping ignoreColumn. Its operator grammar depends on the column type. Any
            ' unsupported type or unparsable value returns "-1" for the whole filter. With no
            ' values the result is an empty string.
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Enter")
            Dim filterText As String = String.Empty

            ' Without an ObservableCollection(Of Filter) holding at least one Filter, there is
            ' nothing to filter, and an empty string is returned.
            If (TypeOf FilterItemsSource Is ObservableCollection(Of Filter)) = False OrElse (CType(FilterItemsSource,
                ObservableCollection(Of Filter)).Count = 0) Then

                Return filterText
            End If

            ' Pairs of column name and value text for each FilterValue whose Value is non-empty.
            ' Column names come from FilterValue.ColumnName and must exist in the table.
            For Each kvp As KeyValuePair(Of String, String) In TryCast(FilterItemsSource(0), Filter).FilterValues.Where(Function(fv) Not String.IsNullOrEmpty(CStr(If(fv.Value, "")))).Select(Function(fv) New KeyValuePair(Of String, String)(fv.ColumnName, fv.Value.ToString))

                ' Surrounding blanks are trimmed. A value made only of spaces becomes empty and is
                ' skipped by the next check.
                Dim Value As String = kvp.Value.Trim

                ' The ignored column is left out. FilterValue_OnUpdateSelectionList uses this so a
                ' column's own value does not narrow its own list.
                If (Value <> String.Empty AndAlso ignoreColumn <> kvp.Key AndAlso kvp.Key.Length > 0) Then
                    ' Try find column data type

                    Dim realType As Type = table.Columns(kvp.Key).DataType
                    ' For Object columns, the type is taken from the first row whose value is not
                    ' DBNull. If every row holds DBNull, the type ends as DBNull, no case below
                    ' matches, and the column adds no condition.
                    If realType Is GetType(Object) AndAlso table.Rows.Count > 0 Then
                        For Each row As DataRow In table.Rows
                            realType = row(kvp.Key).GetType
                            If realType IsNot GetType(Object) AndAlso realType.Name.Equals("DBNull", StringComparison.OrdinalIgnoreCase) = False Then
                                Exit For
                            End If
                        Next
                    End If

                    ' Only the value "text" changes the generated SQL. It makes string comparisons
                    ' run on the first 255 characters converted to VarChar.
                    Dim typeName As String = CStr(table.Columns(kvp.Key).ExtendedProperties("TypeName"))

                    ' Build condition
                    Select Case realType
                        ' Any value in a Boolean column rejects the whole filter with "-1", so the
                        ' edit is undone with a beep.
                        Case GetType(Boolean)
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (Boolean not implemented)")
                            Return "-1"

                        ' XElement columns are rejected in the same way as Boolean ones.
                        Case GetType(XElement)
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (XElement not implemented)")
                            Return "-1"

                        ' Numeric grammar. An optional operator (=, <, >, <=, >=, <>, >< or !=)
                        ' comes before the number, and the default is "=". Examples: ">=5" gives
                        ' "[X] >= 5" and "12" gives "[X] = 12". A bare "=" gives "[X] Is NULL". A
                        ' bare "!" or "-" adds no condition, and text that does not parse gives
                        ' "-1".
                        Case GetType(Decimal), GetType(Single), GetType(Double), GetType(Int16), GetType(Int32), GetType(Int64), GetType(Byte) ' Numerische Typen
                            Dim Op As String = "="

                            If Value.Length > 0 Then
                                'Nur gültige Operator -Kombinationen erzeugen
                                Select Case Value.Substring(0, IIf(Value.Length = 1, 1, 2))
                                    ' All three not-equal spellings become "<>", and the two
                                    ' operator characters are removed.
                                    Case "<>", "><", "!="
                                        Op = "<>"
                                        Value = Value.Substring(2)

                                    Case ">=", "<="
                                        ' The first two characters are always exactly the matched
                                        ' ">=" or "<=".
                                        Op = Value.Substring(0, IIf(Value.Length = 1, 1, 2))
                                        Value = Value.Substring(2)

                                    ' A bare "!" clears both operator and value, so no condition
                                    ' is added for this column.
                                    Case "!"
                                        ' Mehr als ein ! im Filtercase nicht zulässig
                                        If Value.Length > 1 Then
                                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (Begin with ! not allowed)")
                                            Return "-1"
                                        End If
                                        Value = ""
                                        Op = ""

                                    Case Else
                                        ' No two-character operator matched. A single leading "=",
                                        ' "<" or ">" becomes the operator, and anything else
                                        ' leaves "=" in place with the value untouched.
                                        Select Case Value.Substring(0, 1)
                                            Case "=", "<", ">"
                                                Op = Value.Substring(0, 1)
                                                Value = Value.Substring(1)
                                        End Select

                                End Select

                                ' Sollte nun eine gültige Konvertierung zum Spaltentyp möglich sein
                                Try
                                    ' A lone "-" left after the operator, as in ">-", clears the
                                    ' condition for this column.
                                    If Value = "-" Then
                                        Value = ""
                                        Op = ""
                                    ElseIf Value.Length > 0 Then
                                        ' Parsed with the current culture into the column type,
                                        ' then written with the invariant culture. For example,
                                        ' "1,5" under a comma-decimal culture becomes "1.5" in the
                                        ' expression.
                                        Value = CStr(Convert.ChangeType(Convert.ChangeType(Value, realType,
                                            Global.System.Globalization.CultureInfo.CurrentCulture),
                                            GetType(String), Global.System.Globalization.CultureInfo.InvariantCulture))
                                    End If

                                Catch ex As Exception
                                    LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (Error: {ex.Message})")
                                    Return "-1"
                                End Try

                                ' Numbers are written without quotes. The " And " joiner is added
                                ' only when a condition already exists.
                                If Value.Length > 0 Then
                                    If filterText.Length > 0 Then filterText += " And "
                                    filterText += $"[{kvp.Key}] {Op} {Value}"

                                ElseIf Op = "=" Then
                                    If filterText.Length > 0 Then filterText += " And "
                                    filterText += $"[{kvp.Key}] Is NULL "
                                End If
                            End If

                        ' Dates use the same operator grammar as numbers. The value is converted
                        ' to the table column's declared DataType, and then must pass IsDate.
                        Case GetType(DateTime) ' Datum  9999
                            Dim Op As String = "="

                            ' Aufteilen in Vergleichsoperator und Vergleichswert
                            If (Value.Length > 0) Then
                                'Nur gültige Operator -Kombinationen erzeugen
                                Select Case Value.Substring(0, IIf(Value.Length = 1, 1, 2))
                                    Case "<>", "><", "!="
                                        Op = "<>"
                                        Value = Value.Substring(2)

                                    Case ">=", "<="
                                        Op = Value.Substring(0, IIf(Value.Length = 1, 1, 2))
                                        Value = Value.Substring(2)

                                    Case "!" ' Mehr als ein ! im Filtercase nicht zulässig
                                        If Value.Length > 1 Then
                                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (Begin with ! not allowed)")
                                            Return "-1"
                                        End If
                                        Value = ""
                                        Op = ""

                                    Case Else
                                        Select Case Value.Substring(0, 1)
                                            Case "=", "<", ">"
                                                Op = Value.Substring(0, 1)
                                                Value = Value.Substring(1)
                                        End Select

                                End Select

                                ' Sollte nun eine gültige Konvertierung zum Spaltentyp möglich sein
                                Try
                                    If Value = "-" Then
                                        Value = ""
                                        Op = ""
                                    ElseIf Value.Length > 0 Then
                                        ' For an Object column, ChangeType to Object returns the
                                        ' text unchanged. IsDate then decides whether it reads as
                                        ' a date.
                                        Dim Wert = CType(Convert.ChangeType(Value, table.Columns(kvp.Key).DataType, Global.System.Globalization.CultureInfo.CurrentCulture),
                                                         Object)

                                        If IsDate(Wert) = True Then
                                            ' Written as a fixed "yyyy-MM-ddTHH:mm:ssZ" text and
                                            ' quoted below, independent of the user's culture.
                                            Value = CDate(Wert).ToString("yyyy-MM-ddTHH:mm:ssZ")
                                        Else
                                            ' A value that is not a date rejects the whole filter
                                            ' with "-1", without a log entry.
                                            Return "-1"
                                        End If
                                    End If

                                Catch ex As Exception
                                    LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (Error: {ex.Message})")
                                    Return "-1"
                                End Try

                                If Value.Length > 0 Then
                                    If filterText.Length > 0 Then filterText += " And "
                                    ' Dates are quoted, unlike numbers.
                                    filterText += $"[{kvp.Key}] {Op} '{Value}'"

                                ElseIf Op = "=" Then
                                    If filterText.Length > 0 Then filterText += " And "

                                    filterText += $"[{kvp.Key}] Is NULL "
                                End If
                            End If

                        ' DateTimeOffset and TimeSpan columns reject any value with "-1".
                        Case GetType(DateTimeOffset), GetType(TimeSpan)
                            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with -1 (DateTimeOffset/TimeSpan not implemented)")
                            Return "-1"

                        ' String and Guid grammar. "<>" or "><" means not equal, or NOT LIKE when
                        ' "*" is present. A leading "=", "<" or ">" compares with the quoted rest.
                        ' Anything else is a LIKE prefix match with "*" as wildcard. A single "="
                        ' matches null or empty. Single quotes are doubled in every literal.
                        Case GetType(String), GetType(Guid)
                            Select Case Value.Length
                                Case Is > 1 ' Mehr als ein Zeichen
                                    Select Case Value.Substring(0, 2)
                                        Case "<>", "><" ' Nicht Gleich Operator 

                                            ' Wildcard oder exakter Vergleich?
                                            If filterText.Length > 0 Then filterText += " And "

                                            ' InStr returns 0 when the value has no "*", so the
                                            ' exact not-equal form is used.
                                            If InStr(Value, "*") = 0 Then
                                                Value = Value.Replace("'", "''")
                                                Dim columnName As String = $"[{kvp.Key}]"
                                                ' For "text" columns the comparison is made on
                                                ' CONVERT(VarChar(255),SUBSTRING(column,1,255))
                                                ' instead of the bare column.
                                                If typeName.Equals("text", StringComparison.OrdinalIgnoreCase) Then
                                                    columnName = $"CONVERT(VarChar(255),SUBSTRING([{kvp.Key}],1,255))"
                                                End If

                                                ' Convert to VarChar(255) to prevent Text datatype error
                                                filterText += $"{columnName} <> '{Value.Substring(2)}'"
                                            Else
                                                ' Doubling quotes and replacing "*" does not touch
                                                ' the leading "<>" or "><", so Substring(2) still
                                                ' removes exactly the operator. Example: "<>ab*"
                                                ' gives " NOT [X] LIKE 'ab%'".
                                                Value = Value.Replace("'", "''").Replace("*", "%").Substring(2)
                                                ' A trailing "%" is appended when missing, so the
                                                ' pattern also matches longer text.
                                                If Value.EndsWith("%") = False Then Value += "%"
                                                filterText += $" NOT [{kvp.Key}] LIKE '{Value}'"
                                            End If

                                        Case Else
                                            ' Example: ">m" gives "[X] > 'm'". The operator is the
                                            ' first character, and only the rest has its quotes
                                            ' doubled.
                                            Select Case Value.Substring(0, 1)
                                                Case "=", "<", ">"
                                                    If (filterText.Length > 0) Then filterText += " AND "

                                                    ' Convert to VarChar(255) to prevent Text datatype error
                                                    Dim columnName As String = "[" & kvp.Key & "]"
                                                    If typeName.Equals("text", StringComparison.OrdinalIgnoreCase) Then
                                                        columnName = $"CONVERT(VarChar(255),SUBSTRING([{kvp.Key}],1,255))"
                                                    End If

                                                    filterText += $"{columnName} {Value.Substring(0, 1)} '{Value.Substring(1).Replace("'", "''")}'"

                                                Case Else
                                                    ' Example: "O'Br" becomes "[X] LIKE 'O''Br%'", a
                                                    ' prefix match with the quote doubled.
                                                    Value = Value.Replace("'", "''").Replace("*", "%")
                                                    If Value.EndsWith("%") = False Then Value += "%"
                                                    If (filterText.Length > 0) Then filterText += " AND "
                                                    filterText += $"[{kvp.Key}] LIKE '{Value}'"
                                            End Select
                                    End Select

                                ' A single character is either "=" or a one-character prefix
                                ' pattern.
                                Case 1
                                    If (filterText.Length > 0) Then filterText += " AND "
                                    Value = Value.Replace("'", "''").Replace("*", "%")

                                    If Value = "=" Then
                                        ' ISNULL with an empty replacement makes NULL and empty
                                        ' text both match.
                                        filterText += $"ISNULL([{kvp.Key}],'') =''"
                                    Else
                                        If Value.EndsWith("%") = False Then Value += "%"
                                        filterText += $"[{kvp.Key}] LIKE '{Value}%'"
                                    End If
                            End Select
                    End Select
                End If
            Next

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.GetFilter: Exit with Filter={filterText}")
            ' Conditions are joined with And in FilterValues order. The result is empty when every
            ' value was blank or ignored.
            Return filterText
        End Function

        ''' <summary>
        ''' Receive ClearFilter event.
        ''' </summary>
        ''' <param name="subject">The subject.</param>
        Public Sub Receive(subject As GlobalEventHubs.ClearFilter) Implements ISubscriber(Of GlobalEventHubs.ClearFilter).Receive
            ' Reference comparison. Only the grid whose DataContext is the event's ViewModel
            ' clears its filter, and other subscribed grids ignore the event.
            If Me.DataContext Is subject.ViewModel Then
                ClearFilter()
            End If
        End Sub

        ''' <summary>
        ''' Empties every FilterValue of the first Filter, then queues DoFilter. DoFilterDelegate
        ''' later accepts or undoes only the value that the timer last stored.
        ''' </summary>
        Private Sub ClearFilter()
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.ClearFilter: Enter")

            For Each fv As FilterValue In TryCast(Me.FilterItemsSource, ObservableCollection(Of Filter)).Item(0).FilterValues
                ' Each assignment may raise ValueChanged and restart the debounce timer.
                ' DoFilterDelegate stops the timer again when it runs.
                fv.Value = Nothing
            Next

            ' Queued rather than run at once, so the filter and reload happen after all values are
            ' cleared.
            DoFilter()

            LogHelper.Log(LogHelper.LogLevel.Diagnostic, "ViewBox.Gui.WPF.FilterGrid2.ClearFilter: Exit")
        End Sub

        ''' <summary>
        ''' PropertyChanged.
        ''' </summary>
        ''' <remarks></remarks>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Used by the FilterItemsSource and ContentItemsSource setters. It logs the property name
        ''' and raises PropertyChanged with this control as sender.
        ''' </summary>
        Private Sub OnPropertyChanged(propertyName As String)
            LogHelper.Log(LogHelper.LogLevel.Diagnostic, $"ViewBox.Gui.WPF.FilterGrid2.OnPropertyChanged: Property={propertyName}")
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Private Sub DataFilterGrid_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)

        End Sub
    End Class

End Namespace
