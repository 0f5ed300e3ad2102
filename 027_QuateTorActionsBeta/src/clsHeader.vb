''' <summary>
''' Holds one HTTP header as a name and value pair; lists of these are passed to
''' clsWebRequest.Request alongside the request options.
''' </summary>
Public Class clsHeader

    ''' <summary>
    ''' Leaves Name and Value as Nothing until they are set.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal sName As String, ByVal sValue As String)
        Name = sName
        Value = sValue
    End Sub

    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Value As String

    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

End Class
