' Stand-in for DevComponents.AdvTree.Cell (DevComponents.AdvTree): one column of a node, with its
' text, check box, image, style and an optional hosted control or item.
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Partial Public Class Cell

        Private _text As String = ""
        Private _checked As Boolean
        Private _hostedControl As Control

        Public Sub New()
            Images = New CellImages(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = If(text, "")
        End Sub

        ''' <summary>The node that holds this cell.</summary>
        Public Property Parent As Node
        Public ReadOnly Property Images As CellImages
        Public Property Tooltip As String = ""
        Public Property Editable As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property CheckBoxVisible As Boolean
        Public Property CheckBoxAlignment As eCellPartAlignment = eCellPartAlignment.Default
        Public Property StyleNormal As ElementStyle
        Public Property Tag As Object
        ''' <summary>An item drawn in the cell; a click on the cell clicks it.</summary>
        Public Property HostedItem As BaseItem

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Parent?.Invalidate()
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                Parent?.Invalidate()
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return If(_checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(value As CheckState)
                Checked = (value <> CheckState.Unchecked)
            End Set
        End Property

        ''' <summary>A control placed over the cell while the cell is shown.</summary>
        Public Property HostedControl As Control
            Get
                Return _hostedControl
            End Get
            Set(value As Control)
                If _hostedControl IsNot Nothing Then _hostedControl.Visible = False
                _hostedControl = value
                Parent?.Invalidate()
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>The images of a cell: an index into the tree's ImageList, or an image.</summary>
    Partial Public Class CellImages
        Public Sub New(cell As Cell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As Cell
        Public Property ImageIndex As Integer = -1
        Public Property ImageKey As String = ""
        Public Property Image As Image
    End Class

End Namespace
