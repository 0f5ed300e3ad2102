Imports ViewBox

''' <summary>
''' Holds no state of its own. Properties pass straight through to the grid and the member list, and
''' every forwarded event carries this control as sender instead of the inner control.
''' </summary>
Public Class MembersConfiguration

#Region "Events"
    ' Ereignisverwaltung
    Public Event Changed(ByVal s As Object, ByVal e As System.EventArgs)
    Public Event PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
    Public Event ItemAdded(ByVal s As Object, ByVal e As Members.MembersItemEventArgs)
    Public Event ItemRemoved(ByVal s As Object, ByVal e As Members.MembersItemEventArgs)
#End Region

    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    Public Sub EndEdit()

    End Sub

    ''' <summary>
    ''' Das aktuell zu bearbeitende Objekt.
    ''' </summary>
    Public Property SelectedObject() As IViewBox
        Get
            ' A grid holding Nothing returns Nothing here.
            Return CType(SolrotiaPropertyGrid1.SelectedObject, IViewBox)
        End Get
        Set(ByVal value As IViewBox)
            SolrotiaPropertyGrid1.SelectedObject = value
        End Set
    End Property

    ''' <summary>
    ''' Die Liste der aktuell enthaltenen Elemente.
    ''' </summary>
    Public Property SelectedItems() As Object
        Get
            Return Members1.SelectedItems
        End Get
        Set(ByVal value As Object)
            ' Stored as Object here; what the value may hold is decided by Members1.
            Members1.SelectedItems = value
        End Set
    End Property

    ''' <summary>
    ''' Die Liste der bisher enthaltenen Elemente.
    ''' </summary>
    Public Property AllItems() As Object
        Get
            Return Members1.AllItems()
        End Get
        Set(ByVal value As Object)
            Members1.AllItems = value
        End Set
    End Property

    ''' <summary>
    ''' Der Listenname auf der linken (hinzufügbare) Seite
    ''' </summary>
    Public Property SelectedListName() As String
        Get
            Return Members1.SelectedListName
        End Get
        Set(ByVal value As String)
            Members1.SelectedListName = value
        End Set
    End Property

    ''' <summary>
    ''' Der Listenname auf der rechten (aktiven) Seite.
    ''' </summary>
    Public Property AllListName() As String
        Get
            Return Members1.AllListName()
        End Get
        Set(ByVal value As String)
            Members1.AllListName = value
        End Set
    End Property

    ''' <summary>
    ''' Löst eine Änderung aus, wenn in der Entwicklungsumgebung ein Wert von Hand geändert wurde.
    ''' </summary>
    Private Sub SolrotiaPropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles SolrotiaPropertyGrid1.PropertyValueChanged
        ' Each grid edit raises PropertyValueChanged first and then Changed, so a handler
        ' subscribed to both sees two notifications for one edit.
        RaiseEvent PropertyValueChanged(Me, e)
        ' ERWAHRT:!!! Zusätzlich eine ChangedEvent auslösen, damit die Features auch von außen
        ' behandelt werden können
        RaiseEvent Changed(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Sobald die Liste geändert wurde, Ereignis auslösen.
    ''' </summary>
    Private Sub Members1_Changed(ByVal s As Object, ByVal e As System.EventArgs) Handles Members1.Changed
        ' List changes raise only Changed, never PropertyValueChanged.
        RaiseEvent Changed(Me, New System.EventArgs())
    End Sub

    Private Sub Members1_ItemAdded(ByVal s As Object, ByVal e As Members.MembersItemEventArgs) Handles Members1.ItemAdded
        ' The event arguments are handed on unchanged; only the sender is replaced.
        RaiseEvent ItemAdded(Me, e)
    End Sub

    Private Sub Members1_ItemRemoved(ByVal s As Object, ByVal e As Members.MembersItemEventArgs) Handles Members1.ItemRemoved
        RaiseEvent ItemRemoved(Me, e)
    End Sub

End Class
