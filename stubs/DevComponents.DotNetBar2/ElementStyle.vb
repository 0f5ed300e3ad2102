' Stand-in for DevComponents.DotNetBar.ElementStyle (DevComponents.DotNetBar2): the look of a node,
' cell or column of the tree - colours, text alignment, margins and padding.
Imports System.ComponentModel
Imports System.Drawing

Namespace DevComponents.DotNetBar

    <ToolboxItem(False)>
    Partial Public Class ElementStyle
        Inherits Component

        Public Property Name As String = ""
        Public Property [Class] As String = ""
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorGradientAngle As Integer
        Public Property BackColorGradientType As eGradientType = eGradientType.Linear
        Public Property TextColor As Color = Color.Empty
        Public Property TextAlignment As eStyleTextAlignment = eStyleTextAlignment.Near
        Public Property Font As Font
        Public Property CornerType As eCornerType = eCornerType.Default
        Public Property MarginLeft As Integer
        Public Property MarginRight As Integer
        Public Property MarginTop As Integer
        Public Property MarginBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer

        ''' <summary>A new style with every setting of this one.</summary>
        Public Function Copy() As ElementStyle
            Dim s As New ElementStyle With {.Name = Name}
            s.ApplyStyle(Me)
            s.Class = [Class]
            s.TextAlignment = TextAlignment
            s.BackColorGradientType = BackColorGradientType
            s.CornerType = CornerType
            Return s
        End Function

        ''' <summary>Takes over every setting that the given style has set.</summary>
        Public Sub ApplyStyle(style As ElementStyle)
            If style Is Nothing Then Return
            If Not style.BackColor.IsEmpty Then BackColor = style.BackColor
            If Not style.BackColor2.IsEmpty Then BackColor2 = style.BackColor2
            If style.BackColorGradientAngle <> 0 Then BackColorGradientAngle = style.BackColorGradientAngle
            If Not style.TextColor.IsEmpty Then TextColor = style.TextColor
            If style.TextAlignment <> eStyleTextAlignment.Near Then TextAlignment = style.TextAlignment
            If style.Font IsNot Nothing Then Font = style.Font
            If style.MarginLeft <> 0 Then MarginLeft = style.MarginLeft
            If style.MarginRight <> 0 Then MarginRight = style.MarginRight
            If style.MarginTop <> 0 Then MarginTop = style.MarginTop
            If style.MarginBottom <> 0 Then MarginBottom = style.MarginBottom
            If style.PaddingLeft <> 0 Then PaddingLeft = style.PaddingLeft
            If style.PaddingRight <> 0 Then PaddingRight = style.PaddingRight
            If style.PaddingTop <> 0 Then PaddingTop = style.PaddingTop
            If style.PaddingBottom <> 0 Then PaddingBottom = style.PaddingBottom
        End Sub

    End Class

End Namespace
