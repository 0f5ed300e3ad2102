' Shows a modal text editor built on the Telerik syntax editor and hands the edited text back to
' the caller through EditedText and DialogResult. The constructor turns each SyntaxType flag into
' highlighting and folding taggers, adds a tagger and a completion list for the caller's
' variables, and loads the starting text. When the IoType includes WriteWithDialog, the file menu
' can open and save files, and CheckTaggerForVbCs switches between the VB and C# taggers by file
' extension. OK, Exit and closing with the window frame all store the editor text; only Cancel
' skips that.
Imports System.IO
Imports System.Resources
Imports QuateTor.Interfaces.SyntaxEditorAttribute
Imports Telerik.WinControls.Localization
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Localization
Imports Telerik.WinForms.Controls.SyntaxEditor
Imports Telerik.WinForms.Controls.SyntaxEditor.Taggers
Imports Telerik.WinForms.Controls.SyntaxEditor.UI
Imports Telerik.WinForms.Controls.SyntaxEditor.UI.IntelliPrompt.Completion
Imports Telerik.WinForms.SyntaxEditor.Core
Imports Telerik.WinForms.SyntaxEditor.Core.Editor
Imports Telerik.WinForms.SyntaxEditor.Core.Tagging
Imports Telerik.WinForms.SyntaxEditor.Core.Text

Public Class EditorWindow

    Public Property EditedText As String

    Public Property File As String

    Private Property Syntax As SyntaxType = SyntaxType.None

    Private Property Io As IoType = IoType.Read

    Private Property FileDialogFilter As String

    Private Property FileDialogTitle As String

    Private Property Title As String
    Private Property JobDir As String
    Private Property IsReadOnly As Boolean = False

    ''' <summary>
    ''' Kept in fields, unlike the SQL, XML and JavaScript taggers, so that CheckTaggerForVbCs can
    ''' register and unregister them later.
    ''' </summary>
    Private ReadOnly _vbTagger As VisualBasicTagger = Nothing
    Private ReadOnly _vbTaggerFolding As VisualBasicFoldingTagger = Nothing
    Private ReadOnly _csTagger As CSharpTagger = Nothing
    Private ReadOnly _csTaggerFolding As CSharpFoldingTagger = Nothing

    ''' <summary>
    ''' Set only by Cancel, so that FormClosing does not store the text and report OK for that
    ''' close.
    ''' </summary>
    Private _cancel As Boolean = False
    ''' <summary>
    ''' Filled once in the constructor and handed to the completion list window that "Insert
    ''' variable" opens.
    ''' </summary>
    Private ReadOnly _completionListItems As New CompletionInfoCollection

    Public Sub New(ByVal syntax As SyntaxType, ByVal io As IoType,
                   ByVal title As String, ByVal text As String, variables As List(Of String),
                   ByVal file As String, ByVal fileDialogTitle As String,
                   ByVal fileDialogFilter As String, jobDir As String, isReadOnly As Boolean)

        ' Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Matches any German UI culture name, for example "de-DE" or "de-AT"; other cultures keep
        ' the control's default strings.
        If Globalization.CultureInfo.CurrentUICulture.Name.StartsWith("de") Then
            LocalizationProvider(Of RadSyntaxEditorLocalizationProvider).CurrentProvider = New GermanRadSyntaxEditorLocalizationProvider()
        End If

        ' Syntax is a flag set, so several languages can be combined and each set flag registers
        ' its own taggers.
        If (syntax And SyntaxType.Sql) > 0 Then
            syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(New SqlTagger(syntaxEditor.SyntaxEditorElement))
        End If

        'Fügt das Syntax Folding der XML Schnittstelle hinzu
        If (syntax And SyntaxType.Xml) > 0 Then
            syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(New XmlFoldingTagger(syntaxEditor.SyntaxEditorElement))
            syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(New XmlTagger(syntaxEditor.SyntaxEditorElement))
        End If

        If (syntax And SyntaxType.Vb) > 0 Then
            _vbTaggerFolding = New VisualBasicFoldingTagger(syntaxEditor.SyntaxEditorElement)
            _vbTagger = New VisualBasicTagger(syntaxEditor.SyntaxEditorElement)
        End If

        'Fügt dem Editor Syntax Highlightning wie VB.Net hinzu
        If (syntax And SyntaxType.Vb) > 0 Then
            _vbTaggerFolding = New VisualBasicFoldingTagger(syntaxEditor.SyntaxEditorElement)
            _vbTagger = New VisualBasicTagger(syntaxEditor.SyntaxEditorElement)
            syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(_vbTaggerFolding)
            syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(_vbTagger)
        End If

        'Fügt dem Editor Syntax Highlightning wie C# hinzu
        If (syntax And SyntaxType.Cs) > 0 Then
            _csTagger = New CSharpTagger(syntaxEditor.SyntaxEditorElement)
            _csTaggerFolding = New CSharpFoldingTagger(syntaxEditor.SyntaxEditorElement)
            syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(_csTaggerFolding)
            syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(_csTagger)
        End If

        'Fügt dem Editor Syntax Highlightning wie Java Script hinzu
        If (syntax And SyntaxType.Js) > 0 Then
            syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(New JavaScriptFoldingTagger(syntaxEditor.SyntaxEditorElement))
            syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(New JavaScriptTagger(syntaxEditor.SyntaxEditorElement))
        End If

        Me.Syntax = syntax
        Me.Io = io
        ' Placed after Syntax and Io are assigned, because CheckTaggerForVbCs reads both to decide
        ' whether it may switch taggers.
        If Not [String].IsNullOrEmpty(file) Then CheckTaggerForVbCs(file)

        syntaxEditor.Document = New TextDocument("Test")

        'VCompleter
        Dim sortedVariables As List(Of String) = variables.ToList()
        sortedVariables.Sort()
        syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(New VariablesTagger(syntaxEditor.SyntaxEditorElement, sortedVariables))

        ' Gives the "Variable" classification produced by VariablesTagger its look: coral text on
        ' light gray with a green underline.
        syntaxEditor.TextFormatDefinitions.AddLast(VariablesTagger.VariableClassificationType, New TextFormatDefinition(
                                                       New SolidBrush(Color.Coral), New SolidBrush(Color.LightGray),
                                                       New UnderlineInfo(New SolidBrush(Color.Green), Layers.Underline.UnderlineDecorations.Line), New Pen(New SolidBrush(Color.Green), 2)))

        For Each v As String In sortedVariables
            ' Each entry takes the name with every "%" removed as its first argument and the full
            ' name, percent signs included, as its third.
            _completionListItems.Add(New CompletionInfo(v.Replace("%", ""), "", v, Nothing))
        Next

        syntaxEditor.SyntaxEditorElement.IntelliPrompts.CompletionListWindow.Presenter.CompletionListItems = _completionListItems

        ' File, dialog title and filter are kept only in dialog mode; otherwise File stays empty
        ' and the window title shows no file.
        If (io And IoType.WriteWithDialog) > 0 Then
            Me.File = [file]
            Me.FileDialogTitle = fileDialogTitle
            Me.FileDialogFilter = fileDialogFilter
        End If

        Me.Syntax = syntax
        Me.Io = io
        Me.EditedText = text
        Me.Title = title
        Me.Text = Me.GetTitle
        Me.JobDir = jobDir
        Me.IsReadOnly = isReadOnly

        syntaxEditor.Document = New TextDocument(text)

        miFile.Text = My.Resources.Language.EditorWindow_Menu_File
        miExit.Text = My.Resources.Language.EditorWindow_Menu_Exit
        miEdit.Text = My.Resources.Language.EditorWindow_Menu_Edit
        miFindReplace.Text = My.Resources.Language.EditorWindow_Menu_FindReplace
        miInsertVariable.Text = My.Resources.Language.EditorWindow_Menu_InsertVariable

        cmdOk.Text = My.Resources.Language.EditorWindow_cmdOk
        cmdCancel.Text = My.Resources.Language.EditorWindow_cmdCancel

        ' Read-only mode hides OK, relabels Cancel as Exit and locks the editor, so the caller
        ' gets DialogResult.Cancel back.
        If isReadOnly Then
            cmdOk.Visible = False
            cmdCancel.Text = My.Resources.Language.EditorWindow_Menu_Exit
            syntaxEditor.SyntaxEditorElement.IsReadOnly = True
        End If

    End Sub

    ''' <summary>
    ''' Builds the window caption from Title and File, leaving out whichever is empty: "Script" and
    ''' "a.vb" give "Script - a.vb", "Script" alone gives "Script", and both empty give "Syntax
    ''' Editor".
    ''' </summary>
    Private Function GetTitle() As String
        If [String].IsNullOrEmpty(Me.Title) Then
            If [String].IsNullOrEmpty([File]) Then
                Return "Syntax Editor"
            Else
                Return String.Format("{0}", [File])
            End If
        Else
            If [String].IsNullOrEmpty([File]) Then
                Return String.Format("{0}", Title)
            Else
                Return String.Format("{0} - {1}", Title, [File])
            End If
        End If
    End Function

    Private Sub EditorForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Gives the search panel's Find All button the same width as Replace All.
        syntaxEditor.SyntaxEditorElement.SearchPanel.FindAllButton.Width = syntaxEditor.SyntaxEditorElement.SearchPanel.ReplaceAllButton.Width
        ' Without WriteWithDialog, Open and Save As are hidden and disabled, so their handlers
        ' cannot run.
        If (Me.Io And IoType.WriteWithDialog) = 0 Then
            miOpen.Visible = False
            miOpen.Enabled = False
            miSaveAs.Visible = False
            miSaveAs.Enabled = False
        End If
    End Sub

    Private Sub EditorWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Form.Close raises UserClosing, so OK and Exit pass through here too and store the same
        ' values again; closing with the window frame therefore also counts as OK, and only
        ' Cancel, through _cancel, skips it.
        If e.CloseReason = CloseReason.UserClosing And Not _cancel Then
            Me.EditedText = Me.GetEditorText
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.EditedText = Me.GetEditorText
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Set before Close so the FormClosing handler does not overwrite the result with OK.
        _cancel = True
        Me.Close()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub miFindReplace_Click(sender As Object, e As EventArgs) Handles miFindReplace.Click
        ' In read-only mode the replace controls are disabled before the search panel opens, so
        ' only searching stays possible.
        If IsReadOnly Then
            syntaxEditor.SyntaxEditorElement.SearchPanel.ReplaceAllButton.Enabled = False
            syntaxEditor.SyntaxEditorElement.SearchPanel.ReplaceButton.Enabled = False
            syntaxEditor.SyntaxEditorElement.SearchPanel.ReplaceTextBox.Enabled = False
        End If

        ' An empty string opens the find dialog with no search text filled in.
        syntaxEditor.SyntaxEditorElement.OpenFindDialog(String.Empty)
    End Sub

    Private Sub miInsertVariable_Click(sender As Object, e As EventArgs) Handles miInsertVariable.Click
        syntaxEditor.SyntaxEditorElement.IntelliPrompts.CompletionListWindow.Show()
    End Sub

    Private Sub miExit_Click(sender As Object, e As EventArgs) Handles miExit.Click
        Me.EditedText = Me.GetEditorText
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub miOpen_Click(sender As Object, e As EventArgs) Handles miOpen.Click
        Dim fileDialog = New OpenFileDialog()
        ' The dialog starts on the current file's name and folder when one is known;
        ' CheckFileExists rejects names that do not exist.
        If Not [String].IsNullOrEmpty(Me.File) Then
            fileDialog.FileName = Path.GetFileName(Me.File)
        End If
        fileDialog.Title = Me.FileDialogTitle
        fileDialog.Filter = Me.FileDialogFilter
        fileDialog.ShowReadOnly = False
        fileDialog.ValidateNames = True
        fileDialog.CheckFileExists = True
        If Not [String].IsNullOrEmpty(Me.File) Then
            fileDialog.InitialDirectory = Path.GetDirectoryName(Me.File)
        End If
        If fileDialog.ShowDialog = DialogResult.OK Then
            Me.File = fileDialog.FileName
            ' The whole file replaces the document; afterwards the caption and the VB or C#
            ' taggers are updated for the new file name.
            syntaxEditor.Document = New TextDocument(System.IO.File.ReadAllText(Me.File))
            Me.Text = GetTitle()
            CheckTaggerForVbCs(File)
        End If
        fileDialog = Nothing
    End Sub

    ''' <summary>
    ''' Switches between the VB and C# taggers by the file's extension, compared case-insensitively,
    ''' so ".VB" and ".vb" act alike. It does nothing outside dialog mode, when the masked Syntax
    ''' equals SyntaxType.None, or unless both the VB and C# taggers were created, which needs the
    ''' Vb and Cs flags together. Any other extension leaves the current registration as it is.
    ''' </summary>
    Private Sub CheckTaggerForVbCs(file As String)

        If Not (Me.Io And IoType.WriteWithDialog) > 0 Then
            Return
        End If
        If (Me.Syntax And Not SyntaxType.None) = SyntaxType.None Then
            Return
        End If
        If _vbTagger Is Nothing OrElse _csTagger Is Nothing Then
            Return
        End If

        Select Case Path.GetExtension(file).ToLower()
            Case ".vb"
                ' Each tagger is checked before it is unregistered or registered, so calling this
                ' again for the same extension changes nothing.
                If syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of ClassificationTag)(_csTagger) Then syntaxEditor.TaggersRegistry.UnregisterTagger(Of ClassificationTag)(_csTagger)
                If syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of FoldingRegionTag)(_csTaggerFolding) Then syntaxEditor.TaggersRegistry.UnregisterTagger(Of FoldingRegionTag)(_csTaggerFolding)
                If Not syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of ClassificationTag)(_vbTagger) Then syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(_vbTagger)
                If Not syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of FoldingRegionTag)(_vbTaggerFolding) Then syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(_vbTaggerFolding)
            Case ".cs"
                If syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of ClassificationTag)(_vbTagger) Then syntaxEditor.TaggersRegistry.UnregisterTagger(Of ClassificationTag)(_vbTagger)
                If syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of FoldingRegionTag)(_vbTaggerFolding) Then syntaxEditor.TaggersRegistry.UnregisterTagger(Of FoldingRegionTag)(_vbTaggerFolding)
                If Not syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of ClassificationTag)(_csTagger) Then syntaxEditor.TaggersRegistry.RegisterTagger(Of ClassificationTag)(_csTagger)
                If Not syntaxEditor.TaggersRegistry.IsTaggerRegistered(Of FoldingRegionTag)(_csTaggerFolding) Then syntaxEditor.TaggersRegistry.RegisterTagger(Of FoldingRegionTag)(_csTaggerFolding)
        End Select

    End Sub

    Private Sub miSaveAs_Click(sender As Object, e As EventArgs) Handles miSaveAs.Click
        Dim fileDialog = New SaveFileDialog()
        If Not [String].IsNullOrEmpty(Me.File) Then
            fileDialog.FileName = Path.GetFileName(Me.File)
        End If
        fileDialog.Title = Me.FileDialogTitle
        fileDialog.Filter = Me.FileDialogFilter
        fileDialog.ValidateNames = True
        ' A save starts in JobDir when one is given; only then does it fall back to the folder of
        ' the current file.
        If Not [String].IsNullOrEmpty(Me.JobDir) Then
            fileDialog.InitialDirectory = Me.JobDir
        ElseIf Not [String].IsNullOrEmpty(Me.File) Then
            fileDialog.InitialDirectory = Path.GetDirectoryName(Me.File)
        End If
        If fileDialog.ShowDialog = DialogResult.OK Then
            Me.File = fileDialog.FileName
            ' Writes the text with normalized line endings, then updates the caption and the
            ' taggers for the new name.
            System.IO.File.WriteAllText(Me.File, Me.GetEditorText())
            Me.Text = Me.GetTitle
            CheckTaggerForVbCs(File)
        End If
        fileDialog = Nothing
    End Sub

    Private Function GetEditorText() As String

        ' Turns every line break into CRLF: "a\r\nb\nc" becomes "a\nb\nc" and then "a\r\nb\r\nc".
        ' A lone CR is left as it is.
        Return syntaxEditor.Document.CurrentSnapshot.GetText().Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)

    End Function

    ''' <summary>
    ''' Highlights the caller's variables, written as "%name%", by splitting each line so that every
    ''' known variable becomes a word of its own and looking that word up in a dictionary.
    ''' </summary>
    Public Class VariablesTagger
        Inherits WordTaggerBase

        ''' <summary>
        ''' Both collections are Shared, so every instance uses the same ones. The dictionary is
        ''' cleared for each new instance, while _variables keeps the names of all earlier
        ''' instances.
        ''' </summary>
        Private Shared ReadOnly WordsToClassificationType As New Dictionary(Of String, ClassificationType)
        Public Shared ReadOnly VariableClassificationType As New ClassificationType("Variable")
        Private Shared ReadOnly _variables As New List(Of String)

        Shared Sub New()
            WordsToClassificationType = New Dictionary(Of String, ClassificationType)()
        End Sub

        Public Sub New(ByVal editor As RadSyntaxEditorElement, variables As List(Of String))
            MyBase.New(editor)

            WordsToClassificationType.Clear()
            For Each v In variables
                _variables.Add(v)
                ' Dictionary.Add throws ArgumentException when the same name appears twice in
                ' variables.
                WordsToClassificationType.Add(v, VariableClassificationType)
            Next

        End Sub

        Protected Overrides Function GetWordsToClassificationTypes() As Dictionary(Of String, ClassificationType)
            Return WordsToClassificationType
        End Function

        ''' <summary>
        ''' Scans for "%" pairs and splits the text around each pair that encloses a known variable.
        ''' Example with "%x%" known: "a %x% b" gives "a ", "%x%" and " b". Two neighbouring "%"
        ''' signs simply reset the scan. When a pair encloses an unknown name, its closing "%"
        ''' becomes the new opening one, so "%y%x%" gives "%y" and "%x%".
        ''' </summary>
        Protected Overrides Function SplitIntoWords(ByVal value As String) As IList(Of String)
            Dim iStart = -1
            Dim iEndLast = 0
            Dim iLast = 0
            Dim result = New List(Of String)()

            While iLast <= value.Length - 1
                If value.Substring(iLast, 1) = "%" Then
                    If iStart = -1 Then
                        iStart = iLast
                    Else
                        Dim word = value.Substring(iStart, iLast - iStart + 1)
                        If iLast - iStart = 1 Then
                            iStart = -1
                        ElseIf _variables.Contains(word) Then
                            ' Everything between the end of the last match and the opening "%" is
                            ' kept as one piece of plain text.
                            If iEndLast < iLast Then
                                result.Add(value.Substring(iEndLast, iStart - iEndLast))
                            End If

                            result.Add(word)
                            iStart = -1
                            iEndLast = iLast + 1
                        Else
                            iStart = iLast
                        End If
                    End If
                End If
                iLast += 1
            End While
            ' Adds any text left after the last matched variable as a final piece.
            If iEndLast < value.Length Then
                result.Add(value.Substring(iEndLast, value.Length - iEndLast))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Only calls the base class, which looks the word up in the dictionary returned by
        ''' GetWordsToClassificationTypes.
        ''' </summary>
        Protected Overrides Function TryGetClassificationType(word As String, ByRef classificationType As ClassificationType) As Boolean
            Return MyBase.TryGetClassificationType(word, classificationType)
        End Function

    End Class

    ''' <summary>
    ''' German texts for the search panel; any id not listed falls back to the base provider's
    ''' string.
    ''' </summary>
    Public Class GermanRadSyntaxEditorLocalizationProvider
        Inherits RadSyntaxEditorLocalizationProvider

        Public Overrides Function GetLocalizedString(id As String) As String
            Select Case id
                Case "FindTextBox"
                    Return "Suchen..."
                Case "ReplaceTextBox"
                    Return "Ersetzen..."
                Case "FindPrevious"
                    Return "Rückwärts suchen (Shift + F3)"
                Case "FindNext"
                    Return "Weiter suchen (F3)"
                Case "FindAll"
                    Return "Alle suchen"
                Case "Replace"
                    Return "Ersetzen"
                Case "ReplaceAll"
                    Return "Alle ersetzen"
                Case Else
                    Return MyBase.GetLocalizedString(id)
            End Select
        End Function
    End Class

End Class
