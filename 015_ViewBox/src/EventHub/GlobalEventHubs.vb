' Holds one process-wide event hub instance and the message types sent through it. Each nested
' class is a payload whose type identifies the message. Most payloads take their values in the
' constructor and expose them read-only, while DoubleClickRow and SelectedRows are filled through
' setters after creation. The payloads hold references to view models, rows and lists rather than
' copies of their data.
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.EventHub
Imports System.Data
Imports ViewBox.Controls
Imports ViewBox.ViewModels

Namespace EventHub
Public Class GlobalEventHubs
    ''' <summary>
    ''' Because the field is Shared, every publisher and subscriber that uses it works through the
    ''' same hub.
    ''' </summary>
    Public Shared EventHub As New SOLROTIA.FrameWork.EventHub.EventHub

    ''' <summary>
    ''' It has no members, so the message carries nothing beyond its type.
    ''' </summary>
    Public Class GetSelectedRows
    End Class
    Public Class RefreshClassArea
        ''' <summary>
        ''' StoreSelection defaults to False when the sender omits it.
        ''' </summary>
        Public Sub New(Optional ByVal storeSelection As Boolean = False)
            _StoreSelection = storeSelection
        End Sub
        Public ReadOnly Property StoreSelection As Boolean
    End Class
    Public Class RefreshLinkArea
        Public Sub New(Optional ByVal storeSelection As Boolean = False)
            _StoreSelection = storeSelection
        End Sub
        Public ReadOnly Property StoreSelection As Boolean
    End Class
    Public Class ClearFilter
        ''' <summary>
        ''' The type is the framework's base view model, so any derived view model can be passed.
        ''' </summary>
        Public Sub New(ByVal viewModel As SOLROTIA.FrameWork.MVVM.ViewModelBase.ViewModel)
            _ViewModel = viewModel
        End Sub
        Public ReadOnly Property ViewModel As SOLROTIA.FrameWork.MVVM.ViewModelBase.ViewModel
    End Class
    Public Class SelectedClassItemChanged
        Public Sub New(ByVal selectedClassItem As DataRowView, ByVal selectedConnectedClass As ConnectedClassViewModel)
            _SelectedClassItem = selectedClassItem
            _SelectedConnectedClass = selectedConnectedClass
        End Sub
        Public ReadOnly Property SelectedClassItem As DataRowView
        Public ReadOnly Property SelectedConnectedClass As ConnectedClassViewModel
    End Class

    Public Class SelectedClassItemsChanged
        ''' <summary>
        ''' The list is stored by reference, so later changes the sender makes to it are visible to
        ''' anyone holding this message.
        ''' </summary>
        Public Sub New(ByVal selectedClassItems As List(Of DataRowView))
            _SelectedClassItems = selectedClassItems
        End Sub
        Public ReadOnly Property SelectedClassItems As List(Of DataRowView)
    End Class

    Public Class SelectedConnectedClassChanged
        Public Sub New(ByVal selectedConnectedClass As ConnectedClassViewModel)
            _SelectedConnectedClass = selectedConnectedClass
        End Sub
        Public ReadOnly Property SelectedConnectedClass As ConnectedClassViewModel
    End Class

    Public Class SelectedStructuredClassItemChanged
        Public Sub New(ByVal selectedStructuredClassItem As StructuredClassNodeViewModel,
                       ByVal selectedStructuredClass As StructuredClassViewModel)
            _SelectedStructuredClassItem = selectedStructuredClassItem
            _SelectedStructuredClass = selectedStructuredClass
        End Sub
        Public ReadOnly Property SelectedStructuredClassItem As StructuredClassNodeViewModel
        Public ReadOnly Property SelectedStructuredClass As StructuredClassViewModel
    End Class

    Public Class DoubleClickRow
        ''' <summary>
        ''' SolrotiaGuids starts as an empty list, so senders can add ids without creating it.
        ''' </summary>
        Public Property Area As ActionInformation.CallingEnum
        Public Property ClassGuid As String
        Public Property SolrotiaGuids As New List(Of String)
    End Class
    Public Class SelectedRows
        Public Property Area As ActionInformation.CallingEnum
        Public Property ClassGuid As String
        Public Property SolrotiaGuids As New List(Of String)
        ''' <summary>
        ''' Unless a sender sets them, Connection is DirectClasses and ConnectedClassVM is Nothing.
        ''' </summary>
        Public Property Connection As ConnectionEnum = ConnectionEnum.DirectClasses
        Public Property ConnectedClassVM As ConnectedClassViewModel = Nothing
    End Class

End Class
End Namespace
