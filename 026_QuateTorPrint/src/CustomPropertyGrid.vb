' Lets a Windows Forms property grid show and edit the public properties of any object through a
' wrapper, with labels, categories, descriptions and list entries looked up in resources.
' CustomClass.Fill reflects over the object, stores one CustomProperty per property and sets the
' shared resource manager that GetString reads. Each later Fill replaces that manager, including
' the nested Fill calls run for items of generic lists. The grid gets CustomPropertyDescriptor
' objects from CustomClass.GetProperties; these read and write values through CustomProperty and
' add yes/no and enum-description converters. Attributes on the source properties pick the file,
' folder and list editors defined here, and PropertyGridSite supplies a site whose value UI
' service marks required properties that are still empty.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms.Design

''' <summary>
''' Outer container for the nested wrapper, descriptor, converter and editor types. Its own members
''' are only the shared resource manager and the GetString lookup, which all nested types use for
''' display text.
''' </summary>
Class CustomPropertyGrid

    ''' <summary>
    ''' Shared by every wrapper in the process and overwritten by each CustomClass.Fill. While it is
    ''' Nothing, GetString returns its keys unchanged.
    ''' </summary>
    Private Shared _LocRM As Resources.ResourceManager

    ''' <summary>
    ''' Treats name as a resource key and returns the localized text. It returns the key itself when
    ''' no manager is set or the key has no entry: "Printer" with no matching resource comes back as
    ''' "Printer", and Nothing returns Nothing.
    ''' </summary>
    Private Shared Function GetString(name As String) As String
        Dim ret As String = Nothing
        If name IsNot Nothing Then
            If _LocRM IsNot Nothing Then
                ret = _LocRM.GetString(name)
            End If
            If ret Is Nothing Then
                ret = name
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Collection of CustomProperty entries for one wrapped object. Because it implements
    ''' ICustomTypeDescriptor, the grid sees these entries as the wrapper's properties instead of
    ''' the wrapper's own reflected members. Fill must run before the wrapper is given to the grid,
    ''' since the list starts empty.
    ''' </summary>
    <TypeConverter(GetType(PropertySorter))> _
    Public Class CustomClass
        Inherits CollectionBase
        Implements ICustomTypeDescriptor


        ''' <summary>
        ''' The object passed to the latest Fill. Each CustomProperty entry keeps its own reference
        ''' to it for reading and writing values.
        ''' </summary>
        Private _instance As Object


        ''' <summary>
        ''' Tries a resource set named after the object's namespace plus ".Language" in the object's
        ''' assembly, and falls back to rm when that lookup throws. The chosen manager goes into the
        ''' shared _LocRM, so it changes text for every wrapper, not just this one.
        ''' </summary>
        Public Sub Fill(cls As Object, Optional rm As Resources.ResourceManager = Nothing)
            Try
                Dim res = cls.GetType.Assembly
                Dim MyLocRM As Resources.ResourceManager = New Resources.ResourceManager(cls.GetType.Namespace & ".Language", res)
                ' The returned set is discarded. With tryParents True the call throws when no
                ' usable resources exist, which sends control to the catch before the new manager
                ' is stored.
                MyLocRM.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
                _LocRM = MyLocRM
            Catch ex As Exception
                _LocRM = rm
            End Try
            ' Existing entries are not cleared, so a second Fill appends another full set of
            ' properties after the first.
            _instance = cls
            ' Type.GetProperties yields all public properties, so properties without a setter are
            ' included. CustomProperty marks them read-only unless a ReadOnlyAttribute says
            ' otherwise.
            For Each pi As PropertyInfo In cls.GetType.GetProperties
                Add(New CustomProperty(cls, pi))
            Next
        End Sub


        ''' <summary>
        ''' Each call builds a new PropertyGridSite, so every returned site carries its own value UI
        ''' service and handler.
        ''' </summary>
        Public Function GetSite() As ISite
            Dim site As PropertyGridSite = New PropertyGridSite
            Return site.GetSite

        End Function

        Private Sub Add(value As CustomProperty)
            List.Add(value)
        End Sub

        ''' <summary>
        ''' Removes only the first entry with that name. It returns right after the removal because
        ''' continuing the For Each over a list that was just changed would throw.
        ''' </summary>
        Private Sub Remove(name As [String])
            For Each prop As CustomProperty In List
                If prop.Name = name Then
                    List.Remove(prop)
                    Return
                End If
            Next
        End Sub

        Default Public Property Item(index As Integer) As CustomProperty
            Get
                Return DirectCast(List(index), CustomProperty)
            End Get
            Set(value As CustomProperty)
                Me.List(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Linear search by property name that returns -1 when no entry matches. The editors and
        ''' converters below pass the result straight to Item, so an unknown name makes that indexer
        ''' throw.
        ''' </summary>
        Friend Function IndexOf(name As String) As Integer
            For x As Integer = 0 To MyBase.List.Count - 1
                If DirectCast(MyBase.List.Item(x), CustomProperty).Name = name Then
                    Return x
                End If
            Next
            Return -1
        End Function

        Public ReadOnly Property Instance As Object
            Get
                Return _instance
            End Get
        End Property


#Region "TypeConverter"

        ''' <summary>
        ''' These ICustomTypeDescriptor members pass True for noCustomTypeDesc. That makes
        ''' TypeDescriptor describe the wrapper type itself instead of calling back into these
        ''' members and recursing.
        ''' </summary>
        Public Function GetClassName() As [String] Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetComponentName() As [String] Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        Public Function GetEditor(editorBaseType As Type) As [Object] Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents(attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        ''' <summary>
        ''' Builds one descriptor per stored entry, in list order: three entries give a collection
        ''' of three, and an empty wrapper gives pds(-1), an empty array. The incoming attributes
        ''' are not used as a filter. Each descriptor gets them as its base attributes, which
        ''' CustomPropertyDescriptor.Attributes merges later.
        ''' </summary>
        Public Function GetProperties(attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            ' Create a collection object to hold property descriptors
            Dim pds(Count - 1) As PropertyDescriptor
            For i As Integer = 0 To Count - 1
                Dim myProperty As CustomProperty = Me(i)
                pds(i) = New CustomPropertyDescriptor(myProperty, attributes)
            Next
            Return New PropertyDescriptorCollection(pds)
        End Function

        ''' <summary>
        ''' This overload returns the wrapper's own reflected members, not the stored entries. The
        ''' grid's view comes from the overload above.
        ''' </summary>
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return TypeDescriptor.GetProperties(Me, True)
        End Function

        ''' <summary>
        ''' Every descriptor gets the wrapper as its owner, but the descriptors ignore the component
        ''' argument and act through their own CustomProperty.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As [Object] Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Metadata for one reflected property, read once from its PropertyInfo and attributes in the
    ''' constructor, plus live value access through that PropertyInfo on the owning object. Text
    ''' members pass through GetString on each read, so they follow the current shared resource
    ''' manager.
    ''' </summary>
    Friend Class CustomProperty

        Private ReadOnly _name As String = String.Empty
        Private ReadOnly _displayName As String = String.Empty
        Private ReadOnly _category As String = String.Empty
        Private ReadOnly _description As String = String.Empty
        Private ReadOnly _readOnly As Boolean = False
        Private ReadOnly _visible As Boolean = True
        ''' <summary>
        ''' Values from ListAttribute. Stays Nothing for properties without that attribute.
        ''' </summary>
        Private ReadOnly _list As List(Of String)
        Private ReadOnly _type As Type
        Private ReadOnly _defaultValue As Object = Nothing

        ''' <summary>
        ''' Set from RequiredAttribute. PropertyGridSite reads this flag and RequiredValue to decide
        ''' whether to mark the property as empty.
        ''' </summary>
        Private ReadOnly _required As Boolean = False
        Private ReadOnly _requiredValue As Object = Nothing
        Private ReadOnly _quateTorJob As Boolean = False

        ''' <summary>
        ''' Defaults used when the property has no FileAttribute. Both are localized through
        ''' GetString when read.
        ''' </summary>
        Private ReadOnly _fileDialogTitel As String = "Dateiauswahl (*.*)"
        Private ReadOnly _fileDialogFilter As String = "Alle Dateien (*.*)|*.*"

        Private ReadOnly _pi As PropertyInfo = Nothing
        Private ReadOnly _cls As Object

        ''' <summary>
        ''' Attributes handed to the descriptor: forwarded source attributes plus the editors and
        ''' converters created in the constructor.
        ''' </summary>
        Private ReadOnly _attributes As New List(Of Attribute)


        ''' <summary>
        ''' Wrappers for the items of a generic list property. When set, Value returns this list
        ''' instead of the live property value.
        ''' </summary>
        Private ReadOnly _valueList As List(Of CustomClass)

        ''' <summary>
        ''' Pairs a string with a list of CustomClass that the grid edits with the standard
        ''' CollectionEditor. The constructor seeds the list with one empty wrapper.
        ''' </summary>
        Public Class MyListCustomClass

            Private _objectAttribute As String

            Public Property ObjectAttribute As String
                Get
                    Return _objectAttribute
                End Get
                Set(value As String)
                    _objectAttribute = value
                End Set
            End Property

            <Editor(GetType(System.ComponentModel.Design.CollectionEditor), GetType(System.Drawing.Design.UITypeEditor))>
            Public ReadOnly Property MyCollection As List(Of CustomClass)

            Public Sub New(attr As String)
                _objectAttribute = attr
                _myCollection = New List(Of CustomClass) From {
                    New CustomClass
                }
            End Sub

        End Class

        ''' <summary>
        ''' Starts from the PropertyInfo, using the name as display name and editable when writable,
        ''' then lets each attribute refine that. DisplayName, Description and Category go into
        ''' fields and are not forwarded, since the descriptor returns them through its own
        ''' overrides. DefaultValue and RequiredAttribute are stored and also forwarded. File, list
        ''' and hide markers are replaced by editor, converter or Browsable attributes, and
        ''' everything else is forwarded unchanged.
        ''' </summary>
        Public Sub New(cls As Object, pi As PropertyInfo)

            _name = pi.Name
            _displayName = _name
            _readOnly = Not pi.CanWrite
            _visible = True
            _list = Nothing
            _type = pi.PropertyType
            _pi = pi

            _cls = cls
            ' With inherit False, attributes declared only on an overridden base property are not
            ' seen.
            Dim iaAttributes = pi.GetCustomAttributes(False)
            If iaAttributes.Length > 0 Then
                For x As Integer = 0 To iaAttributes.Length - 1
                    Dim myBool As Boolean = True

                    ' The first four checks use IsAssignableFrom, so they also match subclasses of
                    ' those attributes. The Required, File and List checks compare exact types, so
                    ' a subclass of those falls through to the final Else and is forwarded
                    ' unchanged.
                    If myBool AndAlso GetType(DisplayNameAttribute).IsAssignableFrom(iaAttributes(x).[GetType]()) Then
                        _displayName = DirectCast(iaAttributes(x), DisplayNameAttribute).DisplayName

                    ElseIf myBool AndAlso GetType(DescriptionAttribute).IsAssignableFrom(iaAttributes(x).[GetType]()) Then
                        _description = DirectCast(iaAttributes(x), DescriptionAttribute).Description

                    ElseIf myBool AndAlso GetType(CategoryAttribute).IsAssignableFrom(iaAttributes(x).[GetType]()) Then
                        _category = DirectCast(iaAttributes(x), CategoryAttribute).Category

                    ElseIf myBool AndAlso GetType(DefaultValueAttribute).IsAssignableFrom(iaAttributes(x).[GetType]()) Then
                        _defaultValue = DirectCast(iaAttributes(x), DefaultValueAttribute).Value
                        _attributes.Add(DirectCast(iaAttributes(x), Attribute))
                    ElseIf myBool AndAlso (iaAttributes(x).GetType Is GetType(RequiredAttribute)) Then
                        _required = True
                        _requiredValue = TryCast(iaAttributes(x), RequiredAttribute).Value
                        _attributes.Add(DirectCast(iaAttributes(x), Attribute))
                    ElseIf myBool AndAlso (iaAttributes(x).GetType Is GetType(FileAttribute)) Then
                        ' The dialog kind only chooses the editor. Title and filter are stored for
                        ' every kind, but only the open and save editors below read them.
                        Select Case CType(iaAttributes(x), FileAttribute).Dialog
                            Case FileAttribute.FileDialog.OpenFileDialog
                                _attributes.Add(
                                    New EditorAttribute(
                                        GetType(FileOpenDialog),
                                       GetType(UITypeEditor)))

                            Case FileAttribute.FileDialog.SaveFileDialog
                                _attributes.Add(
                                    New EditorAttribute(
                                        GetType(FileSaveDialog),
                                        GetType(UITypeEditor)))
                            Case FileAttribute.FileDialog.FolderSelectDialog
                                _attributes.Add(
                                    New EditorAttribute(
                                        GetType(System.Windows.Forms.Design.FolderNameEditor),
                                       GetType(UITypeEditor)))
                        End Select
                        _fileDialogTitel = CType(iaAttributes(x), FileAttribute).Title
                        _fileDialogFilter = CType(iaAttributes(x), FileAttribute).Filter

                    ElseIf myBool AndAlso (iaAttributes(x).GetType Is GetType(ListAttribute)) Then
                        ' An editable list gets the drop-down ListBox editor; otherwise it gets
                        ' the fixed-choice converter. Both read the values stored just below
                        ' through the owning wrapper.
                        If CType(iaAttributes(x), ListAttribute).Editable = True Then
                            _attributes.Add(New EditorAttribute(GetType(EditListStringTypeConverter), _
                                                                GetType(UITypeEditor)))
                        Else
                            _attributes.Add(New TypeConverterAttribute(GetType(ListStringTypeConverter)))
                        End If
                        _list = CType(iaAttributes(x), ListAttribute).Values
                    ElseIf myBool AndAlso (TypeOf iaAttributes(x) Is ReadOnlyAttribute) Then
                        ' The attribute value replaces the CanWrite result taken earlier, in
                        ' either direction.
                        _readOnly = DirectCast(iaAttributes(x), ReadOnlyAttribute).IsReadOnly

                    ElseIf myBool AndAlso (TypeOf iaAttributes(x) Is HideInPropertyGridAttribute) Then
                        ' The hide marker becomes Browsable(False), so the grid does not list the
                        ' property.
                        _attributes.Add(New BrowsableAttribute(False))
                    Else
                        ' Any other attribute is forwarded as is, including a
                        ' TypeConverterAttribute. CustomPropertyDescriptor.Attributes later
                        ' replaces that converter for Boolean and enum properties.
                        _attributes.Add(DirectCast(iaAttributes(x), Attribute))
                    End If
                Next
            End If

            ' Reads the value once at construction, only to wrap list items.
            Dim propertyValue = _pi.GetValue(_cls)
            ' Only generic IList properties whose item type is neither sealed nor abstract are
            ' wrapped. List(Of String) is skipped because String is sealed. A list of an ordinary
            ' class with two items yields two CustomClass entries, each filled by a nested Fill
            ' that also replaces the shared resource manager.
            If GetType(IList).IsAssignableFrom(_pi.PropertyType) AndAlso _pi.PropertyType.IsGenericType Then
                Dim itemType As Type = _pi.PropertyType.GetGenericArguments(0)
                If Not itemType.IsSealed And Not itemType.IsAbstract Then
                    Dim myColl As New List(Of CustomClass)
                    For Each valueItem In propertyValue
                        Dim myCC As New CustomClass
                        myCC.Fill(valueItem, Nothing)
                        myColl.Add(myCC)
                    Next
                    ' Snapshot taken once, so items added to or removed from the source list later
                    ' do not show up here.
                    _valueList = myColl
                End If

            End If
        End Sub

        Public ReadOnly Property List As List(Of String)
            Get
                Return _list
            End Get

        End Property

        Public ReadOnly Property Type As Type
            Get
                Return _type
            End Get
        End Property


        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property


        Public ReadOnly Property DisplayName As String
            Get
                Return GetString(_displayName)
            End Get
        End Property


        ''' <summary>
        ''' The stored default passes through GetString, so callers get it as text, localized when a
        ''' resource key matches. ResetValue and ShouldSerializeValue both work from that text.
        ''' </summary>
        Public ReadOnly Property [DefaultValue] As Object
            Get
                Return GetString(_defaultValue)
            End Get
        End Property

        ''' <summary>
        ''' Leading tab characters are removed before the resource lookup and put back afterwards. A
        ''' category written as two tabs plus "Output" is looked up as "Output" and shown with the
        ''' two tabs, which keeps its place in the grid's alphabetical category order.
        ''' </summary>
        Public ReadOnly Property Category As String
            Get
                Dim categoryName As String = _category
                Dim Prefix = ""
                While categoryName.StartsWith(vbTab)
                    Prefix = Prefix & vbTab
                    categoryName = categoryName.Substring(1)
                End While
                Return Prefix & GetString(categoryName)
            End Get
        End Property


        Public ReadOnly Property Description As String
            Get
                Return GetString(_description)
            End Get
        End Property


        Public ReadOnly Property Visible As Boolean
            Get
                Return _visible
            End Get
        End Property

        Public ReadOnly Property Required As Boolean
            Get
                Return _required
            End Get
        End Property
        Public ReadOnly Property RequiredValue As Object
            Get
                Return _requiredValue
            End Get
        End Property

        Public ReadOnly Property QuateTorJob As Boolean
            Get
                Return _quateTorJob
            End Get
        End Property

        Friend ReadOnly Property ParentObject As Object
            Get
                Return _cls
            End Get
        End Property


        ''' <summary>
        ''' Get or set the Value of the CustomProperty
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Value As Object
            Get
                ' List properties return the wrapper list built in the constructor. All other
                ' properties read the current value from the owning object on each call.
                If _valueList IsNot Nothing Then
                    Return _valueList
                Else
                    Return _pi.GetValue(_cls)
                End If
            End Get
            Set(ByVal value As Object)
                ' The incoming value is passed through ConvertProp.ConvertToPropType with the
                ' property's declared type before it is written.
                _pi.SetValue(_cls, ConvertProp.ConvertToPropType(value, _pi.PropertyType))
            End Set
        End Property


        ''' <summary>
        ''' ToArray returns a new array on each read, so callers cannot change the stored list.
        ''' </summary>
        Public ReadOnly Property Attributes() As Attribute()
            Get
                Return _attributes.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Read by the open and save dialog editors, which look this entry up by the descriptor's
        ''' name.
        ''' </summary>
        Public ReadOnly Property FileDialogTitle As String
            Get
                Return GetString(_fileDialogTitel)
            End Get
        End Property

        Public ReadOnly Property FileDialogFilter As String
            Get
                Return GetString(_fileDialogFilter)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' PropertyDescriptor the grid uses for one CustomProperty. Every member reads or writes
    ''' through that entry and ignores the component argument.
    ''' </summary>
    Public Class CustomPropertyDescriptor
        Inherits PropertyDescriptor

        Private ReadOnly _property As CustomProperty

        ''' <summary>
        ''' The attrs passed by CustomClass.GetProperties become the base attributes, which
        ''' Attributes later merges with the entry's own.
        ''' </summary>
        Public Sub New(ByRef myProperty As CustomProperty, attrs() As Attribute)
            MyBase.New(myProperty.Name, attrs)
            _property = myProperty

        End Sub

        Public ReadOnly Property List As List(Of String)
            Get
                Return _property.List

            End Get
        End Property

        ''' <summary>
        ''' The base implementation finds EditorAttribute entries in Attributes, so it picks up the
        ''' file, folder and list editors added by CustomProperty.
        ''' </summary>
        Public Overloads Overrides Function GetEditor(editorBaseType As Type) As Object
            Return MyBase.GetEditor(editorBaseType)
        End Function

        ''' <summary>
        ''' Reset is offered only when a DefaultValueAttribute supplied a default that is not
        ''' Nothing.
        ''' </summary>
        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return _property.DefaultValue IsNot Nothing
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return Nothing
            End Get
        End Property


        Public Overrides Function [GetValue](component As Object) As Object
            Return _property.Value
        End Function

        Public Overrides ReadOnly Property Description As String
            Get
                Return _property.Description
            End Get
        End Property

        Public Overrides ReadOnly Property Category As String
            Get
                Return _property.Category
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return _property.Name
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return _property.DisplayName
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return _property.ReadOnly
            End Get
        End Property

        ''' <summary>
        ''' Enum defaults arrive as text from CustomProperty.DefaultValue, so they are parsed back
        ''' into the enum type before being written. Other defaults go through the Value setter's
        ''' conversion. Without a default nothing changes.
        ''' </summary>
        Public Overrides Sub ResetValue(component As Object)
            If _property.DefaultValue IsNot Nothing Then
                If _property.Type.IsEnum Then
                    _property.Value = [Enum].Parse(_property.Type, _property.DefaultValue.ToString())
                Else
                    _property.Value = _property.DefaultValue
                End If
            End If
        End Sub

        ''' <summary>
        ''' The grid treats the value as changed from its default when this returns True. The
        ''' default is text, so its runtime type is String and the current value is converted to
        ''' String before Equals. If either side is Nothing or the conversion throws, the value
        ''' counts as unchanged.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            If _property.DefaultValue IsNot Nothing AndAlso _property.Value IsNot Nothing Then
                Try
                    Return Not _property.DefaultValue.Equals(ConvertProp.ConvertToPropType(_property.Value, _property.DefaultValue.[GetType]()))
                Catch e As Exception
                    Return False
                End Try
            End If
            Return False
        End Function

        Public Overrides Sub SetValue(component As Object, value As Object)
            _property.Value = value
        End Sub

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return _property.Type
            End Get
        End Property

        ''' <summary>
        ''' Rebuilt on each read. FromExisting replaces existing attributes of the same kind, so the
        ''' converters added here override any TypeConverterAttribute forwarded for Boolean and enum
        ''' properties. An Int32 property, by contrast, keeps whatever converter the source
        ''' declared.
        ''' </summary>
        Public Overrides ReadOnly Property Attributes() As AttributeCollection
            Get
                Dim attributeCollection = System.ComponentModel.AttributeCollection.FromExisting(MyBase.Attributes, _property.Attributes)
                If _property.Type Is GetType(Boolean) Then
                    attributeCollection = System.ComponentModel.AttributeCollection.FromExisting(attributeCollection, {New TypeConverterAttribute(GetType(YesNoTypeConverter))})
                ElseIf _property.Type.IsEnum Then
                    attributeCollection = System.ComponentModel.AttributeCollection.FromExisting(attributeCollection, {New TypeConverterAttribute(GetType(EnumTypeConverter))})
                End If
                Return attributeCollection
            End Get
        End Property

        Public Overloads ReadOnly Property GetProperty As CustomProperty
        Get
            Return _property
        End Get

        End Property

    End Class

#Region "YesNoTypeConverter"
    ''' <summary>
    ''' Shows Boolean values as the localized yes and no texts and accepts only those texts back.
    ''' </summary>
    Private Class YesNoTypeConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        ''' <summary>
        ''' Matching ignores case because both sides go through ToLower, so the yes text typed in
        ''' capitals still gives True. Any other string throws, with a message naming both accepted
        ''' texts.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object]) As [Object]
            If TypeOf value Is String Then
                If CType(value, String).ToLower = My.Resources.Language.CustomProperty_Yes.ToLower Then
                    Return True
                ElseIf CType(value, String).ToLower = My.Resources.Language.CustomProperty_No.ToLower Then
                    Return False
                Else
                    Throw New ApplicationException(String.Format(My.Resources.Language.CustomProperty_MustBeYesNo, My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No))
                End If
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        ''' <summary>
        ''' CType(Nothing, Boolean) is False, so a Nothing value is shown as the no text.
        ''' </summary>
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object], destinationType As Type) As [Object]
            If destinationType Is GetType(String) Then
                Return IIf(CType(value, Boolean), My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No)
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' These two values fill the drop-down, and each is displayed through ConvertTo above.
        ''' </summary>
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
            Dim values As Boolean() = New Boolean() {True, False}
            Return New StandardValuesCollection(values)
        End Function
    End Class
#End Region

#Region "EnumTypeConverter (Aufzähltypen mit Description versehen)"
    ''' <summary>
    ''' Shows enum members by their DescriptionAttribute text, localized through GetString, and maps
    ''' that text back to the member. Members without a description are shown by their value's text.
    ''' </summary>
    Private Class EnumTypeConverter
        Inherits EnumConverter

        Private ReadOnly EnumType As Type

        ''' <summary>
        ''' PropertyDescriptor creates a converter named by TypeConverterAttribute through a
        ''' constructor taking the property type, which is how the enum type reaches this field.
        ''' </summary>
        Public Sub New(type As Type)
            MyBase.New(type)
            EnumType = type
        End Sub

        Public Overrides Function CanConvertTo(context As System.ComponentModel.ITypeDescriptorContext, destType As System.Type) As Boolean
            Return destType Is GetType(String)
        End Function

        ''' <summary>
        ''' destType is not consulted, and the result is text or Nothing. For a value with no member
        ''' name, GetName returns Nothing and GetField throws, so the catch falls back to the member
        ''' whose value is 0. The found member's description is returned, otherwise value.ToString()
        ''' of the original value: an undefined 7 with an undescribed zero member gives "7".
        ''' </summary>
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object], destType As Type) As [Object]
            Dim fi As FieldInfo = Nothing
            Try
                fi = EnumType.GetField([Enum].GetName(EnumType, value))
            Catch myException As Exception
                If EnumType.GetFields.Length > 0 Then
                    Try
                        fi = EnumType.GetField([Enum].GetName(EnumType, 0))
                    Catch
                        fi = EnumType.GetFields()(1)
                    End Try
                End If
            End Try
            If fi IsNot Nothing Then
                Dim da2 = DirectCast(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)
                If da2 IsNot Nothing Then
                    Return GetString(da2.Description)
                Else
                    Return value.ToString()
                End If
            End If
            Return Nothing
        End Function

        Public Overrides Function CanConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, srcType As System.Type) As Boolean
            Return srcType Is GetType(String)
        End Function

        ''' <summary>
        ''' Descriptions are compared after localization, so the text the grid displays maps back to
        ''' its member, and fields without a description are skipped. When no description matches,
        ''' Enum.Parse accepts a member name or a numeric string, case-sensitively.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object]) As [Object]
            ' to enum value

            Dim fi As FieldInfo
            For Each fi In EnumType.GetFields()
                Dim da2 = DirectCast(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)
                If da2 IsNot Nothing AndAlso CType(value, String) = GetString(da2.Description) Then
                    Return [Enum].Parse(EnumType, fi.Name)
                End If
            Next
            Try
                Return [Enum].Parse(EnumType, CType(value, String))
            Catch myException As Exception
                If EnumType.GetFields.Length > 0 Then
                    Try
                        Return EnumType.GetField([Enum].GetName(EnumType, 0))
                    Catch
                        Return EnumType.GetFields()(1)
                    End Try
                End If
                Return Nothing
            End Try


        End Function
    End Class
#End Region
#Region "FileOpenDialog"
    ''' <summary>
    ''' Modal editor that picks an existing file with one OpenFileDialog, created with the editor
    ''' and reused on each edit.
    ''' </summary>
    Private Class FileOpenDialog
        Inherits UITypeEditor

        Private ReadOnly _openFileDialog As OpenFileDialog

        Public Sub New()
            _openFileDialog = New OpenFileDialog()
        End Sub

        ''' <summary>
        ''' Needs a context, an instance and a provider; otherwise the value comes back unchanged as
        ''' String. The instance must be the CustomClass wrapper, whose entry for the edited
        ''' property supplies title and filter.
        ''' </summary>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then
                If CType(value, String) <> "" Then
                    _openFileDialog.FileName = CType(value, String)
                End If
                With _openFileDialog
                    Dim cls As CustomClass = CType(CObj(context).Instance, CustomClass)
                    .Title = cls(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle
                    Try
                        ' FileDialog.Filter throws ArgumentException for a malformed filter
                        ' string. In that case the generic all-files filter from the resources is
                        ' used.
                        .Filter = cls(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                    Catch myException As Exception
                        .Filter = My.Resources.Language.Global_AllFiles
                    End Try
                    .ShowReadOnly = False
                    .ValidateNames = True
                    ' CheckFileExists makes the dialog accept only files that already exist.
                    .CheckFileExists = True
                    ' The dialog opens in the folder of the current value, so a value of
                    ' "data\in.txt" starts in "data".
                    If value IsNot Nothing AndAlso value.ToString.Length > 0 Then
                        .InitialDirectory = IO.Path.GetDirectoryName(CType(value, String))
                    End If
                    ' The dialog result is not checked. The returned value is whatever FileName
                    ' holds afterwards, which after a cancel is the name the dialog held before it
                    ' opened.
                    .ShowDialog()
                    value = _openFileDialog.FileName
                End With
            End If
            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Modal makes the grid show a button that calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)
        End Function

    End Class
#End Region

#Region "Filesave print, process"
    ''' <summary>
    ''' Same flow as FileOpenDialog but with a SaveFileDialog. CheckFileExists is not set, so names
    ''' of files that do not exist yet are accepted.
    ''' </summary>
    Private Class FileSaveDialog
        Inherits UITypeEditor

        Private ReadOnly _saveFileDialog As SaveFileDialog

        Public Sub New()
            _saveFileDialog = New SaveFileDialog()
        End Sub

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then
                If CType(value, String) <> "" Then
                    _saveFileDialog.FileName = CType(value, String)
                End If
                With _saveFileDialog
                    Dim cls As CustomClass = CType(CObj(context).Instance, CustomClass)
                    .Title = cls(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle
                    Try
                        .Filter = cls(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                    Catch myException As Exception
                        .Filter = My.Resources.Language.Global_AllFiles
                    End Try
                    .ValidateNames = True
                    If value IsNot Nothing AndAlso value.ToString.Length > 0 Then
                        .InitialDirectory = IO.Path.GetDirectoryName(CType(value, String))
                    End If
                    .ShowDialog()
                    value = _saveFileDialog.FileName
                End With
            End If
            Return CType(value, String)
        End Function

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)
        End Function

    End Class
#End Region

    ''' <summary>
    ''' Fixed-choice converter for ListAttribute lists that are not editable. Standard values are a
    ''' blank entry followed by each stored value localized through GetString, so values "A" and "B"
    ''' give "", then the texts for "A" and "B". The chosen text, not the key, is written to the
    ''' property.
    ''' </summary>
    Private Class ListStringTypeConverter
        Inherits StringConverter


        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim l As New List(Of String)
            Dim Cls = CType(CObj(context).Instance, CustomClass)
            l.Add("")
            For Each val As String In Cls(Cls.IndexOf(context.PropertyDescriptor.Name)).List
                l.Add(GetString(val))
            Next
            Return New StandardValuesCollection(l)
        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Exclusive values make the grid offer only the drop-down, without free typing.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Drop-down editor for editable ListAttribute lists that shows the stored values in a ListBox.
    ''' </summary>
    Private Class EditListStringTypeConverter
        Inherits UITypeEditor

        Private _edSvc As IWindowsFormsEditorService

        Public Sub New()
        End Sub

        ''' <summary>
        ''' DropDown makes the grid show an arrow button. Without a context instance, no editing UI
        ''' is offered.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
                Return UITypeEditorEditStyle.DropDown
            End If
            Return UITypeEditorEditStyle.None
        End Function

        Public Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As [Object]) As [Object]


            If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then
                ' The ListBox is built and filled on the first edit only and reused afterwards, so
                ' its entries come from the first property this editor instance edited.
                If _lstConditions Is Nothing Then
                    _lstConditions = New ListBox() With {.Height = 120, .MultiColumn = False, .SelectionMode = SelectionMode.One, .BackColor = Color.White}
                    Try
                        Dim Cls = CType(CObj(context).Instance, CustomClass)
                        For Each val As String In Cls(Cls.IndexOf(context.PropertyDescriptor.Name)).List
                            _lstConditions.Items.Add(GetString(val))
                        Next
                    Catch ex As Exception
                        'Beim Fehler so weitermachen
                    End Try
                End If
                If value Is Nothing Then
                    value = ""
                End If
                ' Setting Text selects the entry with that text when one exists. If the text still
                ' differs afterwards, the selection is cleared so no stale entry stays
                ' highlighted.
                _lstConditions.Text = CType(value, String)
                If _lstConditions.Text <> value Then
                    _lstConditions.SelectedIndex = -1
                End If
                ' The service is stored in the field before the drop-down opens because the
                ' SelectedIndexChanged handler uses it to close the drop-down.
                _edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                If _edSvc IsNot Nothing Then
                    ' DropDownControl blocks until the drop-down closes, so the Text read below is
                    ' the user's choice.
                    _edSvc.DropDownControl(_lstConditions)
                End If
                Return _lstConditions.Text

            End If
            Return ""
        End Function

        Private WithEvents _lstConditions As ListBox


        ''' <summary>
        ''' Any selection change closes the drop-down, so a single click both picks and confirms an
        ''' entry.
        ''' </summary>
        Private Sub lstConditions_SelectedIndexChanged(sender As [Object], e As EventArgs) Handles _lstConditions.SelectedIndexChanged
            If _edSvc IsNot Nothing Then
                _edSvc.CloseDropDown()
            End If
        End Sub

    End Class

    ''' <summary>
    ''' String converter that offers no standard values.
    ''' </summary>
    Private Class NotEditableTypeConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Supplies a site with a property value UI service whose handler marks required properties
    ''' that are empty.
    ''' </summary>
    Private Class PropertyGridSite
        Private _site As ISite = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the site on the first call and returns the same one afterwards. The service is
        ''' registered under IPropertyValueUIService, which is the type GetService must be asked
        ''' for.
        ''' </summary>
        Public Function GetSite() As ISite
            If _site Is Nothing Then
                Dim simpleSite = New SimpleSite()
                Dim valueUI As IPropertyValueUIService = New PropertyValueUiService()
                valueUI.AddPropertyValueUIHandler(AddressOf Me.GenericPropertyValueUIHandler)
                simpleSite.AddService(Of IPropertyValueUIService)(valueUI)
                _site = simpleSite
            End If
            Return _site
        End Function

        ''' <summary>
        ''' Flags a property only when the edited instance is the CustomClass wrapper and its entry
        ''' is marked required. The value is read late-bound from the context object. Nothing, an
        ''' empty string, or a value equal to RequiredValue counts as not filled.
        ''' </summary>
        Private Sub GenericPropertyValueUIHandler(context As ITypeDescriptorContext, propDesc As PropertyDescriptor, itemList As ArrayList)
            Dim addValueField As Boolean = False
            Dim addValue As Object = Nothing
            If context.Instance IsNot Nothing Then
                Dim items = TryCast(context.Instance, CustomClass)
                If items IsNot Nothing Then
                    Dim customProperty = items(items.IndexOf(context.PropertyDescriptor.Name))

                    If customProperty.Required Then
                        addValue = customProperty.RequiredValue
                        addValueField = True
                    End If

                End If
            End If
            If addValueField Then
                Dim valueFilled As Boolean = True
                If CObj(context).Value Is Nothing OrElse CObj(context).Value.ToString.Length = 0 Then
                    valueFilled = False
                ElseIf addValue IsNot Nothing Then
                    Try
                        ' The late-bound comparison can throw for unrelated types: "abc" against
                        ' RequiredValue 0 fails to convert "abc" to a number. The exception is
                        ' swallowed and the property counts as filled.
                        If CObj(context).Value = addValue Then
                            valueFilled = False
                        End If
                    Catch
                    End Try
                End If

                If valueFilled = False Then
                    ' Adds one error icon with the not-empty message as tooltip. Clicking it calls
                    ' Click, which does nothing.
                    Dim items = New List(Of PropertyValueUIItem) From {
                        New PropertyValueUIItem(My.Resources.Resources.ErrorState_8,
                                                Sub() Click(),
                            My.Resources.Language.CustomProperty_NotEmpyAllowed)}
                    itemList.AddRange(items)
                End If
            End If

        End Sub

        Private Sub Click()
        End Sub

        ''' <summary>
        ''' IPropertyValueUIService implementation that keeps all registered handlers in one
        ''' multicast delegate.
        ''' </summary>
        Private Class PropertyValueUiService
            Implements IPropertyValueUIService

            Private _valueUiHandler As PropertyValueUIHandler

            Private Custom Event PropertyUIValueItemsChanged As EventHandler Implements IPropertyValueUIService.PropertyUIValueItemsChanged

                AddHandler(ByVal value As EventHandler)
                    SyncLock Me
                    End SyncLock
                End AddHandler
                RemoveHandler(ByVal value As EventHandler)
                    SyncLock Me
                    End SyncLock
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
                End RaiseEvent
            End Event

            Private Sub NotifyPropertyValueUIItemsChanged() Implements IPropertyValueUIService.NotifyPropertyValueUIItemsChanged
                RaiseEvent PropertyUIValueItemsChanged(Me, EventArgs.Empty)
            End Sub

            ''' <summary>
            ''' Handlers are appended under the lock, and Nothing is rejected with
            ''' ArgumentNullException.
            ''' </summary>
            Private Sub AddPropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.AddPropertyValueUIHandler

                'Validate parameters
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If

                SyncLock Me
                    _valueUiHandler = DirectCast([Delegate].Combine(_valueUiHandler, newHandler), PropertyValueUIHandler)
                End SyncLock
            End Sub

            Private Sub RemovePropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.RemovePropertyValueUIHandler


                'Validate parameters
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If

                _valueUiHandler = DirectCast([Delegate].Remove(_valueUiHandler, newHandler), PropertyValueUIHandler)
            End Sub

            ''' <summary>
            ''' Runs all handlers into one shared list and returns its items as a typed array. With
            ''' no handlers the result is empty, since PropertyValueUIItem(-1) declares zero
            ''' elements.
            ''' </summary>
            Private Function GetPropertyUIValueItems(context As ITypeDescriptorContext, propDesc As PropertyDescriptor) As PropertyValueUIItem() Implements IPropertyValueUIService.GetPropertyUIValueItems


                'Validate parameters
                If propDesc Is Nothing Then
                    Throw New ArgumentNullException("propDesc")
                End If

                Dim result As PropertyValueUIItem()

                If _valueUiHandler Is Nothing Then
                    result = New PropertyValueUIItem(-1) {}
                Else
                    ' Ensure only one thread at a time is querying UI values so that
                    ' event handlers do not have to worry about concurrency.
                    SyncLock Me
                        Dim itemList As New ArrayList()
                        _valueUiHandler(context, propDesc, itemList)
                        ' ArrayList.ToArray with a type throws InvalidCastException if a handler
                        ' added anything other than PropertyValueUIItem.
                        result = DirectCast(itemList.ToArray(GetType(PropertyValueUIItem)), PropertyValueUIItem())
                    End SyncLock
                End If

                Return result
            End Function
        End Class

        ''' <summary>
        ''' Minimal site that also serves as its own service provider. It belongs to no component
        ''' and never reports design mode.
        ''' </summary>
        Private NotInheritable Class SimpleSite
            Implements ISite, IServiceProvider
            ''' <summary>
            ''' Created on the first AddService call. Before that, GetService returns Nothing.
            ''' </summary>
            Private _services As Dictionary(Of Type, Object)
            ''' <summary>
            ''' A new, empty container for each site, returned as ISite.Container.
            ''' </summary>
            Private ReadOnly _container As IContainer = New [Container]()
            Private _name As String

            Private Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
                Dim result As Object = Nothing
                If _services IsNot Nothing AndAlso _services.TryGetValue(serviceType, result) Then
                    Return result
                End If
                Return Nothing
            End Function

            Public Sub AddService(Of T As Class)(service As T)
                If _services Is Nothing Then
                    _services = New Dictionary(Of Type, Object)()
                End If
                ' Services are keyed by the type argument, not the object's runtime type.
                ' AddService(Of IPropertyValueUIService)(x) is found by
                ' GetService(GetType(IPropertyValueUIService)) but not by the concrete class's
                ' type. Adding the same key again replaces the earlier service.
                _services(GetType(T)) = service
            End Sub

            Public Sub RemoveService(Of T As Class)()
                If _services IsNot Nothing Then
                    _services.Remove(GetType(T))
                End If
            End Sub

            Public ReadOnly Property Component As IComponent Implements ISite.Component
                Get
                    Return Nothing
                End Get
            End Property

            Private ReadOnly Property IComponent_Container As IContainer Implements ISite.Container
                Get
                    Return _container
                End Get
            End Property

            Public ReadOnly Property DesignMode As Boolean Implements ISite.DesignMode
                Get
                    Return False
                End Get
            End Property

            Public Property Name As String Implements ISite.Name
                Get
                    Return _name
                End Get
                Set(value As String)
                    _name = value
                End Set
            End Property

        End Class

    End Class


End Class
