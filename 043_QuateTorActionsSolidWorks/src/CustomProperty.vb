''' <summary>
''' Immutable record for one custom property of a file and configuration. Each constructor fills a
''' different subset of fields. Any field a constructor does not set stays an empty string, and Type
''' stays Text.
''' </summary>
Public Class CustomProperty
    Public ReadOnly Property FilePath As String = ""
    Public ReadOnly Property Name As String = ""
    Public ReadOnly Property NewName As String = ""
    Public ReadOnly Property Value As String = ""
    Public ReadOnly Property EvaluatedValue As String = ""
    Public ReadOnly Property Configuration As String = ""
    Public ReadOnly Property Type As CustomPropertyType = CustomPropertyType.Text

    ''' <summary>
    ''' Identifies a property only by file, name and configuration; NewName, Value and
    ''' EvaluatedValue remain empty.
    ''' </summary>
    Public Sub New(filePath As String, name As String, configuration As String)
        _FilePath = filePath
        _Name = name
        _Configuration = configuration
    End Sub
    Public Sub New(filePath As String, name As String, newName As String, configuration As String)
        _FilePath = filePath
        _Name = name
        _NewName = newName
        _Configuration = configuration
    End Sub
    ''' <summary>
    ''' The only constructor that sets Type. The other constructors leave it as
    ''' CustomPropertyType.Text.
    ''' </summary>
    Public Sub New(filePath As String, name As String, value As String, configuration As String, type As CustomPropertyType)
        _FilePath = filePath
        _Name = name
        _Value = value
        _Configuration = configuration
        _Type = type
    End Sub

    ''' <summary>
    ''' Carries both the raw Value and its EvaluatedValue together with a rename target, but keeps
    ''' the default Type.
    ''' </summary>
    Public Sub New(filePath As String, name As String, newName As String, value As String, evaluatedValue As String, configuration As String)
        _FilePath = filePath
        _Name = name
        _NewName = newName
        _Value = value
        _EvaluatedValue = evaluatedValue
        _Configuration = configuration
    End Sub
End Class
