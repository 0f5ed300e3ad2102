' Holds one column filter for a view: caption, column name, data type, extended properties, a
' selection list and the current value, all announced through PropertyChanged. Setting Value
' raises ValueChanged before PropertyChanged, and handlers may replace the value through the
' writable NewValue on FilterValueChangedEventArgs. AcceptFilter stores the current value and
' UndoFilter goes back to it. Running UpdateSelectionListCommand only raises
' UpdateSourceListEvent, so any filling of SelectionList is left to its subscribers.
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.MVVM

Namespace Controls
Public Class FilterValue
    Implements INotifyPropertyChanged, ICloneable

    Private _caption As String = ""
    Private _columnName As String = ""
    Private _dataType As Type
    Private _updateSelectionListCommand As System.Windows.Input.ICommand
    Private _extendedProperties As System.Data.PropertyCollection
    Private _value As Object

    Public Property Caption As String
        Get
            Return _caption
        End Get
        Set(value As String)
            _caption = value
            OnPropertyChanged("Caption")
        End Set
    End Property

    Public Property ColumnName As String
        Get
            Return _columnName
        End Get
        Set(value As String)
            _columnName = value
            OnPropertyChanged("ColumnName")
        End Set
    End Property

    Public Property DataType As Type
        Get
            Return _dataType
        End Get
        Set(value As Type)
            _dataType = value
            OnPropertyChanged("DataType")
        End Set
    End Property

    Public ReadOnly Property UpdateSelectionListCommand() As System.Windows.Input.ICommand
        Get
            ' The command is built on first read and reused after that, so every binding shares
            ' one instance.
            If _updateSelectionListCommand Is Nothing Then
                _updateSelectionListCommand = New ViewModelBase.RelayCommand(AddressOf UpdateSourceList, AddressOf CanUpdateSourceList)
            End If
            Return _updateSelectionListCommand
        End Get
    End Property

    Public Property ExtendedProperties As System.Data.PropertyCollection
        Get
            Return _extendedProperties
        End Get
        Set(value As System.Data.PropertyCollection)
            _extendedProperties = value
            OnPropertyChanged("ExtendedProperties")
        End Set
    End Property

    ''' <summary>
    ''' The collection is created once and never replaced; callers change its contents, and bindings
    ''' see those changes through ObservableCollection notifications.
    ''' </summary>
    Private ReadOnly _SelectionList As New ObjectModel.ObservableCollection(Of Object)
    Public ReadOnly Property SelectionList As ObjectModel.ObservableCollection(Of Object)
        Get
            Return _SelectionList
        End Get
    End Property

    ''' <summary>
    ''' Snapshot taken by AcceptFilter; it starts as Nothing, so UndoFilter before any AcceptFilter
    ''' restores Nothing.
    ''' </summary>
    Private Property LastFilterValue As Object = Nothing

    ''' <summary>
    ''' Restores the accepted value without raising ValueChanged, so only PropertyChanged listeners
    ''' learn of the change.
    ''' </summary>
    Public Sub UndoFilter()
        Call LogHelper.Log(LogHelper.LogLevel.Trace, String.Format("ViewBox.Gui.WPF.Filter.UndoFilter: Value={0} LastFilterValue={1}", Me.Value?.ToString, LastFilterValue?.ToString))
        ' Uses VB's default equality on Object operands; when nothing changed, no event is raised.
        If Not Me.Value = LastFilterValue Then
            Dim e As New FilterValueChangedEventArgs(Me.ColumnName, Me._value, LastFilterValue)
            Me._value = LastFilterValue
            If Not e.NewValue = Me.Value Then
                Me._value = e.NewValue
            End If

            OnPropertyChanged("Value")
        End If
    End Sub

    ''' <summary>
    ''' Call this after a filter is applied so that a later UndoFilter returns to this value.
    ''' </summary>
    Public Sub AcceptFilter()
        Call LogHelper.Log(LogHelper.LogLevel.Trace, "ViewBox.Gui.WPF.Filter.AcceptFilter")
        LastFilterValue = Me.Value
    End Sub
    Public Property Value As Object
        Get
            Return Me._value
        End Get
        Set(value As Object)
            ' Equal values return early, so assigning the same value twice raises no events.
            If Not Me.Value = value Then
                Dim e As New FilterValueChangedEventArgs(Me.ColumnName, Me._value, value)
                Me._value = value

                'FilterValue ist ein Observal.
                'Wenn in ViewModel ein UpdateSourceListTrigger ausgelöst wird sollte das die Lese-Schreib Properties nicht verändern.
                'Die Werte die Filter einschränken sollen werden standardmäßig gelesen , können jedoch durch den UpdateSourceListTrigger verändert werden.
                'Dieser soll die ColumnNamen eliminieren die im View nicht existieren, an die Benamung der ColumnNames des Views angepasst werden, 
                'wenn es mehrere views unterschiedlichen Dataprovider auf gleiche Daten gibt.
                'Daher wird das UpdateSourceList Codeblock Asynchron ausgeführt. Der Filtervalue kann dann nach durchlaufen des Codeblock ausgetauscht sein/werden.
                'Nach dem Codeblock wird kontrolliert ob der FilterValue den Sollwert nach ViewModelVorgabe hat.
                'Wenn nicht , wird der Wert an die FilterList also an der View weitergegeben. Sonst bleibt alles beibehalten.

                RaiseEvent ValueChanged(Me, e)

                ' Example: Value is 5 and 7 is assigned; _value becomes 7, a ValueChanged handler
                ' sets e.NewValue to 9, so _value ends as 9 and PropertyChanged("Value") is raised
                ' once.
                If Not e.NewValue = value Then
                    Me._value = e.NewValue
                End If

                OnPropertyChanged("Value")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always True, so the command can always execute.
    ''' </summary>
    Private Function CanUpdateSourceList(parameter As Object) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' The command parameter is ignored; subscribers get only the sender.
    ''' </summary>
    Private Sub UpdateSourceList(parameter As Object)
        RaiseEvent UpdateSourceListEvent(Me, New EventArgs())
    End Sub

    Public Event UpdateSourceListEvent(sender As Object, e As EventArgs)
    Public Event ValueChanged(sender As Object, e As FilterValueChangedEventArgs)

    Public Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' ExtendedProperties is assigned by reference, so the clone shares that collection.
    ''' SelectionList, LastFilterValue and event subscribers are not carried over. Value goes
    ''' through its setter, but the new instance has no handlers yet.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New FilterValue With {
             .Caption = Me.Caption,
             .ColumnName = Me.ColumnName,
             .DataType = Me.DataType,
             .ExtendedProperties = Me.ExtendedProperties,
             .Value = Me.Value
         }
    End Function
End Class


''' <summary>
''' Passed to ValueChanged handlers, which can read the previous value and overwrite the value the
''' filter keeps.
''' </summary>
Public Class FilterValueChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property ColumnName As String
        Get
            Return _ColumnName
        End Get
    End Property

    Public ReadOnly Property OldValue As Object
        Get
            Return _OldValue
        End Get
    End Property
    ''' <summary>
    ''' Writable on purpose: FilterValue reads it back after raising ValueChanged and adopts any
    ''' value a handler put here.
    ''' </summary>
    Public Property NewValue As Object
        Get
            Return _NewValue
        End Get
        Set(value As Object)
            _NewValue = value
        End Set
    End Property

    Private ReadOnly _ColumnName As String
    Private ReadOnly _OldValue As Object
    Private _NewValue As Object

    Public Sub New(columnName As String, oldValue As Object, newValue As Object)
        _ColumnName = columnName
        _OldValue = oldValue
        Me.NewValue = newValue
    End Sub

End Class
End Namespace
