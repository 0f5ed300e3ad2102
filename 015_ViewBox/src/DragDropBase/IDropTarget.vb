' Declares the contract for a drop target: a settable command that handles drops.
Imports System.Windows.Input

Namespace DragDropBase
Friend Interface IDropTarget

    Property DropCommand As ICommand

End Interface
End Namespace
