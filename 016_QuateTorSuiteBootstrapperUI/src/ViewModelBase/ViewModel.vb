Imports System.ComponentModel

Namespace ViewModelBase
    ''' <summary>
    ''' Base of the view models and bundle items: raises PropertyChanged for the bindings.
    ''' </summary>
    Public MustInherit Class ViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' A view model over one model object.
    ''' </summary>
    Public MustInherit Class ViewModel(Of T)
        Inherits ViewModel

        Protected Sub New(model As T)
            Me.Model = model
        End Sub

        Public ReadOnly Property Model As T
    End Class
End Namespace
