' Holds one custom property record as immutable data: file path, name, optional new name, value,
' evaluated value, configuration and type. Each field is ReadOnly, so it can only be set by one of
' the four constructors. Each constructor fills a different subset, and any field it skips keeps
' its initializer default.
#Region "Custom Objects"

Public Class CustomProperty

  Private ReadOnly _filePath As String = ""
  Private ReadOnly _name As String = ""
  Private ReadOnly _newName As String = ""
  Private ReadOnly _value As String = ""
  Private ReadOnly _evaluatedValue As String = ""
  Private ReadOnly _configuration As String = ""
  ''' <summary>
  ''' Type stays Text unless the constructor that takes a type argument is used.
  ''' </summary>
  Private ReadOnly _type As CustomPropertyType = CustomPropertyType.Text


  Public ReadOnly Property FilePath As String
    Get
      Return _filePath
    End Get
  End Property

  Public ReadOnly Property Name As String
    Get
      Return _name
    End Get
  End Property

  Public ReadOnly Property NewName As String
    Get
      Return _newName
    End Get
  End Property

  Public ReadOnly Property Value As String
    Get
      Return _value
    End Get
  End Property

  Public ReadOnly Property EvaluatedValue As String
    Get
      Return _evaluatedValue
    End Get
  End Property

  Public ReadOnly Property Configuration As String
    Get
      Return _configuration
    End Get
  End Property

  Public ReadOnly Property Type As CustomPropertyType
    Get
      Return _type
    End Get
  End Property


  ''' <summary>
  ''' Only path, name and configuration are set, so NewName, Value and EvaluatedValue keep their
  ''' defaults.
  ''' </summary>
  Public Sub New(filePath As String,
                 name As String,
                 configuration As String)

    Me._filePath = filePath
    Me._name = name
    Me._configuration = configuration

  End Sub

  ''' <summary>
  ''' Same as the three-argument form, plus NewName.
  ''' </summary>
  Public Sub New(filePath As String,
                 name As String,
                 newName As String,
                 configuration As String)

    Me._filePath = filePath
    Me._name = name
    Me._newName = newName
    Me._configuration = configuration

  End Sub


  ''' <summary>
  ''' This is the only constructor that sets Type.
  ''' </summary>
  Public Sub New(filePath As String,
                 name As String,
                 value As String,
                 configuration As String,
                 type As CustomPropertyType)

    Me._filePath = filePath
    Me._name = name
    Me._value = value
    Me._configuration = configuration
    Me._type = type

  End Sub

  ''' <summary>
  ''' Sets every field except Type, so Type is always Text here.
  ''' </summary>
  Public Sub New(filePath As String,
                 name As String,
                 newName As String,
                 value As String,
                 evaluatedValue As String,
                 configuration As String)

    Me._filePath = filePath
    Me._name = name
    Me._newName = newName
    Me._value = value
    Me._evaluatedValue = evaluatedValue
    Me._configuration = configuration

  End Sub


End Class


#End Region
