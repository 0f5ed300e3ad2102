' Extends ObservableCollection so that changes inside items are reported as well. It subscribes to
' PropertyChanged on each added item and unsubscribes on removal. Each item change is forwarded as
' ItemPropertyChanged, with the item, not the collection, as sender.
Imports System.Collections.Specialized
Imports System.ComponentModel

''' <summary>Trully Observable Collection</summary>
Public Class TrulyObservableCollection(Of T As INotifyPropertyChanged)
    Inherits System.Collections.ObjectModel.ObservableCollection(Of T)

    Public Shadows Event ItemPropertyChanged As PropertyChangedEventHandler

    ''' <summary>
    ''' A replace action fills both NewItems and OldItems, so both lists are handled. An item added
    ''' twice gets two handlers and raises ItemPropertyChanged twice for each change.
    ''' </summary>
    Private Sub TrulyObservableCollection_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles MyBase.CollectionChanged
        If Not e.NewItems Is Nothing Then
            For Each item As INotifyPropertyChanged In e.NewItems
                AddHandler item.PropertyChanged, AddressOf item_PropertyChanged
            Next
        End If

        If Not e.OldItems Is Nothing Then
            For Each item As INotifyPropertyChanged In e.OldItems
                RemoveHandler item.PropertyChanged, AddressOf item_PropertyChanged
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clear sends a Reset notification with no OldItems, so the handlers must be detached here,
    ''' before the base method empties Items.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each item As INotifyPropertyChanged In Items
            RemoveHandler item.PropertyChanged, AddressOf item_PropertyChanged
        Next
        MyBase.ClearItems()
    End Sub

    Private Sub item_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent ItemPropertyChanged(sender, e)
    End Sub
End Class
