' Stand-in for Telerik UI for WPF's tree list rows and column settings the ViewBox viewer uses, so that
' it compiles: values are kept as given; nothing is drawn.
Imports System.Windows

<Assembly: Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls.TreeListView")>

Namespace Telerik.Windows.Controls.TreeListView

    Public Class TreeListViewRow
        Inherits System.Windows.Controls.Control
    End Class

End Namespace

Namespace Telerik.Windows.Controls

    Partial Public Class RadTreeListView
        Public Property RowStyle As Style
        Public Event DataLoaded As EventHandler
    End Class

    Partial Public Class GridViewDataColumn
        Public Property CellTemplate As DataTemplate
        Public Property CellTemplateSelector As System.Windows.Controls.DataTemplateSelector
        Public Property IsFilterable As Boolean = True
        Public Property IsReadOnly As Boolean
        Public Property IsReorderable As Boolean = True
        Public Property CellStyle As Style
        Public Property HeaderCellStyle As Style
    End Class

End Namespace

Namespace Telerik.Windows.Controls.GridView

    Partial Public Class GridViewCell
        Public ReadOnly Property DataColumn As GridViewDataColumn
            Get
                Return TryCast(Column, GridViewDataColumn)
            End Get
        End Property
    End Class

End Namespace
