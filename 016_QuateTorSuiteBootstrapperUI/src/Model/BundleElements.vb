Imports System.Collections.ObjectModel

Namespace Model
    ''' <summary>
    ''' An entry of the selection tree: a package group, a package or a feature.
    ''' </summary>
    Public Interface IBundleElement
        ReadOnly Property Childs As ObservableCollection(Of IBundleElement)
        ReadOnly Property Version As Version
        Property IsChecked As Boolean?
    End Interface

    ''' <summary>
    ''' The packages of the bundle, flattened out of their groups.
    ''' </summary>
    Public Class BundlePackages
        Inherits List(Of BundlePackage)
    End Class

    ''' <summary>
    ''' The bundle's configurations, handed on to the view as they are read.
    ''' </summary>
    Public Class Configurations
        Inherits List(Of String)
    End Class

    ''' <summary>
    ''' A group of packages. Its check state rolls up from its packages: all True gives True, all
    ''' False gives False, a mix gives Nothing; setting True or False pushes it down to them.
    ''' </summary>
    Public Class PackageGroup
        Inherits ViewModelBase.ViewModel
        Implements IBundleElement

        Private ReadOnly _childs As New ObservableCollection(Of IBundleElement)
        Private _execute As Boolean? = False
        Private _canUpdateChecked As Boolean = True

        Public ReadOnly Property Childs As ObservableCollection(Of IBundleElement) Implements IBundleElement.Childs
            Get
                Return _childs
            End Get
        End Property

        Public ReadOnly Property Version As Version Implements IBundleElement.Version

        Public Property IsChecked As Boolean? Implements IBundleElement.IsChecked
            Get
                Return _execute
            End Get
            Set(value As Boolean?)
                If value.Equals(_execute) Then Return
                If value.HasValue Then
                    _canUpdateChecked = False
                    For Each child As IBundleElement In Childs
                        child.IsChecked = value
                    Next
                    _canUpdateChecked = True
                End If
                _execute = value
                OnPropertyChanged("IsChecked")
            End Set
        End Property

        Friend Sub UpdateCheckedState()
            If Childs.Count = 0 Or Not _canUpdateChecked Then Return
            If Childs.All(Function(x) x.IsChecked = True) Then
                IsChecked = True
            ElseIf Childs.All(Function(x) x.IsChecked = False) Then
                IsChecked = False
            Else
                IsChecked = Nothing
            End If
        End Sub
    End Class
End Namespace
