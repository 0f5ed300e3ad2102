' Window base class that provides the IDropTarget DropCommand as a registered dependency property.
' Because it binds two-way by default, XAML can bind a view model command to it, and drag-and-drop
' code can read the command through the interface.
Imports System.Windows
Imports ViewBox.DragDropBase

Namespace WindowBase
Public Class WindowBase
    Inherits Window
    Implements IDropTarget

    Public Shared ReadOnly DropCommandProperty As DependencyProperty =
        DependencyProperty.Register("DropCommand",
                                    GetType(System.Windows.Input.ICommand),
                                    GetType(WindowBase),
                                    New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True})

    Public Property DropCommand As System.Windows.Input.ICommand Implements IDropTarget.DropCommand
        Get
            Return GetValue(DropCommandProperty)
        End Get
        Set(ByVal value As System.Windows.Input.ICommand)
            SetValue(DropCommandProperty, value)
        End Set
    End Property
End Class
End Namespace
