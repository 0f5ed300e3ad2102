' Stand-in for the taggers of the Telerik syntax editor (Telerik.WinControls.SyntaxEditor): objects
' that mark words or regions of the text, registered with the editor. Keyword colouring and folding
' are the editor's renderer and are left out; the registry and the word tagger's rules work.
Imports Telerik.WinControls.UI
Imports Telerik.WinForms.SyntaxEditor.Core.Tagging

Namespace Telerik.WinForms.Controls.SyntaxEditor.Taggers

    Public Interface ITagger(Of T As ITag)
    End Interface

    Public Class TaggerBase(Of T As ITag)
        Implements ITagger(Of T)
        Public Sub New(editor As RadSyntaxEditorElement)
            Me.Editor = editor
        End Sub
        Public ReadOnly Property Editor As RadSyntaxEditorElement
    End Class

    ''' <summary>Classifies the words of a line by a word table.</summary>
    Public Class WordTaggerBase
        Inherits TaggerBase(Of ClassificationTag)

        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub

        Protected Overridable Function GetWordsToClassificationTypes() As Dictionary(Of String, ClassificationType)
            Return New Dictionary(Of String, ClassificationType)
        End Function

        Protected Overridable Function SplitIntoWords(value As String) As IList(Of String)
            Return Text.RegularExpressions.Regex.Split(value, "(\W)").Where(Function(w) w.Length > 0).ToList()
        End Function

        Protected Overridable Function TryGetClassificationType(word As String, ByRef classificationType As ClassificationType) As Boolean
            Return GetWordsToClassificationTypes().TryGetValue(word, classificationType)
        End Function

        ''' <summary>The classified words of a line, in order.</summary>
        Public Function GetClassifiedWords(line As String) As List(Of KeyValuePair(Of String, ClassificationType))
            Dim result As New List(Of KeyValuePair(Of String, ClassificationType))
            For Each w In SplitIntoWords(line)
                Dim ct As ClassificationType = Nothing
                If TryGetClassificationType(w, ct) Then result.Add(New KeyValuePair(Of String, ClassificationType)(w, ct))
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' No words are added here, so this tagger's GetClassifiedWords finds nothing, while the
    ''' Telerik SqlTagger classifies SQL keywords.
    ''' </summary>
    Public Class SqlTagger
        Inherits WordTaggerBase
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class XmlTagger
        Inherits WordTaggerBase
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class VisualBasicTagger
        Inherits WordTaggerBase
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class CSharpTagger
        Inherits WordTaggerBase
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class JavaScriptTagger
        Inherits WordTaggerBase
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class XmlFoldingTagger
        Inherits TaggerBase(Of FoldingRegionTag)
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class VisualBasicFoldingTagger
        Inherits TaggerBase(Of FoldingRegionTag)
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class CSharpFoldingTagger
        Inherits TaggerBase(Of FoldingRegionTag)
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    Public Class JavaScriptFoldingTagger
        Inherits TaggerBase(Of FoldingRegionTag)
        Public Sub New(editor As RadSyntaxEditorElement)
            MyBase.New(editor)
        End Sub
    End Class

    ''' <summary>The taggers registered with an editor, per tag type.</summary>
    Public Class TaggersRegistry
        Private ReadOnly _taggers As New List(Of Object)

        Public Sub RegisterTagger(Of T As ITag)(tagger As ITagger(Of T))
            If tagger IsNot Nothing AndAlso Not _taggers.Contains(tagger) Then _taggers.Add(tagger)
        End Sub

        Public Sub UnregisterTagger(Of T As ITag)(tagger As ITagger(Of T))
            _taggers.Remove(tagger)
        End Sub

        Public Function IsTaggerRegistered(Of T As ITag)(tagger As ITagger(Of T)) As Boolean
            Return tagger IsNot Nothing AndAlso _taggers.Contains(tagger)
        End Function
    End Class

End Namespace
