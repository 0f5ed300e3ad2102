Imports System.Windows.Controls.Primitives

Namespace Controls
''' <summary>
''' Position of a list (a Selector) for the go-to commands: the selected index and whether it can
''' move.
''' </summary>
Public Class BindingNavigator

  Public Property Source As Object
  Public Property SelectedIndex As Integer = -1

  Private ReadOnly Property Count As Integer
    Get
      Dim s = TryCast(Source, Selector)
      Return If(s Is Nothing, 0, s.Items.Count)
    End Get
  End Property

  Public ReadOnly Property CanGoToNext As Boolean
    Get
      Return SelectedIndex < Count - 1
    End Get
  End Property

  Public ReadOnly Property CanGoToPrevious As Boolean
    Get
      Return SelectedIndex > 0
    End Get
  End Property

  Public ReadOnly Property CanMoveToPosition As Boolean
    Get
      Return Count > 0
    End Get
  End Property

End Class
End Namespace
