''' <summary>
''' Lets the user build a list of lowercase, trimmed filter entries in lstFilter, either by picking
''' items from lstSelection or by typing into txtInput. SearchPattern exposes that list as one
''' semicolon-separated string: setting it replaces the list, and reading it rebuilds the string
''' from the current items. Each path that adds an entry first checks InList, so an entry differing
''' only in case or surrounding spaces is not added again.
''' </summary>
Friend Class FilterForm
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = My.Resources.Language.FilterForm_Title
        Me.lblSelectionFilter.Text = My.Resources.Language.FilterForm_lblSelectionFilter
        Me.lblUsedFilter.Text = My.Resources.Language.FilterForm_lblUsedFilter
        Me.ToolTip1.SetToolTip(Me.lstSelection, My.Resources.Language.FilterForm_lstSelectionT)
        Me.ToolTip1.SetToolTip(Me.lstFilter, My.Resources.Language.FilterForm_lstFilterT)
        Me.ToolTip1.SetToolTip(Me.txtInput, My.Resources.Language.FilterForm_txtInputT)
        Me.ToolTip1.SetToolTip(Me.cmdAdd, My.Resources.Language.FilterForm_cmdAddT)
        Me.ToolTip1.SetToolTip(Me.cmdDel, My.Resources.Language.FilterForm_cmdDelT)
        Me.cmdOk.Text = My.Resources.Language.FilterForm_cmdOk
        Me.cmdCancel.Text = My.Resources.Language.FilterForm_cmdCancel
    End Sub

    ''' <summary>
    ''' The getter joins the items in list order, so items "mp3" and "avi" give "mp3;avi", and an
    ''' empty list gives "".
    ''' </summary>
    Public Property SearchPattern As String
        Get
            Dim Pattern As String = ""

            For Each obj As System.Windows.Forms.ListViewItem In Me.lstFilter.Items
                If Not obj Is Nothing Then
                    If Pattern.Length > 0 Then
                        Pattern = Pattern & ";"
                    End If
                    Pattern = Pattern & obj.Text.ToLower.Trim
                End If
            Next

            Return Pattern
        End Get
        Set(value As String)
            ' The setter clears the list first, so the value replaces the list rather than
            ' extending it. Blank parts and case-insensitive duplicates are dropped, so " MP3;mp3;
            ' ;avi" yields "mp3" and "avi".
            Me.lstFilter.Items.Clear()
            For Each part As String In Split(value, ";")
                If part.Trim.Length > 0 Then
                    If InList(Me.lstFilter, part) = False Then
                        Me.lstFilter.Items.Add(part.ToLower.Trim)
                    End If
                End If
            Next
        End Set
    End Property

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        'add selected to used
        If Me.lstSelection.SelectedItems.Count > 0 Then
            For Each obj As ListViewItem In Me.lstSelection.SelectedItems
                If InList(Me.lstFilter, obj.Text) = False Then
                    Me.lstFilter.Items.Add(obj.Text.ToString.ToLower.Trim)
                End If
            Next
            Me.lstSelection.SelectedItems.Clear()
        End If

        ' add input to used filter
        If Me.txtInput.Text.Length > 0 Then
            ' Typed text is added after any selected items, and the box is then emptied, so each
            ' click uses up the input.
            If InList(Me.lstFilter, Me.txtInput.Text) = False Then
                Me.lstFilter.Items.Add(Me.txtInput.Text.ToLower.Trim)
            End If
            Me.txtInput.Text = ""
        End If
    End Sub

    Private Sub cmdDel_Click(sender As Object, e As EventArgs) Handles cmdDel.Click
        ' The selected items are copied first because removing them while enumerating
        ' SelectedItems would change that collection during the loop.
        Dim SelectedList As New List(Of ListViewItem)
        For Each lvi As ListViewItem In Me.lstFilter.SelectedItems
            SelectedList.Add(lvi)
        Next

        For Each lvi As ListViewItem In SelectedList
            Me.lstFilter.Items.Remove(lvi)
        Next
    End Sub

    Private Function InList(lst As ListView, filter As String) As Boolean
        For Each itm As ListViewItem In lst.Items
            ' Only the search term is trimmed here, because stored items were already trimmed and
            ' lowercased when added, so the match is case-insensitive.
            If itm.Text.ToLower = filter.Trim.ToLower Then Return True
        Next
        Return False
    End Function

    Private Sub lstSelection_DoubleClick(sender As Object, e As EventArgs) Handles lstSelection.DoubleClick
        ' add selected to used
        If Me.lstSelection.SelectedItems.Count > 0 Then
            ' A double-click does only the selection half of cmdAdd_Click and leaves txtInput
            ' untouched.
            For Each vas As ListViewItem In Me.lstSelection.SelectedItems
                If InList(Me.lstFilter, vas.Text) = False Then
                    Me.lstFilter.Items.Add(vas.Text.ToString.ToLower.Trim)
                End If
            Next
            Me.lstSelection.SelectedItems.Clear()
        End If
    End Sub

    Private Sub lstFilter_KeyDown(sender As Object, e As KeyEventArgs) Handles lstFilter.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                ' The Delete key reuses the delete button's handler, so both remove the same
                ' selected entries.
                Me.cmdDel.PerformClick()
        End Select
    End Sub

    Private Sub txtInput_GotFocus(sender As Object, e As EventArgs) Handles txtInput.GotFocus
        ' Clearing the selection on focus means a later Add click takes only the typed text, not
        ' earlier picks.
        Me.lstSelection.SelectedItems.Clear()
    End Sub

    Private Sub FilterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
