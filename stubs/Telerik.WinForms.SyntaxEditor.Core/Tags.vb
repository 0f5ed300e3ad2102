' Stand-in for the tag types of Telerik.WinForms.SyntaxEditor.Core.Tagging
' (Telerik.WinForms.SyntaxEditor.Core): what a tagger marks in the text.
Namespace Telerik.WinForms.SyntaxEditor.Core.Tagging

    Public Interface ITag
    End Interface

    ''' <summary>A kind of text (keyword, comment, variable ...) that a format is registered for.</summary>
    Public Class ClassificationType
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class ClassificationTag
        Implements ITag
        Public Sub New(classificationType As ClassificationType)
            Me.ClassificationType = classificationType
        End Sub
        Public ReadOnly Property ClassificationType As ClassificationType
    End Class

    Public Class FoldingRegionTag
        Implements ITag
    End Class

End Namespace
