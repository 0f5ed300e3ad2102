''' <summary>
''' Holds one connection type: a name, the GUID of its required standard job, the GUIDs of further
''' jobs, and a sort order. The constructor starts with an empty GUID, an empty job list and an
''' Order of -1, so only the name begins unset.
''' </summary>
Public Class Connectiontype
    Private _name As String
    Private _StandardjobGuid As String
    Private _JobGuids As List(Of String)
    Private _Order As Integer

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Stored upper-cased, so values such as "abc" and "ABC" end up identical when compared
            ' later.
            _name = value.ToUpper
        End Set
    End Property

    <[Required]>
    Public Property StandardjobGuid() As String
        Get
            Return _StandardjobGuid
        End Get
        Set(ByVal value As String)
            _StandardjobGuid = value
        End Set
    End Property

    <IgnoreSave>
    Public Property JobGuids() As List(Of String)
        Get
            Return _JobGuids
        End Get
        Set(ByVal value As List(Of String))
            _JobGuids = value
        End Set
    End Property


    Public Property Order() As Integer
        Get
            Return _Order
        End Get
        Set(ByVal value As Integer)
            _Order = value
        End Set
    End Property

    Public Sub New()
        _StandardjobGuid = ""
        _JobGuids = New List(Of String)
        _Order = -1
    End Sub
End Class
