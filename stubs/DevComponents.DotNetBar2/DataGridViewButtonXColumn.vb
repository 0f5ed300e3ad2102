' Stand-in for DevComponents.DotNetBar.Controls.DataGridViewButtonXColumn (DevComponents.DotNetBar2):
' a grid button column that shows the column's image beside the cell's text, lets its owner set
' that image before each cell paints (BeforeCellPaint) and raises Click when a button is pressed.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eImagePosition
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum eButtonColor
        None
        BlueWithBackground
        Orange
        OrangeWithBackground
        Office2007WithBackground
        Flat
    End Enum

    Public Enum eButtonTextAlignment
        Left
        Center
        Right
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class BeforeCellPaintEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public Sub New(rowIndex As Integer, columnIndex As Integer)
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
        End Sub
    End Class

    Public Class DataGridViewButtonXColumn
        Inherits DataGridViewButtonColumn

        Public Sub New()
            CellTemplate = New DataGridViewButtonXCell()
        End Sub

        Public Property Image As Image
        Public Property ImagePosition As eImagePosition = eImagePosition.Left
        Public Property TextAlignment As eButtonTextAlignment = eButtonTextAlignment.Center
        Public Property Style As eDotNetBarStyle = eDotNetBarStyle.StyleManagerControlled
        Public Property ColorTable As eButtonColor = eButtonColor.None

        Public Event BeforeCellPaint As EventHandler(Of BeforeCellPaintEventArgs)
        Public Event Click As EventHandler

        Friend Sub OnBeforeCellPaint(rowIndex As Integer)
            RaiseEvent BeforeCellPaint(Me, New BeforeCellPaintEventArgs(rowIndex, Index))
        End Sub

        Friend Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), DataGridViewButtonXColumn)
            c.Image = Image : c.ImagePosition = ImagePosition : c.TextAlignment = TextAlignment
            c.Style = Style : c.ColorTable = ColorTable
            Return c
        End Function

    End Class

    Public Class DataGridViewButtonXCell
        Inherits DataGridViewButtonCell

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            Dim col = TryCast(OwningColumn, DataGridViewButtonXColumn)
            col?.OnBeforeCellPaint(rowIndex)
            Dim img = col?.Image
            If img Is Nothing Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                Return
            End If
            ' This stub always draws the column's image at the left edge and left-aligns the text
            ' beside it, ignoring ImagePosition and TextAlignment. It also paints a plain WinForms
            ' button whatever Style and ColorTable hold, whereas the DotNetBar column places the
            ' image by ImagePosition and draws the button in its own styles.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, "", errorText, cellStyle, advancedBorderStyle, paintParts)
            Dim y = cellBounds.Top + (cellBounds.Height - img.Height) \ 2
            graphics.DrawImage(img, cellBounds.Left + 4, y, img.Width, img.Height)
            TextRenderer.DrawText(graphics, Convert.ToString(formattedValue), cellStyle.Font,
                                  New Rectangle(cellBounds.Left + img.Width + 8, cellBounds.Top, cellBounds.Width - img.Width - 8, cellBounds.Height),
                                  cellStyle.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

        Protected Overrides Sub OnClick(e As DataGridViewCellEventArgs)
            MyBase.OnClick(e)
            TryCast(OwningColumn, DataGridViewButtonXColumn)?.OnClick()
        End Sub

    End Class

End Namespace
