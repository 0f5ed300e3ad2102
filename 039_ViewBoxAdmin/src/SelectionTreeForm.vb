Imports System.Windows.Forms
Imports DevComponents.AdvTree
Imports ViewBox

Public Class SelectionTreeForm

    Public ReadOnly SelectedItems As New List(Of IViewBox)

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Setzt die Knoten zur Auswahl durch den Anwender
    ''' </summary>
    ''' <param name="nodes">Eine Liste aus Knoten zur Anzeige in einem Selection-Tree</param>
    ''' <param name="multiselect">Wahr, wenn Tree Multiselection darstellt</param>
    ''' <param name="caption">Titeltext für das Formular</param>
    ''' <param name="emptyTreeText">Der anzuzeigende Text, wenn nichts im Tree vorhanden ist</param>
    Public Sub SetNodeForSelection(nodes As List(Of Node), multiselect As Boolean, caption As String, emptyTreeText As String)
        'init
        Clear()

        Dim aVb As IViewBox

        'Nodes übertragen, wichtig: Manuell kopieren!
        For Each item In nodes
            ' Only text, image and tag are carried over; child nodes and other cells are not, and
            ' the Tag objects stay shared with the caller.
            Dim oNew As New Node(item.Text)
            oNew.Image = item.Image
            oNew.Tag = item.Tag
            aVb = TryCast(item.Tag, IViewBox)
            If Not aVb Is Nothing Then
                Dim c As New Cell(aVb.Description)
                oNew.Cells.Add(c)
            End If

            atSelection.Nodes.Add(oNew)
        Next
        'erst nach dem Hinzufügen
        atSelection.ExpandAll()
        atSelection.MultiSelect = multiselect
        Me.Text = caption
        lblMessage.Text = emptyTreeText
        MessageCheck()
    End Sub


    ''' <summary>
    ''' setzt den Tree in den Urzustand zurück
    ''' </summary>
    Public Sub Clear()
        ' The message label is not updated here; it changes only through SetNodeForSelection.
        atSelection.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' Zeigt eine Meldung an, wenn es keine Nodes gibt.
    ''' </summary>
    Private Sub MessageCheck()
        If atSelection.Nodes.Count > 0 Then
            'ggf. Meldung nicht mehr anzeigen
            lblMessage.Visible = False
            lblMessage.Anchor = AnchorStyles.None
        Else
            'Meldung anzeigen, alles auf 0
            If Not lblMessage.Visible Then
                lblMessage.BackColor = atSelection.BackColor
                lblMessage.Visible = True
                lblMessage.Location = atSelection.Location
                lblMessage.Size = atSelection.Size
                lblMessage.Anchor = atSelection.Anchor
            End If
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        SelectedItems.Clear()
        For Each sel As Node In atSelection.SelectedNodes
            ' TryCast gives Nothing for a node whose Tag is not an IViewBox, so selecting such a
            ' node adds a Nothing entry.
            SelectedItems.Add(TryCast(sel.Tag, IViewBox))
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button's DialogResult already closes the form; clearing here leaves the caller no stale
    ''' selection.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        SelectedItems.Clear()
    End Sub

    Private Sub SelectionTreeForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Me.Text is not touched here, so a caption set before showing is kept.
        colName.Text = My.Resources.Language.SelectionTreeForm_atSelection_colName
        colDescription.Text = My.Resources.Language.SelectionTreeForm_atSelection_colDescription
        OK_Button.Text = My.Resources.Language.Global_OK
        Cancel_Button.Text = My.Resources.Language.Global_Cancel
    End Sub

    Private Sub atSelection_NodeDoubleClick(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles atSelection.NodeDoubleClick
        OK_Button.PerformClick()
    End Sub
End Class
