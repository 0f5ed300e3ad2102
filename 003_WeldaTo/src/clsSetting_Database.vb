''' <summary>
''' A named SQL Server connection that triggers refer to by Name. Stored with XmlSerializer in the
''' vault dictionary.
''' </summary>
Public Class clsSetting_Database
    Public Property Name As String = String.Empty
    Public Property Server As String = String.Empty
    Public Property Database As String = String.Empty
    Public Property Loginname As String = String.Empty
    Public Property Password As String = String.Empty

    Public Function GetConnectionString() As String
        Return "Server=" & Server & ";Database=" & Database & ";User Id=" & Loginname & ";Password=" & Password & ";"
    End Function
End Class
