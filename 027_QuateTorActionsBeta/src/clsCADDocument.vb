''' <summary>
''' Holds the identifying fields of one CAD document, copied from a DataRow at construction and
''' exposed as read-write string properties.
''' </summary>
Public Class clsCADDocument


    ''' <summary>
    ''' The source row is kept but read only once, so later changes to it do not reach the
    ''' properties.
    ''' </summary>
    Private moDatarow As Datarow

    Public sub New(Byval oRow As DataRow)
        moDatarow = oRow
        ReadContent
    End sub

    Private Sub ReadContent()
        ' Columns are read in a fixed order and any exception stops the copy silently, so a
        ' missing column leaves that property and all later ones as Nothing; for example a row
        ' without revision keeps id, owner, title and name but leaves revision, state and
        ' collabspace as Nothing.
        Try
            ' ToString turns a DBNull value into an empty string rather than failing.
            id = moDatarow.Item("id").ToString()
            owner = moDatarow.Item("owner").ToString()
            title = moDatarow.Item("title").ToString()
            name = moDatarow.Item("name").ToString()
            revision = moDatarow.Item("revision").ToString()
            state = moDatarow.Item("state").ToString()
            collabspace = moDatarow.Item("collabspace").ToString()
        Catch ex As System.Exception
            'Dummy
        End Try
    End Sub

    Private _id As String
    Public Property id As String
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property

    Private _owner As String
    Public Property owner As String
        Get
            Return _owner
        End Get
        Set(value As String)
            _owner = value
        End Set
    End Property

    Private _title As String
    Public Property title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property

    Private _name As String
    Public Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property


    Private _revision As String
    Public Property revision As String
        Get
            Return _revision
        End Get
        Set(value As String)
            _revision = value
        End Set
    End Property

    Private _state As String
    Public Property state As String
        Get
            Return _state
        End Get
        Set(value As String)
            _state = value
        End Set
    End Property

    Private _collabspace As String
    Public Property collabspace As String
        Get
            Return _collabspace
        End Get
        Set(value As String)
            _collabspace = value
        End Set
    End Property

End Class
