' Stand-in for Telerik.WinForms.SyntaxEditor.Core.Text.TextDocument (Telerik.WinForms.SyntaxEditor.Core):
' the text an editor shows and edits.
Namespace Telerik.WinForms.SyntaxEditor.Core.Text

    Public Class TextDocument

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(text As String)
            Me.Text = If(text, "")
        End Sub

        ''' <summary>The current text; the editor showing the document keeps it up to date.</summary>
        Public Property Text As String

        Public ReadOnly Property CurrentSnapshot As TextSnapshot
            Get
                Return New TextSnapshot(Text)
            End Get
        End Property

    End Class

    ''' <summary>The text of a document at one moment.</summary>
    Public Class TextSnapshot
        Private ReadOnly _text As String

        Public Sub New(text As String)
            _text = text
        End Sub

        Public Function GetText() As String
            Return _text
        End Function

        Public ReadOnly Property Length As Integer
            Get
                Return _text.Length
            End Get
        End Property
    End Class

End Namespace
