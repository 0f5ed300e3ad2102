''' <summary>
''' A Windows Forms control for editing membership with two lists: one for members and one for
''' entries that can still be added. Each list item is keyed by the object's Guid and holds the
''' object in its Tag. The two list setters fill the views from any IEnumerable and then call
''' ListItemsRefresh, which removes from the all-entries list anything already among the members.
''' The Add and Delete buttons, double-clicks and the Delete key move items between the lists. Each
''' moved item raises ItemAdded or ItemRemoved, and each move that changes something raises one
''' Changed event.
''' </summary>
Public Class Members

#Region "Events"
    Public Shadows Event Changed(ByVal s As Object, ByVal e As EventArgs)
    Public Event ItemAdded(ByVal s As Object, ByVal e As MembersItemEventArgs)
    Public Event ItemRemoved(ByVal s As Object, ByVal e As MembersItemEventArgs)

    Public Class MembersItemEventArgs
        Inherits EventArgs

#Region "Properties"
        Public Property Item As IViewBox
#End Region

#Region "Constructor"
        Public Sub New(ByVal item As IViewBox)
            Me.Item = item
        End Sub
#End Region
    End Class
#End Region

#Region "Public Properties"
    Public Property SelectedListName() As String
        Get
            Return lblMembers.Text
        End Get
        Set(value As String)
            lblMembers.Text = value
        End Set
    End Property

    Public Property AllListName() As String
        Get
            Return lblAll.Text
        End Get
        Set(value As String)
            lblAll.Text = value
        End Set
    End Property

    Private _selectedItems As Object = Nothing
    Public Property SelectedItems As Object
        Get
            Return _selectedItems
        End Get
        Set(value As Object)
            _selectedItems = value
            lstSelected.Items.Clear()
            ' A value that is not IEnumerable leaves the members list empty. Members are read
            ' late-bound through Guid and Name, and the Guid becomes the item key that
            ' ListItemsRefresh looks up.
            If TypeOf (value) Is IEnumerable Then
                For Each item As Object In (TryCast(value, IEnumerable))
                    lstSelected.Items.Add(item.Guid, item.Name, -1).Tag = item
                Next
                ListItemsRefresh()
            End If
            ' Rebuild the all-entries list so entries hidden for an earlier selection return.
            AllItems = _allItems
        End Set
    End Property

    Private _allItems As Object = Nothing
    Public Property AllItems As Object
        Get
            Return _allItems
        End Get
        Set(value As Object)
            _allItems = value
            lstAll.Items.Clear()
            If TypeOf (value) Is IEnumerable Then
                For Each item As Object In (TryCast(value, IEnumerable))
                    lstAll.Items.Add(item.Guid, item.Name, -1).Tag = item
                Next
                ListItemsRefresh()
            End If
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
#End Region

#Region "Private & Internal Methods"

    ''' <summary>
    ''' Items are collected first and removed afterwards, because removing items while enumerating
    ''' lstAll.Items would break the enumeration. For example, if the all-entries list holds A, B
    ''' and C and B is a member, the list ends as A and C.
    ''' </summary>
    Private Sub ListItemsRefresh()
        ' Sicherstellen, dass alle Items in der Zugehörigen Liste
        ' auch für die Auswahl verfügbar sind
        Dim removedItems As New List(Of ListViewItem)
        For Each item As ListViewItem In lstAll.Items
            If lstSelected.Items.ContainsKey(CType(item.Tag, IViewBox).Guid) Then
                removedItems.Add(item)
            End If
        Next
        For Each item As ListViewItem In removedItems
            lstAll.Items.Remove(item)
        Next
    End Sub

    Private Sub Members_Resize(ByVal sender As Object, _
                     ByVal e As System.EventArgs) Handles Me.Resize
        ' Buttons Mittig ausrichten 
        lstSelected.Width = CInt((Me.Width - cmdDel.Width - 32) / 2)
        colMember.Width = lstSelected.Width - 22
        lstAll.Width = lstSelected.Width
        colUser.Width = lstAll.Width - 22
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim raiseChanged As Boolean = False

        ' ToList takes a copy of the selection, because moving items changes lstAll.SelectedItems
        ' during the loop. Each item is removed before it is added, since a ListViewItem can
        ' belong to only one ListView at a time.
        For Each item As ListViewItem In lstAll.SelectedItems.Cast(Of ListViewItem)().ToList()
            lstAll.Items.Remove(item)
            lstSelected.Items.Add(item)
            raiseChanged = True
            RaiseEvent ItemAdded(Me, New MembersItemEventArgs(CType(item.Tag, IViewBox)))
        Next

        ' Changed fires once per click, and only if at least one item moved, so a click with
        ' nothing selected stays silent.
        If raiseChanged Then
            RaiseEvent Changed(Me, New EventArgs()) 'Ereignis auslösen
        End If
    End Sub

    Private Sub cmdDel_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles cmdDel.Click
        Dim raiseChanged As Boolean = False

        ' This mirrors cmdAdd_Click. The copied selection allows each ListViewItem to move back
        ' into the all-entries list.
        For Each item As ListViewItem In lstSelected.SelectedItems.Cast(Of ListViewItem)().ToList()
            lstSelected.Items.Remove(item)
            lstAll.Items.Add(item)
            raiseChanged = True
            RaiseEvent ItemRemoved(Me, New MembersItemEventArgs(CType(item.Tag, IViewBox)))
        Next

        If raiseChanged Then
            RaiseEvent Changed(Me, New EventArgs()) 'Ereignis auslösen
        End If
    End Sub

    Private Sub lstAll_DoubleClick(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles lstAll.DoubleClick
        ' A double-click reuses the button handler, so the same events fire as for a click.
        cmdAdd.PerformClick()
    End Sub

    Private Sub lstSelected_DoubleClick(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles lstSelected.DoubleClick
        cmdDel.PerformClick()
    End Sub

    Private Sub lstSelected_KeyDown(sender As Object, _
                                   e As System.Windows.Forms.KeyEventArgs) Handles lstSelected.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                cmdDel.PerformClick()
        End Select
    End Sub
#End Region

End Class
