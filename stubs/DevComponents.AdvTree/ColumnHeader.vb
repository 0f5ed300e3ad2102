' Stand-in for DevComponents.AdvTree.ColumnHeader (DevComponents.AdvTree): a column of the tree, bound
' to a field of the data items through DataFieldName.
Imports System.ComponentModel

Namespace DevComponents.AdvTree

    <ToolboxItem(False)>
    Partial Public Class ColumnHeader
        Inherits Component

        Private _visible As Boolean = True

        Public Sub New()
            Width = New ColumnWidth(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public Property Name As String = ""
        Public Property ColumnName As String = ""
        Public Property DataFieldName As String = ""
        Public Property Text As String = ""
        Public Property Tooltip As String = ""
        Public Property Editable As Boolean = True
        Public Property SortingEnabled As Boolean = True
        Public Property StretchToFill As Boolean
        Public Property MinimumWidth As Integer
        Public Property Tag As Object
        ''' <summary>Name of the tree style (in AdvTree.Styles) the column's cells use.</summary>
        Public Property StyleNormal As String = ""
        Public ReadOnly Property Width As ColumnWidth
        Friend Property Tree As AdvTree

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Tree?.Invalidate()
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(Tree Is Nothing, -1, Tree.Columns.IndexOf(Me))
            End Get
        End Property

        ''' <summary>Sizes the column to its widest text, header included.</summary>
        Public Sub AutoSize()
            Tree?.AutoSizeColumn(Me)
        End Sub

    End Class

    ''' <summary>The width of a column in pixels.</summary>
    Partial Public Class ColumnWidth
        Private ReadOnly _column As ColumnHeader
        Private _absolute As Integer = 100

        Friend Sub New(column As ColumnHeader)
            _column = column
        End Sub

        Public Property Absolute As Integer
            Get
                Return _absolute
            End Get
            Set(value As Integer)
                _absolute = value
                _column.Tree?.Invalidate()
            End Set
        End Property

        Public Property AutoSize As Boolean
        Public Property AutoSizeMinHeader As Boolean
        Public Property Relative As Integer
    End Class

End Namespace
