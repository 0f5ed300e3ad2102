''' <summary>
''' Moves User objects into or out of one Group, using two lists: the group's members and everyone
''' else in its AllUsers. Setting SelectedObject rebuilds both lists. The buttons, double-clicks and
''' the Delete key move the selected items and set each User's Group directly, then raise Changed
''' once per batch.
''' </summary>
Public Class Members
    Inherits System.Windows.Forms.UserControl

    Private _group As Group = Nothing

    Public Event Changed(ByVal s As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        lblMembers.Text = My.Resources.Language.Members_lblMembers
        lblAllUsers.Text = My.Resources.Language.Members_lblAllUsers
    End Sub

    Public Property SelectedObject() As Group
        Get
            Return _group
        End Get
        Set(ByVal value As Group)
            _group = value
            lstAllUsers.Items.Clear()
            lstMembers.Items.Clear()
            If value Is Nothing Then Return
            ' Membership is by reference: a user is listed here only if its Group is this same
            ' instance.
            For Each member As User In Linq.Enumerable.Where(Of User)(_group.AllUsers, Function(ByVal user As User) user.Group Is _group)
                ' The Tag keeps the User so the buttons can update it without a lookup by name.
                lstMembers.Items.Add(member.Name).Tag = member
            Next
            For Each other As User In Linq.Enumerable.Where(Of User)(_group.AllUsers, Function(ByVal user As User) Not (user.Group Is _group))
                lstAllUsers.Items.Add(other.Name).Tag = other
            Next
        End Set
    End Property

    Private Sub Members_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Each list gets half of what remains after the button and a 32-pixel margin. For example,
        ' with Width 400 and button width 30, (400-30-32)/2 gives 169.
        lstMembers.Width = CInt((Width - cmdDel.Width - 32) / 2)
        colMember.Width = lstMembers.Width - 22
        lstAllUsers.Width = lstMembers.Width
        colUser.Width = lstAllUsers.Width - 22
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim updated As Boolean = False
        ' The selection is copied first because moving items changes SelectedItems during the
        ' loop.
        For Each item As ListViewItem In lstAllUsers.SelectedItems.Cast(Of ListViewItem).ToList
            lstAllUsers.Items.Remove(item)
            lstMembers.Items.Add(item)
            TryCast(item.Tag, User).Group = _group
            updated = True
        Next
        If updated Then RaiseEvent Changed(Me, New EventArgs())
    End Sub

    Private Sub cmdDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDel.Click
        Dim updated As Boolean = False
        For Each item As ListViewItem In lstMembers.SelectedItems.Cast(Of ListViewItem).ToList
            lstMembers.Items.Remove(item)
            lstAllUsers.Items.Add(item)
            ' Removing sets Group to Nothing, so the user belongs to no group afterward.
            TryCast(item.Tag, User).Group = Nothing
            updated = True
        Next
        If updated Then RaiseEvent Changed(Me, New EventArgs())
    End Sub

    Private Sub lstAllusers_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstAllUsers.DoubleClick
        cmdAdd.PerformClick()
    End Sub

    Private Sub lstMembers_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstMembers.DoubleClick
        cmdDel.PerformClick()
    End Sub

    Private Sub lstMembers_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstMembers.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete : cmdDel.PerformClick()
        End Select
    End Sub
End Class
