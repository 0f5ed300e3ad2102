' Stand-in for the maker framework's MVVM view model base (SOLROTIA.FrameWork.MVVM.ViewModelBase), the
' members the ViewBox viewer calls: a view model over a model, and the change notification contract.
Namespace SOLROTIA.FrameWork.MVVM.ViewModelBase

    Public Interface IViewModel
        Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = "")
    End Interface

    Public MustInherit Class ViewModel(Of TModel)
        Inherits ViewModel

        Protected Sub New(model As TModel)
            Me.Model = model
        End Sub

        Public ReadOnly Property Model As TModel

    End Class

End Namespace
