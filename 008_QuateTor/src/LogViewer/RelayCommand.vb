Imports System.Windows.Input

Namespace QuateTor.LogViewer
    ''' <summary>
    ''' ICommand from two delegates (ported from the C# part of NlogViewerWpf, which is left out of
    ''' the build). CanExecuteChanged is CommandManager.RequerySuggested.
    ''' </summary>
    <Serializable>
    Public Class RelayCommand
        Implements ICommand

        Private ReadOnly _execute As Action(Of Object)
        Private ReadOnly _canExecute As Predicate(Of Object)

        Public Sub New(execute As Action(Of Object))
            Me.New(execute, Nothing)
        End Sub

        Public Sub New(execute As Action(Of Object), canExecute As Predicate(Of Object))
            ' execute is required; canExecute may be Nothing.
            If execute Is Nothing Then Throw New ArgumentNullException("execute")
            _execute = execute
            _canExecute = canExecute
        End Sub

        <DebuggerStepThrough>
        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            ' With no predicate, the command can always execute.
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        ''' <summary>
        ''' Subscriptions go straight to CommandManager.RequerySuggested, so WPF asks CanExecute
        ''' again whenever it requeries. The empty RaiseEvent means this class never raises the
        ''' event itself.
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

        ''' <summary>
        ''' Execute does not check CanExecute first; the caller decides whether to call it.
        ''' </summary>
        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _execute(parameter)
        End Sub
    End Class
End Namespace
