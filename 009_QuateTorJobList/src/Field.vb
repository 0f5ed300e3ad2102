''' <summary>
''' Immutable description of one table or view column as read by DataSourceJobList.Fields: name,
''' .NET type, server type name, size, read-only and allow-null flags. All fields are set once in
''' the constructor, and TypeName is taken from the given type's own Name.
''' </summary>
Public Class Field
    Public ReadOnly Name As String = ""
    Public ReadOnly TypeName As String = ""
    Public ReadOnly Type As System.Type = Nothing
    Public ReadOnly Size As Long = 0
    Public ReadOnly [ReadOnly] As Boolean = False
    Public ReadOnly AllowDbNull As Boolean = True
    Public ReadOnly DataTypeName As String = ""

    Public Sub New(name As String, type As System.Type, dataTypeName As String, size As Long, [readonly] As Boolean, allowDbNull As Boolean)
        Me.Name = name
        Me.Type = type
        Me.Size = size
        Me.ReadOnly = [readonly]
        Me.AllowDbNull = allowDbNull
        Me.DataTypeName = dataTypeName
        Me.TypeName = type.Name
    End Sub
End Class
