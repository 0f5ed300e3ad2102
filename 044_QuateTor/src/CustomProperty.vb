' Wraps one reflected property of an object for a custom property grid. The constructor reads the
' property's attributes once: display name, description, category and default value are kept as
' text, and the custom Variable, File, List and SyntaxEditor attributes become editor or
' type-converter attributes that the grid reads through Attributes. Text getters pass stored
' strings through CustomPropertyGrid.GetString on each read. Value reads and writes the live
' property by reflection, and DisplayValue picks a converter to turn the current value into text.
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports QuateTor.Interfaces

Public Class CustomProperty
    Private ReadOnly _displayName As String = String.Empty
    Private ReadOnly _category As String = String.Empty
    Private ReadOnly _description As String = String.Empty
    Private ReadOnly _defaultValue As Object = Nothing
    ''' <summary>
    ''' Default dialog title and filter, replaced when a File or SyntaxEditor attribute is present.
    ''' </summary>
    Private ReadOnly _fileDialogTitle As String = "Dateiauswahl (*.*)"
    Private ReadOnly _fileDialogFilter As String = "Alle Dateien (*.*)|*.*"
    Private ReadOnly _title As String = ""

    Private ReadOnly _pi As PropertyInfo = Nothing
    Private ReadOnly _cls As Object
    ''' <summary>
    ''' Attributes handed to the grid, which are only the ones the constructor passes through or
    ''' creates, not all the attributes found on the property.
    ''' </summary>
    Private ReadOnly _attributes As New List(Of Attribute)

    Public Sub New(cls As Object, pi As PropertyInfo)
        _Name = pi.Name
        ' The display name defaults to the property name and is replaced if a DisplayName
        ' attribute is found.
        _displayName = Name
        ' A property without a setter starts read-only, but a ReadOnlyAttribute found later
        ' overrides this either way.
        _ReadOnly = Not pi.CanWrite
        _Visible = True
        _List = Nothing
        _Type = pi.PropertyType
        _pi = pi

        _cls = cls

        Dim att() = pi.GetCustomAttributes(False)
        If att.Length > 0 Then
            For i = 0 To att.Length - 1
                ' Select Case True runs only the first case whose condition holds; the first four
                ' cases also match subclasses through IsAssignableFrom, while most later ones need
                ' the exact type.
                Select Case True
                    Case GetType(DisplayNameAttribute).IsAssignableFrom(att(i).GetType())
                        ' Display name, description and category are kept as text and not added to
                        ' _attributes, whereas the default value is both kept and passed on.
                        _displayName = CType(att(i), DisplayNameAttribute).DisplayName
                    Case GetType(DescriptionAttribute).IsAssignableFrom(att(i).GetType())
                        _description = CType(att(i), DescriptionAttribute).Description
                    Case GetType(CategoryAttribute).IsAssignableFrom(att(i).GetType())
                        _category = CType(att(i), CategoryAttribute).Category
                    Case GetType(System.ComponentModel.DefaultValueAttribute).IsAssignableFrom(att(i).GetType())
                        _defaultValue = CType(att(i), System.ComponentModel.DefaultValueAttribute).Value
                        _attributes.Add(CType(att(i), Attribute))
                    Case att(i).GetType() Is GetType(RequiredAttribute)
                        _Required = True
                    Case att(i).GetType() Is GetType(VariableAttribute)
                        ' The variable-list editor is added in every case, and OnlyVariable
                        ' additionally attaches StringVariableTypeConverter, which EditValue
                        ' checks to return names without percent signs.
                        If CType(att(i), VariableAttribute).OnlyVariable Then
                            _attributes.Add(New TypeConverterAttribute(GetType(Converter.StringVariableTypeConverter)))
                        End If
                        _attributes.Add(New EditorAttribute(GetType(Converter.VariableListTypeConverter), GetType(System.Drawing.Design.UITypeEditor)))
                    Case att(i).GetType() Is GetType(FileAttribute)
                        Select Case CType(att(i), FileAttribute).Dialog
                            Case FileAttribute.FileDialog.OpenDialog
                                _attributes.Add(New EditorAttribute(GetType(Converter.FileOpenDialog), GetType(System.Drawing.Design.UITypeEditor)))
                            Case FileAttribute.FileDialog.SaveDialog
                                _attributes.Add(New EditorAttribute(GetType(Converter.FileSaveDialog), GetType(System.Drawing.Design.UITypeEditor)))
                            Case FileAttribute.FileDialog.FolderDialog
                                _attributes.Add(New EditorAttribute(GetType(FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor)))
                        End Select
                        ' Title and filter are taken for every dialog kind, including the folder
                        ' dialog.
                        _fileDialogTitle = CType(att(i), FileAttribute).Title
                        _fileDialogFilter = CType(att(i), FileAttribute).Filter
                    Case att(i).GetType() Is GetType(ListAttribute)
                        ' Editable lists get a UI editor, and fixed lists get a type converter;
                        ' ShowVariable picks the variant that also offers variables.
                        If CType(att(i), ListAttribute).Editable Then
                            If CType(att(i), ListAttribute).ShowVariable Then
                                _attributes.Add(New EditorAttribute(GetType(Converter.EditListStringAndVariableTypeConverter), GetType(System.Drawing.Design.UITypeEditor)))
                            Else
                                _attributes.Add(New EditorAttribute(GetType(Converter.EditListStringTypeConverter), GetType(System.Drawing.Design.UITypeEditor)))
                            End If
                        Else
                            If CType(att(i), ListAttribute).ShowVariable Then
                                _attributes.Add(New TypeConverterAttribute(GetType(Converter.ListStringAndVariableTypeConverter)))
                            Else
                                _attributes.Add(New TypeConverterAttribute(GetType(Converter.ListStringTypeConverter)))
                            End If
                        End If
                        ' The allowed values are kept for whichever list editor or converter was
                        ' attached above.
                        _List = CType(att(i), ListAttribute).Values
                    Case att(i).GetType() Is GetType(SyntaxEditorAttribute)
                        Dim s As SyntaxEditorAttribute = CType(att(i), SyntaxEditorAttribute)
                        ' AsEditorAttribute decides whether to attach the syntax editor or pass
                        ' the raw attribute on, but the dialog, title and syntax settings are
                        ' copied in both cases.
                        If s.AsEditorAttribute Then
                            _attributes.Add(New EditorAttribute(GetType(Converter.SyntaxEditorConverter), GetType(System.Drawing.Design.UITypeEditor)))
                        Else
                            _attributes.Add(att(i))
                        End If
                        _fileDialogTitle = s.FileDialogTitle
                        _fileDialogFilter = s.FileDialogFilter
                        _title = s.Title
                        _SyntaxEditorSyntax = s.Syntax
                        _SyntaxEditorIo = s.Io
                    ' TypeOf also matches subclasses of ReadOnlyAttribute, so the flag follows the
                    ' attribute rather than CanWrite.
                    Case TypeOf att(i) Is System.ComponentModel.ReadOnlyAttribute
                        _ReadOnly = CType(att(i), System.ComponentModel.ReadOnlyAttribute).IsReadOnly
                    Case Else
                        ' Every unrecognized attribute is passed to the grid unchanged.
                        _attributes.Add(CType(att(i), Attribute))
                End Select
            Next
        End If
    End Sub

    Public ReadOnly Property List As List(Of String)
    Public ReadOnly Property Type As Type
    Public ReadOnly Property [ReadOnly] As Boolean = False
    Public ReadOnly Property Name As String = String.Empty

    Public ReadOnly Property DisplayName As String
        Get
            Return CustomPropertyGrid.GetString(_displayName)
        End Get
    End Property

    Public ReadOnly Property DefaultValue As Object
        Get
            ' The stored default is converted to String before the lookup, so the result is always
            ' text or Nothing.
            Return CustomPropertyGrid.GetString(CType(_defaultValue, String))
        End Get
    End Property

    Public ReadOnly Property Category As String
        Get
            Dim text As String = _category
            Dim tabs As String = ""
            ' Leading tabs are stripped before the lookup and put back afterwards; for example
            ' tab, tab, "General" looks up "General" and returns it with both tabs in front.
            Do While text.StartsWith(vbTab)
                tabs &= vbTab
                text = text.Substring(1)
            Loop
            Return tabs & CustomPropertyGrid.GetString(text)
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return CustomPropertyGrid.GetString(_description)
        End Get
    End Property

    Public ReadOnly Property Visible As Boolean = True
    Public ReadOnly Property Required As Boolean = False

    ''' <summary>
    ''' Reads the live property on every access, so the value always reflects the wrapped object.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return _pi.GetValue(_cls, Nothing)
        End Get
        Set
            ' The incoming value is converted to the property's declared type first, so the grid
            ' can hand in strings.
            _pi.SetValue(_cls, CustomPropertyGrid.ConvertToPropType(Value, _pi.PropertyType), Nothing)
        End Set
    End Property

    Public ReadOnly Property DisplayValue() As String
        Get
            Dim CustomAttributes() As System.Attribute = Attributes
            Dim TypeConverter As System.ComponentModel.TypeConverter = Nothing
            ' Converter priority: Boolean uses yes/no, enums use the enum converter, and other
            ' types use a TypeConverterAttribute from Attributes or else the converter registered
            ' for the value's type.
            If Type Is GetType(Boolean) Then
                'boolean as yes/no
                TypeConverter = New Converter.YesNoTypeConverter
            ElseIf Type.IsEnum Then
                TypeConverter = New Converter.EnumTypeConverter(Type)
            ElseIf Value IsNot Nothing Then
                'lookup the converter via attributes and type
                Dim ConverterAttribute As TypeConverterAttribute = TryCast((New AttributeCollection(CustomAttributes))(GetType(TypeConverterAttribute)), TypeConverterAttribute)
                Dim ConverterType As System.Type = Nothing
                If ConverterAttribute IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConverterAttribute.ConverterTypeName) Then
                    ' Type.GetType returns Nothing for a name it cannot resolve, which falls back
                    ' to the value's registered converter.
                    ConverterType = System.Type.GetType(ConverterAttribute.ConverterTypeName)
                End If
                If ConverterType IsNot Nothing Then
                    TypeConverter = CType(Activator.CreateInstance(ConverterType), System.ComponentModel.TypeConverter)
                Else
                    TypeConverter = ComponentModel.TypeDescriptor.GetConverter(Value)
                End If
            End If

            If TypeConverter IsNot Nothing Then
                Return TypeConverter.ConvertToString(Value)
            ElseIf Value IsNot Nothing Then
                Return Value.ToString()
            End If
            ' A non-Boolean, non-enum property whose value is Nothing displays as an empty string.
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Attributes() As Attribute()
        Get
            ' ToArray returns a new array on each call, so callers cannot change the stored list.
            Return _attributes.ToArray()
        End Get
    End Property

    Public ReadOnly Property FileDialogTitle() As String
        Get
            Return CustomPropertyGrid.GetString(_fileDialogTitle)
        End Get
    End Property

    Public ReadOnly Property FileDialogFilter() As String
        Get
            Return CustomPropertyGrid.GetString(_fileDialogFilter)
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return CustomPropertyGrid.GetString(_title)
        End Get
    End Property

    ''' <summary>
    ''' Stay at these defaults unless a SyntaxEditor attribute was found.
    ''' </summary>
    Public ReadOnly Property SyntaxEditorSyntax() As SyntaxEditorAttribute.SyntaxType = SyntaxEditorAttribute.SyntaxType.None

    Public ReadOnly Property SyntaxEditorIo() As SyntaxEditorAttribute.IoType = SyntaxEditorAttribute.IoType.NoVariable
End Class
