' Stand-in for the text formats of the Telerik syntax editor (Telerik.WinControls.SyntaxEditor): how
' a kind of text is to be drawn.
Imports Telerik.WinForms.Controls.SyntaxEditor.UI.Layers.Underline
Imports Telerik.WinForms.SyntaxEditor.Core.Tagging

Namespace Telerik.WinForms.Controls.SyntaxEditor.UI

    Public Class TextFormatDefinition
        Public Sub New(foreground As Brush)
            Me.New(foreground, Nothing, Nothing, Nothing)
        End Sub
        Public Sub New(foreground As Brush, background As Brush, underline As UnderlineInfo, border As Pen)
            Me.Foreground = foreground
            Me.Background = background
            Me.Underline = underline
            Me.Border = border
        End Sub
        Public ReadOnly Property Foreground As Brush
        Public ReadOnly Property Background As Brush
        Public ReadOnly Property Underline As UnderlineInfo
        Public ReadOnly Property Border As Pen
    End Class

    Public Class UnderlineInfo
        Public Sub New(brush As Brush, decoration As IUnderlineDecoration)
            Me.Brush = brush
            Me.Decoration = decoration
        End Sub
        Public ReadOnly Property Brush As Brush
        Public ReadOnly Property Decoration As IUnderlineDecoration
    End Class

    Public Class TextFormatDefinitionCollection
        Private ReadOnly _formats As New Dictionary(Of ClassificationType, TextFormatDefinition)

        Public Sub AddLast(classificationType As ClassificationType, format As TextFormatDefinition)
            _formats(classificationType) = format
        End Sub

        Public Function TryGetValue(classificationType As ClassificationType, ByRef format As TextFormatDefinition) As Boolean
            Return _formats.TryGetValue(classificationType, format)
        End Function
    End Class

End Namespace

Namespace Telerik.WinForms.Controls.SyntaxEditor.UI.Layers.Underline

    Public Interface IUnderlineDecoration
    End Interface

    Public Class UnderlineDecorations
        Private Class LineDecoration
            Implements IUnderlineDecoration
        End Class
        Public Shared ReadOnly Property Line As IUnderlineDecoration = New LineDecoration()
    End Class

End Namespace
