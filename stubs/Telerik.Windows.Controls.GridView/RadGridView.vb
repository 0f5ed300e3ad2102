' Stand-in for Telerik UI for WPF's grid (RadGridView and its cells), so that its callers compile:
' the grid keeps its columns, current cell and selection; it draws nothing of its own.
Imports System.Windows
Imports System.Windows.Controls

<Assembly: Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>
<Assembly: Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.GridView")>

Namespace Telerik.Windows.Controls

    Public Enum GridViewSelectionUnit
        FullRow
        Cell
        Mixed
    End Enum

    Public Enum GridViewClipboardCopyMode
        None
        Cells
        Header
    End Enum

    Public Class GridViewColumn
        Public Property UniqueName As String
        Public Property DisplayIndex As Integer
    End Class

    Public Class GridViewCellInfo
        Public Sub New(item As Object, column As GridViewColumn)
            Me.Item = item
            Me.Column = column
        End Sub
        Public ReadOnly Property Item As Object
        Public ReadOnly Property Column As GridViewColumn
    End Class

    Public Class GridViewAutoGeneratingColumnEventArgs
        Inherits EventArgs
        Public Property Column As GridViewColumn
        Public Property Cancel As Boolean
    End Class

    Public Class GridViewCellClipboardEventArgs
        Inherits EventArgs
        Public Property Cell As GridViewCellInfo
        Public Property Value As Object
        Public Property Handled As Boolean
        Public Property Cancel As Boolean
    End Class

    Public Class RadGridView
        Inherits Control

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Collections.IEnumerable), GetType(RadGridView))

        Public Property ItemsSource As Collections.IEnumerable
            Get
                Return CType(GetValue(ItemsSourceProperty), Collections.IEnumerable)
            End Get
            Set(value As Collections.IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The Telerik grid generates columns by default; here this starts as False and no column
        ''' is generated either way.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean
        Public Property IsReadOnly As Boolean
        Public Property SelectionUnit As GridViewSelectionUnit
        Public Property ClipboardCopyMode As GridViewClipboardCopyMode
        Public ReadOnly Property Columns As New List(Of GridViewColumn)
        Public Property CurrentCell As GridView.GridViewCell
        Public Property CurrentCellInfo As GridViewCellInfo
        Public Property SelectedItem As Object

        ''' <summary>
        ''' Nothing in this stub raises these events, while the Telerik grid raises them as it
        ''' builds columns, loads and unloads cells, and copies to the clipboard.
        ''' </summary>
        Public Event AutoGeneratingColumn As EventHandler(Of GridViewAutoGeneratingColumnEventArgs)
        Public Event CellLoaded As EventHandler(Of GridView.CellEventArgs)
        Public Event CellUnloaded As EventHandler(Of GridView.CellEventArgs)
        Public Event CopyingCellClipboardContent As EventHandler(Of GridViewCellClipboardEventArgs)

        Public Sub ScrollIntoView(item As Object, column As GridViewColumn)
            ' Here this only sets the selected item and scrolls nothing, whereas the Telerik grid
            ' scrolls to the row and column without changing the selection.
            SelectedItem = item
        End Sub

    End Class

End Namespace

Namespace Telerik.Windows.Controls.GridView

    Public Class GridViewCellBase
        Inherits ContentControl
        Public Property Column As GridViewColumn
    End Class

    Public Class GridViewCell
        Inherits GridViewCellBase
    End Class

    Public Class GridViewHeaderCell
        Inherits GridViewCellBase
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public Property Cell As GridViewCellBase
    End Class

End Namespace
