' Stand-in for Telerik.WinControls.UI.RadSyntaxEditor (Telerik.WinControls.SyntaxEditor): a text
' editor control on a multi-line WinForms TextBox, with a search panel and a completion list.
Imports Telerik.WinForms.Controls.SyntaxEditor.Taggers
Imports Telerik.WinForms.Controls.SyntaxEditor.UI
Imports Telerik.WinForms.SyntaxEditor.Core.Text

Namespace Telerik.WinControls.UI

    Public Class RadSyntaxEditor
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Private _document As New TextDocument()
        Friend WithEvents Box As New TextBox With {.Multiline = True, .AcceptsReturn = True, .AcceptsTab = True, .WordWrap = False,
                                                   .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9.75!)}

        Public Sub New()
            SyntaxEditorElement = New RadSyntaxEditorElement(Me)
            Controls.Add(Box)
            Controls.Add(SyntaxEditorElement.SearchPanel)
        End Sub

        Public ReadOnly Property SyntaxEditorElement As RadSyntaxEditorElement
        ''' <summary>
        ''' The theme name is only stored, whereas the Telerik control applies the named theme.
        ''' </summary>
        Public Property ThemeName As String = ""
        ''' <summary>
        ''' Taggers and formats are only kept here; nothing in this control reads them to colour or
        ''' fold the text as the Telerik editor does.
        ''' </summary>
        Public ReadOnly Property TaggersRegistry As New TaggersRegistry()
        Public ReadOnly Property TextFormatDefinitions As New TextFormatDefinitionCollection()

        ''' <summary>The document shown; edits in the control update its Text.</summary>
        Public Property Document As TextDocument
            Get
                Return _document
            End Get
            Set(value As TextDocument)
                _document = If(value, New TextDocument())
                Box.Text = _document.Text
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private Sub Box_TextChanged(sender As Object, e As EventArgs) Handles Box.TextChanged
            _document.Text = Box.Text
        End Sub

        Private Sub Box_KeyDown(sender As Object, e As KeyEventArgs) Handles Box.KeyDown
            If e.KeyCode = Keys.F AndAlso e.Control Then
                SyntaxEditorElement.OpenFindDialog(Box.SelectedText)
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.F3 Then
                SyntaxEditorElement.SearchPanel.Find(Not e.Shift)
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.Space AndAlso e.Control Then
                SyntaxEditorElement.IntelliPrompts.CompletionListWindow.Show()
                e.SuppressKeyPress = True
            End If
        End Sub

    End Class

    ''' <summary>The editing part of the editor: read-only state, search panel, completion list.</summary>
    Public Class RadSyntaxEditorElement

        Friend Sub New(editor As RadSyntaxEditor)
            Me.Editor = editor
            SearchPanel = New SyntaxEditorSearchPanel(editor.Box)
            IntelliPrompts = New IntelliPrompts(editor.Box)
        End Sub

        Friend ReadOnly Property Editor As RadSyntaxEditor
        Public ReadOnly Property SearchPanel As SyntaxEditorSearchPanel
        Public ReadOnly Property IntelliPrompts As IntelliPrompts

        Public Property IsReadOnly As Boolean
            Get
                Return Editor.Box.ReadOnly
            End Get
            Set(value As Boolean)
                Editor.Box.ReadOnly = value
            End Set
        End Property

        ''' <summary>Shows the search panel with the text to find.</summary>
        Public Sub OpenFindDialog(searchText As String)
            SearchPanel.Open(searchText)
        End Sub

    End Class

End Namespace
