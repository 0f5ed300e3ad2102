''' <summary>
''' Describes a simple interface for an propery editor
''' </summary>

Public Interface IPropertyEditor
    ''' <summary>
    ''' Each operation receives file, property name and configuration in one CustomProperty
    ''' argument.
    ''' </summary>
    Sub WriteProperty(ByVal propertyData As CustomProperty)
    Function ReadProperty(ByVal propertyData As CustomProperty) As String
    Sub RenameProperty(ByVal propertyData As CustomProperty)
    Sub DeleteProperty(ByVal propertyData As CustomProperty)
End Interface
