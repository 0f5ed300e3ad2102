''' <summary>
''' Holds a read-only pair of a name and a Long number, both set only through the constructor; the
''' empty-string and zero initialisers are replaced by whatever is passed, including Nothing for the
''' name.
''' </summary>
Public Class AttributeMapping
    Private _Name As String = String.Empty
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Private _Number As Long = 0
    Public ReadOnly Property Number() As Long
        Get
            Return _Number
        End Get
    End Property
    Public Sub New(ByVal sName As String, ByVal lNumber As Long)
        Try
            _Name = sName
            _Number = lNumber
        Catch ex As Exception
        End Try
    End Sub


End Class
