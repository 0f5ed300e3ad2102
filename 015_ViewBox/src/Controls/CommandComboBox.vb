Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Controls
''' <summary>
''' A combo box that runs its Command when its list opens (e.g. to fill the list of a filter cell).
''' </summary>
Public Class CommandComboBox
  Inherits ComboBox

  Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(Command), GetType(ICommand), GetType(CommandComboBox))

  Public Property Command As ICommand
    Get
      Return CType(GetValue(CommandProperty), ICommand)
    End Get
    Set(value As ICommand)
      SetValue(CommandProperty, value)
    End Set
  End Property

  Protected Overrides Sub OnDropDownOpened(e As EventArgs)
    If Command IsNot Nothing AndAlso Command.CanExecute(DataContext) Then Command.Execute(DataContext)
    MyBase.OnDropDownOpened(e)
  End Sub

End Class
End Namespace
