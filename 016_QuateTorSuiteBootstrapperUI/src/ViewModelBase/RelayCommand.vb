Imports System.Windows.Input

Namespace ViewModelBase
    ''' <summary>
    ''' A command that calls the view model's method, enabled while its CanExecute method says so.
    ''' </summary>
    Public Class RelayCommand
        Implements ICommand

        ''' <summary>
        ''' Called by Execute with the command parameter.
        ''' </summary>
        Private ReadOnly _execute As Action(Of Object)
        ''' <summary>
        ''' Optional; when Nothing the command is always enabled.
        ''' </summary>
        Private ReadOnly _canExecute As Predicate(Of Object)

        Public Sub New(execute As Action(Of Object), Optional canExecute As Predicate(Of Object) = Nothing)
            _execute = execute
            _canExecute = canExecute
        End Sub

        ''' <summary>
        ''' Handlers are passed on to CommandManager.RequerySuggested, so WPF asks CanExecute again
        ''' after input and focus changes; the empty RaiseEvent means nothing here raises the event
        ''' itself.
        ''' </summary>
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
            ' Without a predicate this is True for any parameter; otherwise it is the predicate's
            ' answer for this parameter.
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            ' Execute does not consult CanExecute itself.
            _execute(parameter)
        End Sub
    End Class
End Namespace
