' Stand-in for the maker framework's MVVM helpers (SOLROTIA.FrameWork.MVVM): the view model base with
' change notification, a relay command, and the message and file services' contracts, whose enums
' carry the values of the WinForms message box enums they are shown with.
Imports System.ComponentModel
Imports System.Windows.Input

Namespace SOLROTIA.FrameWork.MVVM.ViewModelBase

    Public MustInherit Class ViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    Public Class RelayCommand
        Implements ICommand

        Private ReadOnly _execute As Action(Of Object)
        Private ReadOnly _canExecute As Predicate(Of Object)

        Public Sub New(execute As Action(Of Object), Optional canExecute As Predicate(Of Object) = Nothing)
            _execute = execute
            _canExecute = canExecute
        End Sub

        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _execute(parameter)
        End Sub

    End Class

End Namespace

Namespace SOLROTIA.FrameWork.MVVM.IOService

    ''' <summary>The buttons offered (values of MessageBoxButtons; Accept and MessageBoxOnly show OK alone).</summary>
    Public Enum MessageReaction
        OK = 0
        OKCancel = 1
        AbortRetryIgnore = 2
        YesNoCancel = 3
        YesNo = 4
        RetryCancel = 5
        Accept = OK
        MessageBoxOnly = OK
    End Enum

    ''' <summary>The icon shown (values of MessageBoxIcon).</summary>
    Public Enum MessageType
        None = 0
        [Error] = 16
        Question = 32
        Exclamation = 48
        Warning = 48
        Information = 64
    End Enum

    ''' <summary>The answer (values of DialogResult).</summary>
    Public Enum MessageResult
        None = 0
        OK = 1
        Cancel = 2
        Abort = 3
        Retry = 4
        Ignore = 5
        Yes = 6
        No = 7
    End Enum

    ''' <summary>Options of the message box (values of MessageBoxOptions).</summary>
    Public Enum MessageOption
        None = 0
        DefaultDesktopOnly = &H20000
        RightAlign = &H80000
        RtlReading = &H100000
        ServiceNotification = &H200000
    End Enum

    Public Interface IMessageService
        Function SendMessage(message As String) As MessageResult
        Function SendMessage(message As String, title As String) As MessageResult
        Function SendMessage(message As String, title As String, possibleReactions As MessageReaction) As MessageResult
        Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType) As MessageResult
        Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType, defaultResult As MessageResult) As MessageResult
        Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType, defaultResult As MessageResult, messageOption As MessageOption) As MessageResult
    End Interface

    Public Interface IFileService
        Function OpenFile(title As String, defaultDirectory As String, Optional filter As String = "All files (*.*)|*.*") As String
        Function SaveFile(title As String, filename As String, extension As String, Optional filter As String = "All files (*.*)|*.*") As String
    End Interface

End Namespace
