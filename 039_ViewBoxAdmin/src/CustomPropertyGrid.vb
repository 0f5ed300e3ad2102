' Builds a property-grid view of any object. CustomClass.Fill reflects the object's public
' properties into CustomProperty entries, and the declared attributes on each property choose its
' display texts, default, required flag and editors or converters. As an ICustomTypeDescriptor,
' CustomClass gives the grid CustomPropertyDescriptor objects. Those descriptors read and write
' through their entry to the original object and add Yes/No and enum-description converters.
' Display text passes through GetString, which uses the Shared resource manager set by the latest
' Fill. The editors find their per-property settings again by looking up the descriptor name in
' the CustomClass that the grid is showing.
Imports System.ComponentModel
Imports System.Drawing.Design

Class CustomPropertyGrid

#Region "quellen"
    'http://www.codeproject.com/Articles/8263/DynamicTypeDescriptor-Dynamic-custom-type-descrip
    'http://www.codeproject.com/Articles/19131/Custom-PropertyGrid
#End Region

    'default werden alle strings neutral im code deklariert
    'in uservollmachten.Language wird die usersprache ermittelt
    'und der wert des entsprechenden key aus der Language.resx in der selben Sprache geholt

    Private Shared _locRm As Resources.ResourceManager 'für language strings

    ''' <summary>
    ''' Translates a resource key through the shared _locRm and falls back to the key itself, so
    ''' untranslated text still shows. For example, with no manager or no entry for "Speed",
    ''' GetString("Speed") returns "Speed". A Nothing key returns Nothing without a lookup. Names,
    ''' categories, descriptions, list entries, file dialog texts and enum texts all pass through
    ''' here, so any change to the lookup affects all of them.
    ''' </summary>
    Private Shared Function GetString(name As String) As String
        Dim ret As String = Nothing
        If name IsNot Nothing Then
            If _locRm IsNot Nothing Then
                ret = _locRm.GetString(name)
            End If
            If ret Is Nothing Then
                ret = name
            End If
        End If
        Return ret
    End Function

    'herz stück es ist alles immer list of objects
    <TypeConverter(GetType(PropertySorter))>
    Public Class CustomClass
        Inherits CollectionBase
        Implements ICustomTypeDescriptor


        ''' <summary>
        ''' Must run before the collection is given to a grid, because it creates the entries. It
        ''' first looks for a manifest resource named after the object's namespace plus ".Language"
        ''' in the object's own assembly. If that load throws, the optional rm is used instead.
        ''' Because _locRm is Shared, each Fill replaces the manager for every CustomClass, and that
        ''' includes the nested Fill calls made for wrapped list items.
        ''' </summary>
        Public Sub Fill(cls As Object, Optional rm As Resources.ResourceManager = Nothing)
            Try
                Dim entryassembly As System.Reflection.Assembly = cls.GetType.Assembly
                Dim languageRm = New Resources.ResourceManager(cls.GetType.Namespace + ".Language", entryassembly)
                ' The returned set is not kept. The call makes a missing resource throw here,
                ' inside the Try, so that the fallback to rm applies instead of failing later.
                languageRm.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
                _locRm = languageRm
            Catch ex As Exception
                ' Fallback path. rm may be Nothing, and in that case GetString returns every key
                ' unchanged.
                _locRm = rm
            End Try


            ''call by cls.fill
            'fill the class with it's own properties
            For Each propinfo As System.Reflection.PropertyInfo In cls.GetType.GetProperties
                ' Every public property of the object's runtime type becomes one entry, in the
                ' order GetProperties returns them. Properties marked Browsable(False) are still
                ' added here. Each CustomProperty keeps a reference to cls, so later reads and
                ' writes go straight to the original object.
                Me.Add(New CustomProperty(cls, propinfo))
            Next
        End Sub

        'ihh whatsdat?
        Public Function GetSite() As ISite
            ' A new PropertyGridSite is created on each call, so every call returns a separate
            ' site with its own value-UI service. That service carries the handler that marks
            ' empty required properties.
            Dim psite = New PropertyGridSite
            Return psite.GetSite
        End Function

        ''' <summary>
        ''' Private, so entries can only come from Fill.
        ''' </summary>
        Private Sub Add(value As CustomProperty)
            Me.List.Add(value)
        End Sub

        Private Sub Remove(name As String)
            ' Stops at the first match and returns at once, because continuing the For Each after
            ' List.Remove would make the enumerator throw on the changed collection. Later entries
            ' with the same name remain.
            For Each item As CustomProperty In Me.List
                If item.Name = name Then
                    Me.List.Remove(item)
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Zero-based access into the underlying list. The cast means only CustomProperty entries
        ''' can be read back.
        ''' </summary>
        Default Public Property Item(index As Integer) As CustomProperty
            Get
                Return CType(Me.List(index), CustomProperty)
            End Get
            Set
                Me.List(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Linear search by the reflected property name, not the display name. Returns the index of
        ''' the first match, or -1. The editors, converters and the value-UI handler pass the result
        ''' straight into Item, so the descriptor name they look up has to exist in this collection.
        ''' </summary>
        Public Function IndexOf(name As String) As Integer
            For Each item As CustomProperty In Me.List
                If (item.Name = name) Then
                    Return Me.List.IndexOf(item)
                End If
            Next
            Return -1
        End Function


        ''' <summary>
        ''' These ICustomTypeDescriptor members delegate to TypeDescriptor with noCustomTypeDesc set
        ''' to True. That returns the reflected information of this collection class without calling
        ''' back into this descriptor, which would otherwise recurse.
        ''' </summary>
        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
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

        Public Function GetEditor(editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor


            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents(attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents


            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents


            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        ''' <summary>
        ''' Callers that pass an attribute filter get the wrapped entries: each entry, in list
        ''' order, becomes one CustomPropertyDescriptor. The attributes passed in are not used as a
        ''' filter; they become the base attributes of every descriptor. For example, three entries
        ''' give three descriptors whose names are the three reflected property names.
        ''' </summary>
        Public Function GetProperties(attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties


            ' Count - 1 sizes the array to exactly Count slots. With an empty collection the bound
            ' is -1, which gives an empty array and an empty descriptor collection.
            Dim props(Me.Count - 1) As PropertyDescriptor

            For i As Integer = 0 To Me.Count - 1
                props(i) = New CustomPropertyDescriptor(Me.Item(i), attributes)
            Next

            Return New PropertyDescriptorCollection(props)
        End Function

        ''' <summary>
        ''' Without a filter, this returns the reflected properties of the collection class itself,
        ''' not the wrapped entries. Only the overload above exposes the edited object's properties.
        ''' </summary>
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties


            Return TypeDescriptor.GetProperties(Me, True)
        End Function

        ''' <summary>
        ''' The collection owns every descriptor. CustomPropertyDescriptor ignores the component
        ''' argument anyway and works through its CustomProperty.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner


            Return Me
        End Function

    End Class


    ''' <summary>
    ''' eine einfache Property/Eigenschaft, die einem control angefügt wird
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class CustomProperty
        ''' <summary>
        ''' One reflected property of an object, together with the attribute-derived settings the
        ''' grid needs. All fields are set once in the constructor; only Value reaches the live
        ''' object on every read and write. The initial values here apply to properties that lack
        ''' the matching attribute.
        ''' </summary>
        Private ReadOnly _name As String = String.Empty
        Private ReadOnly _displayName As String = String.Empty
        Private ReadOnly _category As String = String.Empty
        Private ReadOnly _description As String = String.Empty

        Private ReadOnly _readOnly As Boolean = False
        ''' <summary>
        ''' Set to True in the constructor and changed nowhere in this class. A Browsable attribute
        ''' is instead passed on through _attributes.
        ''' </summary>
        Private ReadOnly _visible As Boolean = True

        ''' <summary>
        ''' Holds the entries offered by the list converter and the list editor. It stays Nothing
        ''' unless a List or ListActions attribute is present.
        ''' </summary>
        Private ReadOnly _list As List(Of String) = Nothing

        Private ReadOnly _type As System.Type
        Private ReadOnly _defaultValue As Object = Nothing
        Private ReadOnly _required As Boolean = False

        Private ReadOnly _quateTorJob As Boolean = False

        ''' <summary>
        ''' Used when no FileAttribute is present. Both texts go through GetString before they are
        ''' shown.
        ''' </summary>
        Private ReadOnly _fileDialogTitel As String = "Dateiauswahl (*.*)"
        Private ReadOnly _fileDialogFilter As String = "Alle Dateien (*.*)|*.*"

        Private ReadOnly _pi As System.Reflection.PropertyInfo = Nothing 'reflektions-eigenschaft (property_info)
        Private ReadOnly _cls As Object ' klasse/objekt welches die eigenschaft hat

        ''' <summary>
        ''' Collects what the descriptor exposes beyond its overridden members: passed-through
        ''' attributes plus the editors and converters chosen in the constructor.
        ''' </summary>
        Private ReadOnly _attributes As New List(Of System.Attribute) 'primär für <editor..>

        ''' <summary>
        ''' When a list property is wrapped, this holds one CustomClass per item. Once it is set,
        ''' Value returns it instead of the live list.
        ''' </summary>
        Private ReadOnly _valueList As List(Of CustomClass) = Nothing

        ''' <summary>
        ''' Reads everything once: name, writability, type and the declared custom attributes. It
        ''' then calls the property getter to decide on list wrapping. GetCustomAttributes(False)
        ''' returns declared attributes only, so attributes inherited from an overridden base
        ''' property are not seen. Because the getter runs here, any side effect or exception it
        ''' causes happens while Fill is building the collection.
        ''' </summary>
        Public Sub New(cls As Object, pi As System.Reflection.PropertyInfo)
            'init
            _name = pi.Name
            _displayName = _name
            ' Starts from what reflection reports. A ReadOnlyAttribute further down can override
            ' this in either direction.
            _readOnly = Not pi.CanWrite
            _visible = True
            _list = Nothing
            _type = pi.PropertyType

            _pi = pi
            _cls = cls


            ' finde die attribute im code
            Dim ret As Boolean = True
            Dim Attributes() As Object = pi.GetCustomAttributes(False)
            If (Attributes.Length > 0) Then 'hat attribute
                For AttributeCounter As Integer = 0 To Attributes.Length - 1 'gehe attributliste durch
                    Dim x As Boolean = True
                    ' Select Case True runs the first Case whose expression is True, and since x
                    ' is True, each x = ... equals its own test. The first four cases use
                    ' IsAssignableFrom, so derived attribute classes also match; the custom ones
                    ' match only their exact type. Each attribute lands in exactly one branch, and
                    ' a later attribute of the same kind overwrites the earlier value.
                    Select Case True
                        'http://stackoverflow.com/questions/2683300/select-case-vbtypename-g
                        Case x = GetType(DisplayNameAttribute).IsAssignableFrom(Attributes(AttributeCounter).GetType)
                            ' Display name, description and category are stored as resource keys
                            ' and are not added to _attributes. The descriptor returns them
                            ' through its overridden members, translated on each read.
                            _displayName = CType(Attributes(AttributeCounter), DisplayNameAttribute).DisplayName

                        Case x = GetType(DescriptionAttribute).IsAssignableFrom(Attributes(AttributeCounter).GetType)
                            _description = CType(Attributes(AttributeCounter), DescriptionAttribute).Description

                        Case x = GetType(CategoryAttribute).IsAssignableFrom(Attributes(AttributeCounter).GetType)
                            _category = CType(Attributes(AttributeCounter), CategoryAttribute).Category


                        ' The raw default is kept for the reset and serialization checks, and the
                        ' attribute itself is also passed on to the descriptor.
                        Case x = GetType(DefaultValueAttribute).IsAssignableFrom(Attributes(AttributeCounter).GetType)
                            _defaultValue = CType(Attributes(AttributeCounter), DefaultValueAttribute).Value
                            _attributes.Add(CType(Attributes(AttributeCounter), DefaultValueAttribute))

                        ' Required only marks the property. The check happens in the site's
                        ' value-UI handler, which shows an error glyph while the value is empty.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(RequiredAttribute))
                            _required = True
                            _attributes.Add(CType(Attributes(AttributeCounter), RequiredAttribute))


                        ' The dialog kind picks the UITypeEditor the descriptor reports: open
                        ' file, save file, or the Windows Forms folder browser. Title and filter
                        ' are stored so FileOpenDialog and FileSaveDialog can read them back
                        ' through the CustomClass.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(FileAttribute))
                            Select Case CType(Attributes(AttributeCounter), FileAttribute).Dialog
                                Case FileAttribute.FileDialog.Open
                                    _attributes.Add(New EditorAttribute(GetType(FileOpenDialog), GetType(UITypeEditor)))
                                Case FileAttribute.FileDialog.Save
                                    _attributes.Add(New EditorAttribute(GetType(FileSaveDialog), GetType(UITypeEditor)))
                                Case FileAttribute.FileDialog.SelectPath
                                    _attributes.Add(New EditorAttribute(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(UITypeEditor)))
                            End Select

                            _fileDialogTitel = CType(Attributes(AttributeCounter), FileAttribute).Title
                            _fileDialogFilter = CType(Attributes(AttributeCounter), FileAttribute).Filter

                        ' An editable list gets a drop-down editor over the values. A non-editable
                        ' list gets a converter with an exclusive standard-value list instead.
                        ' Both read _list back through the owning CustomClass.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(ListAttribute))
                            If CType(Attributes(AttributeCounter), ListAttribute).Editable Then
                                _attributes.Add(New EditorAttribute(GetType(EditListStringTypeConverter), GetType(UITypeEditor)))
                            Else
                                _attributes.Add(New TypeConverterAttribute(GetType(ListStringTypeConverter)))
                            End If

                            _list = CType(Attributes(AttributeCounter), ListAttribute).Values

                        ' Views are gathered from data sources when the editor opens, so only an
                        ' editor is attached here and _list is left unchanged.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(ListViewsAttribute))
                            _attributes.Add(New EditorAttribute(GetType(EditListViewTypeConverter), GetType(UITypeEditor)))

                        ' Icons get a picture drop-down editor together with a converter that
                        ' reports no standard values.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(ListIconsAttribute))
                            _attributes.Add(New EditorAttribute(GetType(IconPropertyGridEditor), GetType(UITypeEditor)))
                            _attributes.Add(New TypeConverterAttribute(GetType(NotEditableTypeConverter)))

                        Case x =  (Attributes(AttributeCounter).GetType Is GetType(ListFieldsAttribute))
                            _attributes.Add(New EditorAttribute(GetType(EditListFieldsTypeConverter), GetType(UITypeEditor)))

                        ' Action names are copied from ActionList.List at this moment, so actions
                        ' added later are not offered for this property.
                        Case x = (Attributes(AttributeCounter).GetType Is GetType(ListActionsAttribute))
                            _attributes.Add(New TypeConverterAttribute(GetType(ListStringTypeConverter)))
                            _list = (From act In ActionList.List Select act.Name).ToList

                        ' ReadOnly(True) locks a writable property. ReadOnly(False) marks a
                        ' property as editable even when reflection found no setter.
                        Case x = TypeOf Attributes(AttributeCounter) Is ReadOnlyAttribute
                            _readOnly = CType(Attributes(AttributeCounter), ReadOnlyAttribute).IsReadOnly

                        ' Besides being passed through, Browsable sets ret, which controls list
                        ' wrapping below: a Browsable(False) list property is never wrapped.
                        Case x = TypeOf Attributes(AttributeCounter) Is BrowsableAttribute
                            ret = CType(Attributes(AttributeCounter), BrowsableAttribute).Browsable
                            _attributes.Add(CType(Attributes(AttributeCounter), BrowsableAttribute))

                        ' Any other attribute, for example an Editor or TypeConverter attribute
                        ' declared on the property, is passed through unchanged.
                        Case Else
                            _attributes.Add(CType(Attributes(AttributeCounter), Attribute))

                    End Select
                Next
            End If

            'list


            'do-support for list of object of class
            Dim value = _pi.GetValue(_cls, Nothing)
            ' Only generic ILists whose item type can be instantiated are wrapped, so List(Of
            ' String) is not wrapped because String is sealed. A list that is Nothing is not
            ' wrapped either, so Value returns Nothing for it.
            If ret AndAlso value IsNot Nothing AndAlso GetType(System.Collections.IList).IsAssignableFrom(_pi.PropertyType) AndAlso _pi.PropertyType.IsGenericType Then
                ' Only the first generic argument is checked. For example, a browsable,
                ' non-Nothing List(Of Integer) stays unwrapped because Integer is a sealed value
                ' type. A List of a non-sealed, non-abstract class is turned into CustomClass
                ' rows. Interfaces count as abstract, so they are skipped too.
                Dim t = _pi.PropertyType.GetGenericArguments(0)
                If Not t.IsSealed And Not t.IsAbstract Then
                    Dim itemlist As New List(Of CustomClass)
                    ' Each item is filled as its own CustomClass, so its properties are reflected
                    ' recursively. Each nested Fill resets the shared resource manager based on
                    ' the item's namespace.
                    For Each item In CType(value, System.Collections.IList)
                        Dim myCustomClass = New CustomClass()
                        myCustomClass.Fill(item)
                        itemlist.Add(myCustomClass)
                    Next
                    ' The wrapper list is a snapshot taken at construction. Items added to or
                    ' removed from the real list afterwards do not show up here.
                    _valueList = itemlist
                End If
            End If

        End Sub

        'nech mehr readonly
        Public ReadOnly Property List As List(Of String)
            Get
                ' Returned as stored, not copied. The converters and editors iterate it directly.
                Return _list
            End Get
        End Property
        Public ReadOnly Property Type As System.Type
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

        ''' <summary>
        ''' Display name, description, default and file dialog texts are translated on every read,
        ''' so the current _locRm decides the text.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                Return GetString(_displayName)
            End Get
        End Property

        ''' <summary>
        ''' _defaultValue is an Object passed to a String parameter, so the late-bound conversion
        ''' turns it into text before the lookup. For example, DefaultValue(5) yields "5" (or its
        ''' translation), and a missing attribute yields Nothing. The descriptor's reset and
        ''' serialization checks work on this string, not on the raw default.
        ''' </summary>
        Public ReadOnly Property DefaultValue As Object
            Get
                Return GetString(_defaultValue)
            End Get
        End Property

        ''' <summary>
        ''' Leading tab characters are split off before translation and put back in front of the
        ''' result, so the resource key is the bare name. For example, vbTab &amp; vbTab &amp;
        ''' "Display" returns two tabs followed by GetString("Display").
        ''' </summary>
        Public ReadOnly Property Category As String
            Get
                Dim s As String = _category
                Dim tabbing As String = ""
                While s.StartsWith(vbTab)
                    tabbing = tabbing & vbTab
                    s = s.Substring(1)
                End While
                Return tabbing & GetString(s)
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
        ''' Reading returns the wrapped snapshot for list properties and otherwise calls the getter
        ''' on the owner each time. Writing converts the incoming value to the declared property
        ''' type through ConvertProp.ConvertToPropType and then sets it by reflection. A conversion
        ''' or setter exception goes straight to the caller.
        ''' </summary>
        Public Property Value As Object
            Get
                If _valueList IsNot Nothing Then
                    Return _valueList
                End If
                Return _pi.GetValue(_cls, Nothing)
            End Get
            Set(value As Object)
                _pi.SetValue(_cls, ConvertProp.ConvertToPropType(value, _pi.PropertyType), Nothing)
            End Set
        End Property


#Region "My_List"

        ''' <summary>
        ''' Pairs a string with a list of CustomClass that uses the standard CollectionEditor. The
        ''' constructor seeds the list with one empty CustomClass, so it never starts empty.
        ''' </summary>
        Public Class MyListCustomClass
            Private _objectAttribute As String
            Public Property ObjectAttribute() As String
                Get
                    Return _objectAttribute
                End Get
                Set(value As String)
                    _objectAttribute = value
                End Set
            End Property

            <Editor(GetType(System.ComponentModel.Design.CollectionEditor), GetType(UITypeEditor))>
            Public ReadOnly Property MyCollection() As List(Of CustomClass)
                Get
                    Return Me._myCollection
                End Get
            End Property

            Private ReadOnly _myCollection As List(Of CustomClass)

            Public Sub New(attr As String)
                Me._objectAttribute = attr
                Me._myCollection = New List(Of CustomClass)()
                Me._myCollection.Add(New CustomClass())
            End Sub
        End Class


#End Region

        ''' <summary>
        ''' ToArray builds a fresh array on each read, so the descriptor that merges these
        ''' attributes cannot change the stored list.
        ''' </summary>
        Public ReadOnly Property Attributes As Attribute()
            Get
                Return _attributes.ToArray
            End Get
        End Property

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
    ''' eine einfache Propertie
    ''' </summary>
    Public Class CustomPropertyDescriptor
        Inherits PropertyDescriptor

        ''' <summary>
        ''' The entry this descriptor answers for. Name, texts, type, read-only state and value all
        ''' come from it. The component arguments are ignored because the entry already holds the
        ''' owning object.
        ''' </summary>
        Private ReadOnly _property As CustomProperty 'die eigenschaft welche beschrieben wird

        ''' <summary>
        ''' The base constructor receives the name and the attributes the collection was asked for.
        ''' The entry's own attributes are added later, in the Attributes override.
        ''' </summary>
        Public Sub New(ByRef myProperty As CustomProperty, attrs() As Attribute)
            MyBase.New(myProperty.Name, attrs)
            _property = myProperty
        End Sub

        ''' <summary>
        ''' Exposes the entry's value list to code that holds only the descriptor.
        ''' </summary>
        Public ReadOnly Property List As List(Of String)
            Get
                Return _property.List
            End Get
        End Property

        ''' <summary>
        ''' The base lookup reads the overridden Attributes below. That is how an EditorAttribute
        ''' added in the CustomProperty constructor becomes the editor the grid uses.
        ''' </summary>
        Public Overrides Function GetEditor(editorBaseType As Type) As Object
            Return MyBase.GetEditor(editorBaseType)
        End Function

        ''' <summary>
        ''' reset value wird mit rechte click oder ausdrücklich aufgerufen
        ''' </summary>
        ''' <param name="component"></param>
        ''' <returns></returns>
        Public Overrides Function CanResetValue(component As Object) As Boolean
            ' Reset is offered only when a DefaultValue attribute exists; without one,
            ' DefaultValue is Nothing.
            Return (_property.DefaultValue IsNot Nothing)
        End Function

        ''' <summary>
        ''' Returns Nothing. GetValue and SetValue here never use a component, so nothing in this
        ''' class depends on it.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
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
        ''' The default arrives as text from CustomProperty.DefaultValue. Enum properties parse it
        ''' as a member name, or as a number if the text is numeric. Other types hand the text to
        ''' Value, whose setter converts it to the property type. For example, DefaultValue(10) on
        ''' an Integer property passes "10" to ConvertProp.
        ''' </summary>
        Public Overrides Sub ResetValue(component As Object)
            If _property.DefaultValue IsNot Nothing Then
                If _property.Type.IsEnum Then
                    _property.Value = [Enum].Parse(_property.Type, _property.DefaultValue.ToString)
                Else
                    _property.Value = _property.DefaultValue
                End If

            End If
        End Sub


        ''' <summary>
        ''' Returns True when the current value differs from the default; a property grid shows such
        ''' values in bold. The default is a String here, so the current value is first converted to
        ''' String before Equals, and a conversion error counts as unchanged. For example, with
        ''' default "10" and current value 10, the two compare equal if ConvertProp turns 10 into
        ''' "10".
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            If _property.DefaultValue IsNot Nothing AndAlso _property.Value IsNot Nothing Then
                Try
                    Return Not(_property.DefaultValue.Equals(ConvertProp.ConvertToPropType(_property.Value, _property.DefaultValue.GetType)))
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Writes through CustomProperty.Value, so type conversion happens there. The component
        ''' argument is not used.
        ''' </summary>
        Public Overrides Sub SetValue(component As Object, value As Object)
            _property.Value = value
        End Sub



        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return _property.Type
            End Get
        End Property

        ''' <summary>
        ''' Rebuilt on every read: the base attributes are merged with the entry's attributes, then
        ''' a converter is forced according to the type. FromExisting replaces an existing attribute
        ''' of the same type, so for Boolean and enum properties the converter added here overrides
        ''' any TypeConverter declared on the property.
        ''' </summary>
        Public Overrides ReadOnly Property Attributes As AttributeCollection
            Get
                'impliziten attribute implementieren
                Dim Coll = AttributeCollection.FromExisting(MyBase.Attributes, _property.Attributes)

                ' For example, a Boolean property gets YesNoTypeConverter and shows the translated
                ' yes and no words. An enum property gets EnumTypeConverter, which the descriptor
                ' creates with the enum type as its constructor argument.
                If _property.Type Is GetType(Boolean) Then
                    Coll = AttributeCollection.FromExisting(Coll, New Attribute() {New TypeConverterAttribute(GetType(YesNoTypeConverter))})
                ElseIf _property.Type.IsEnum Then
                    Coll = AttributeCollection.FromExisting(Coll, New Attribute() {New TypeConverterAttribute(GetType(EnumTypeConverter))})
                End If

                Return Coll
            End Get
        End Property

        ''' <summary>
        ''' Gives editors and other code that hold a descriptor direct access to the underlying
        ''' entry.
        ''' </summary>
        Public ReadOnly Property GetProperty As CustomPropertyGrid.CustomProperty
            Get
                Return _property
            End Get
        End Property
    End Class

#Region "convert_class" 'übersetzungs klassen

    ''' <summary>
    ''' Converts Boolean values to and from the yes and no words in the project's Language
    ''' resources, ignoring case on input. The standard values True and False let the grid offer a
    ''' drop-down showing both words.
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
        ''' Only the two words are accepted. Any other string throws with a message naming both
        ''' words, and non-string input goes to the base converter.
        ''' </summary>
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            If TypeOf value Is String Then
                If CStr(value).ToLower = My.Resources.Language.CustomProperty_Yes.ToLower Then
                    Return True
                ElseIf CStr(value).ToLower = My.Resources.Language.CustomProperty_No.ToLower Then
                    Return False
                End If
                Throw New ApplicationException(String.Format(My.Resources.Language.CustomProperty_MustBeYesNo, My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No))
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        ''' <summary>
        ''' CBool accepts the Boolean the grid passes, and the result is the matching word.
        ''' </summary>
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(String) Then
                Return IIf(CBool(value), My.Resources.Language.CustomProperty_Yes, My.Resources.Language.CustomProperty_No)
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function


        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' GetStandardValuesExclusive is not overridden, so the base result applies and the user
        ''' can still type. Typed text then goes through ConvertFrom.
        ''' </summary>
        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
            Dim values As Boolean() = {True, False}

            Return New StandardValuesCollection(values)
        End Function
    End Class


    ''' <summary>
    ''' Shows enum members by their Description text, translated through GetString, and maps that
    ''' text back to the member. Members without a description show their name. The base
    ''' EnumConverter supplies the member list for the drop-down.
    ''' </summary>
    Private Class EnumTypeConverter
        Inherits EnumConverter

        Private ReadOnly _enumType As System.Type

        Public Sub New(type As Type)
            MyBase.New(type)

            _enumType = type
        End Sub

        Public Overloads Overrides Function CanConvertTo(context As ITypeDescriptorContext, destType As Type) As Boolean
            Return (destType Is GetType(String))
        End Function

        ''' <summary>
        ''' Finds the field of the member named for value. GetName returns Nothing for a value that
        ''' is not a defined member, and GetField then throws. The catch falls back to the member
        ''' with numeric value zero and, if that fails too, to the field at index 1 of GetFields.
        ''' For example, take Speed with Low = 0 (described "Slow") and High = 1: Low gives
        ''' GetString("Slow"), High gives "High", and an undefined 5 gives the text of Low.
        ''' </summary>
        Public Overloads Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destType As Type) As Object
            Dim field As System.Reflection.FieldInfo = Nothing

            Try
                field = _enumType.GetField([Enum].GetName(_enumType, value))
            Catch ex As Exception
                If _enumType.GetFields.Length > 0 Then
                    Try
                        field = _enumType.GetField([Enum].GetName(_enumType, 0))
                    Catch ex3 As Exception
                        field = _enumType.GetFields()(1)
                    End Try
                End If
            End Try
            If field IsNot Nothing Then
                Dim desc As DescriptionAttribute = CType(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute)
                If desc IsNot Nothing Then
                    Return GetString(desc.Description)
                Else
                    Return value.ToString()
                End If
            Else
                Return Nothing
            End If
        End Function

        Public Overloads Overrides Function CanConvertFrom(context As ITypeDescriptorContext, srcType As Type) As Boolean
            Return (srcType Is GetType(String))
        End Function

        ''' <summary>
        ''' First compares the incoming text with each member's translated description, so a value
        ''' picked from the drop-down maps back by its shown text. Otherwise the text is parsed
        ''' case-sensitively as a member name or number, and text that matches neither falls back
        ''' the same way as ConvertTo. With the Speed example, "Slow" returns Low, "High" returns
        ''' High, and "Fast" returns Low.
        ''' </summary>
        Public Overloads Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            For Each field As System.Reflection.FieldInfo In _enumType.GetFields
                Dim desc As DescriptionAttribute = CType(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute)
                If (desc IsNot Nothing) AndAlso (DirectCast(value, String) = GetString(desc.Description)) Then
                    Return [Enum].Parse(_enumType, field.Name)
                End If
            Next
            Try
                Return [Enum].Parse(_enumType, DirectCast(value, String))
            Catch ex As Exception
                If _enumType.GetFields.Length > 0 Then
                    Try
                        Return _enumType.GetField([Enum].GetName(_enumType, 0)).GetValue(Nothing)
                    Catch ex3 As Exception
                        Return _enumType.GetFields()(1).GetValue(Nothing)
                    End Try
                End If
                Return Nothing

            End Try

        End Function

    End Class
#End Region

#Region "Editors"
    ''' <summary>
    ''' Modal editor that opens a file-open dialog for a string property. The dialog object is a
    ''' field, so it lives as long as the editor and keeps its state between uses.
    ''' </summary>
    Private Class FileOpenDialog
        Inherits UITypeEditor

        Private ReadOnly _openFileDialog As New OpenFileDialog()

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            ' The grid's instance has to be the CustomClass, because the title and filter are
            ' looked up there by the descriptor's name.
            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                If CStr(value) <> "" Then
                    _openFileDialog.FileName = value
                End If
                With _openFileDialog
                    Dim cls As CustomClass = CType(context.instance, CustomClass)
                    .Title = cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle
                    Try
                        ' Setting Filter throws for a malformed filter string. In that case the
                        ' general all-files filter from the Language resources is used instead.
                        .Filter = cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                    Catch ex As Exception
                        .Filter = My.Resources.Language.Global_AllFiles 'kann leer sein return then false
                    End Try

                    .ShowReadOnly = False
                    .ValidateNames = True
                    ' Only an existing file can be confirmed.
                    .CheckFileExists = True
                    Dim pfad As String = ""
                    ' GetDirectoryName can throw for a path with invalid characters. pfad then
                    ' stays empty, so the dialog opens in its default folder.
                    Try
                        If Not String.IsNullOrEmpty(value) Then
                            pfad = System.IO.Path.GetDirectoryName(CStr(value))
                        End If

                    Catch ex As Exception

                    End Try
                    .InitialDirectory = pfad
                    ' The dialog result is not checked; the returned value is whatever FileName
                    ' holds afterwards. After Cancel, that is the name preloaded from the current
                    ' value, or the name left from an earlier use when the current value is empty.
                    .ShowDialog()
                    value = _openFileDialog.FileName
                End With
            End If
            Return CStr(value)
        End Function

        ''' <summary>
        ''' Modal makes the grid show a button that calls EditValue. Without a context, the base
        ''' style applies.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If (context IsNot Nothing) And (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)
        End Function

    End Class

    ''' <summary>
    ''' Follows the same flow as FileOpenDialog with a save dialog. The file does not have to exist,
    ''' and the start folder is the directory of the current value.
    ''' </summary>
    Private Class FileSaveDialog
        Inherits UITypeEditor

        Private ReadOnly _saveFileDialog As New SaveFileDialog()

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object

            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                If CStr(value) <> "" Then
                    _saveFileDialog.FileName = value
                End If
                With _saveFileDialog
                    Dim cls As CustomClass = CType(context.instance, CustomClass)
                    .Title = cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogTitle
                    Try
                        .Filter = cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).FileDialogFilter
                    Catch ex As Exception
                        .Filter = My.Resources.Language.Global_AllFiles 'kann leer sein return then false
                    End Try
                    .ValidateNames = True
                    If value IsNot Nothing AndAlso value.ToString.Length > 0 Then
                        .InitialDirectory = System.IO.Path.GetDirectoryName(value)
                    End If
                    .ShowDialog()
                    ' As with the open dialog, Cancel leaves FileName as preloaded, so a non-empty
                    ' current value comes back unchanged.
                    value = _saveFileDialog.FileName
                End With
            End If
            Return CStr(value)
        End Function

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            If (context IsNot Nothing) And (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.Modal
            End If
            Return MyBase.GetEditStyle(context)
        End Function

    End Class
#End Region

#Region "listen für editors"

    ''' <summary>
    ''' Turns the entry's list into an exclusive drop-down, so the grid accepts only the offered
    ''' values.
    ''' </summary>
    Private Class ListStringTypeConverter
        Inherits StringConverter


        ' perform the standard values method instead of the initializer

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
            ' The empty first item lets the user clear the value. The other entries are
            ' translated, so the property receives the translated text. For example, the list
            ' "Red", "Blue" with no resource entries offers "", "Red" and "Blue".
            Dim myList As New List(Of String)
            ' The instance must be the CustomClass, and the descriptor name must be in it. The
            ' entry's List is read on every call, so this converter holds no state.
            Dim cls As CustomClass = CType(context.instance, CustomClass)
            myList.Add("")  ' add for null or empty value
            For Each wert As String In cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).List
                myList.Add(GetString(wert))
            Next
            Return New StandardValuesCollection(myList)

        End Function

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function


        ' sets that the combo box is editable, in this case 'false' 
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            '***** for a non-editable version *****
            Return True
        End Function

    End Class


    ''' <summary>
    ''' Drop-down editor for an editable list property. It shows a ListBox of the translated values
    ''' and closes as soon as one is picked.
    ''' </summary>
    Private Class EditListStringTypeConverter
        Inherits UITypeEditor

        Private _edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService

        Private WithEvents _lstConditions As ListBox


        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' define the type of edit dropdown to use
            If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.DropDown
            End If
            Return UITypeEditorEditStyle.None
        End Function


        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                ' The ListBox and its items are created on the first call and reused by later
                ' calls on the same editor object, so the items reflect the list as it was then.
                ' Lookup errors are swallowed, which leaves the list empty.
                If _lstConditions Is Nothing Then
                    _lstConditions = New ListBox()
                    _lstConditions.Height = 120
                    _lstConditions.MultiColumn = False  'true
                    _lstConditions.SelectionMode = SelectionMode.One
                    _lstConditions.BackColor = Color.White

                    Try
                        Dim Cls As CustomClass = CType(context.instance, CustomClass)
                        Dim ListOfValues = Cls.Item(Cls.IndexOf(context.PropertyDescriptor.Name)).List()
                        For Each wert As String In ListOfValues
                            _lstConditions.Items.Add(GetString(wert))
                        Next
                    Catch ex As Exception

                    End Try

                End If
                If value Is Nothing Then
                    value = ""
                End If
                ' Setting Text selects the item with that text. When Text does not end up equal to
                ' the value, the check below clears any selection.
                _lstConditions.Text = value
                If (_lstConditions.Text <> value) Then
                    _lstConditions.SelectedIndex = -1
                End If
                ' DropDownControl blocks until the drop-down closes. The SelectedIndexChanged
                ' handler closes it when an item is picked, and the list's text then becomes the
                ' new value.
                _edSvc = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                If _edSvc IsNot Nothing Then
                    _edSvc.DropDownControl(_lstConditions)
                End If

                Return _lstConditions.Text
            End If
            Return ""
        End Function


        ''' <summary>
        ''' Picking an item ends the DropDownControl call that is waiting in EditValue.
        ''' </summary>
        Private Sub lstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _lstConditions.SelectedIndexChanged
            If _edSvc IsNot Nothing Then
                _edSvc.CloseDropDown()
            End If
        End Sub
    End Class


    ''' <summary>
    ''' Works like the string list editor, but its items are an empty entry followed by view names.
    ''' The views come from the property's owning Datasource, or from the global ViewBoxSettings
    ''' data source when the owner is not a Datasource.
    ''' </summary>
    Private Class EditListViewTypeConverter
        Inherits UITypeEditor

        Private _edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService

        Private WithEvents _lstConditions As ListBox

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' define the type of edit dropdown to use
            If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.DropDown
            End If
            Return UITypeEditorEditStyle.None
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object

            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                If _lstConditions Is Nothing Then
                    _lstConditions = New ListBox()
                    _lstConditions.Height = 120
                    _lstConditions.MultiColumn = False  'true
                    _lstConditions.SelectionMode = SelectionMode.One
                    _lstConditions.BackColor = Color.White

                    Try
                        _lstConditions.Items.Add("")

                        Dim Cls As CustomClass = CType(context.instance, CustomClass)
                        Dim objValue = Cls.Item(Cls.IndexOf(context.PropertyDescriptor.Name)).ParentObject

                        If TypeOf objValue Is Datasource Then
                            _lstConditions.Items.AddRange((TryCast(objValue, Datasource)).Views.ToArray)
                        Else
                            _lstConditions.Items.AddRange(ViewBoxSettings.Datasource.Views.ToArray)
                        End If

                    Catch ex As Exception
                    End Try

                End If
                If value Is Nothing Then
                    value = ""
                End If
                _lstConditions.Text = value
                If (_lstConditions.Text <> value) Then
                    _lstConditions.SelectedIndex = -1
                End If
                _edSvc = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                If _edSvc IsNot Nothing Then
                    _edSvc.DropDownControl(_lstConditions)
                End If

                Return _lstConditions.Text

            End If
            Return ""
        End Function


        Private Sub lstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _lstConditions.SelectedIndexChanged
            If _edSvc IsNot Nothing Then
                _edSvc.CloseDropDown()
            End If
        End Sub
    End Class

    Private Class EditListFieldsTypeConverter
        Inherits UITypeEditor

        Private _edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService

        Private WithEvents _lstConditions As ListBox

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' define the type of edit dropdown to use
            If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.DropDown
            End If
            Return UITypeEditorEditStyle.None
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object

            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                ' Unlike the other list editors, this one rebuilds the ListBox on every call, so
                ' the field names always come from the owner's current state. Assigning the
                ' WithEvents field moves the SelectedIndexChanged handler to the new box. No empty
                ' entry is added, and owners that are not a Datasource get an empty list.
                _lstConditions = New ListBox()
                _lstConditions.Height = 120
                _lstConditions.MultiColumn = False  'true
                _lstConditions.SelectionMode = SelectionMode.One
                _lstConditions.BackColor = Color.White
                Try

                    Dim Cls As CustomClass = CType(context.instance, CustomClass)
                    Dim objValue = Cls.Item(Cls.IndexOf(context.PropertyDescriptor.Name)).ParentObject

                    If TypeOf objValue Is Datasource Then
                        ' Only the names of fields for the NoChanges origin are offered.
                        _lstConditions.Items.AddRange((From fld In (TryCast(objValue, Datasource)).Fields(Datasource.ViewOriginEnum.NoChanges) Select fld.Name).ToArray)
                    End If

                Catch ex As Exception
                End Try

                If value Is Nothing Then
                    value = ""
                End If
                _lstConditions.Text = value
                If (_lstConditions.Text <> value) Then
                    _lstConditions.SelectedIndex = -1
                End If
                _edSvc = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                If _edSvc IsNot Nothing Then
                    _edSvc.DropDownControl(_lstConditions)
                End If

                Return _lstConditions.Text

            End If
            Return ""
        End Function


        Private Sub lstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _lstConditions.SelectedIndexChanged
            If _edSvc IsNot Nothing Then
                _edSvc.CloseDropDown()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Resizable drop-down that lists the icons from IconList with a thumbnail each. It also paints
    ''' the chosen icon into the grid cell next to the name.
    ''' </summary>
    Public Class IconPropertyGridEditor
        Inherits UITypeEditor

        Private _edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService

        Private WithEvents _lstConditions As PictureListBox


        Public Overrides ReadOnly Property IsDropDownResizable As Boolean
            Get
                Return True
            End Get
        End Property


        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' define the type of edit dropdown to use
            If (context IsNot Nothing) AndAlso (context.Instance IsNot Nothing) Then
                Return UITypeEditorEditStyle.DropDown
            End If
            Return UITypeEditorEditStyle.None
        End Function


        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If (context IsNot Nothing) And (context.Instance IsNot Nothing) And (provider IsNot Nothing) Then
                ' Built once per editor object. The items come from IconList.List as it was at
                ' that moment.
                If _lstConditions Is Nothing Then
                    _lstConditions = New PictureListBox()
                    _lstConditions.Height = 120
                    _lstConditions.MultiColumn = False  'true
                    _lstConditions.SelectionMode = SelectionMode.One
                    _lstConditions.BackColor = Color.White
                End If
                If value Is Nothing Then
                    value = ""
                End If
                _lstConditions.Text = value
                If (_lstConditions.Text <> value) Then
                    _lstConditions.SelectedIndex = -1
                End If
                _edSvc = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                If _edSvc IsNot Nothing Then
                    _edSvc.DropDownControl(_lstConditions)
                End If

                Return _lstConditions.Text
            End If
            Return ""
        End Function


        Private Sub lstConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _lstConditions.SelectedIndexChanged
            If _edSvc IsNot Nothing Then
                _edSvc.CloseDropDown()
            End If
        End Sub

        ''' <summary>
        ''' Owner-drawn ListBox whose items are the icon names, added in the same order as
        ''' _iconList, so DrawItem can use e.Index for both.
        ''' </summary>
        Private Class PictureListBox
            Inherits ListBox

            Private ReadOnly _iconList As List(Of Icon)

            Public Sub New()
                _iconList = IconList.List
                For Each item As Icon In _iconList
                    Items.Add(item.Name)
                Next
                DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
                AddHandler DrawItem, AddressOf PictureListBox_DrawItem
                AddHandler SelectedIndexChanged, AddressOf PictureListBox_SelectedIndexChanged
            End Sub

            Private Sub PictureListBox_SelectedIndexChanged(sender As Object, e As EventArgs)
                ' Repainting the whole box on each selection change redraws both the previously
                ' and the newly highlighted rows.
                Me.Refresh()
            End Sub

            Private Sub PictureListBox_DrawItem(sender As Object, e As DrawItemEventArgs)
                ' With no icons, nothing is drawn and _iconList is never indexed.
                If (_iconList.Count > 0) Then
                    Dim g As Graphics = e.Graphics
                    If (e.Index = Me.SelectedIndex) Then
                        g.FillRectangle(New SolidBrush(Color.Blue), e.Bounds)
                    Else
                        g.FillRectangle(New SolidBrush(Color.White), e.Bounds)
                    End If
                    ' The image square is as wide as the row is high, and the text starts two
                    ' pixels to its right. For example, in a row 16 pixels high at X 0, the icon
                    ' covers 0 to 16 and the text starts at X 18.
                    Dim imgRect As New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height)
                    g.DrawImage(_iconList(e.Index).Picture(imgRect.Width, imgRect.Height), imgRect)
                    Dim textLoc As New Point(e.Bounds.X + e.Bounds.Height + 2, e.Bounds.Y)
                    If (e.Index = Me.SelectedIndex) Then
                        g.DrawString(_iconList(e.Index).Name, Me.Font, New SolidBrush(Color.White), textLoc)
                    Else
                        g.DrawString(_iconList(e.Index).Name, Me.Font, New SolidBrush(Me.ForeColor), textLoc)
                    End If
                End If
            End Sub

        End Class

        Public Overrides Function GetPaintValueSupported(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Draws the icon named by the current value into the small area the grid reserves for it.
        ''' An empty value or an unknown name draws nothing. MakeTransparent turns the bitmap's
        ''' default transparent colour transparent before drawing.
        ''' </summary>
        Public Overrides Sub PaintValue(e As PaintValueEventArgs)
            Dim pb As Bitmap = Nothing
            If (e.Value IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(e.Value)) Then
                Dim item As Icon
                item = IconList.GetIconByName(CType(e.Value, String)) 'e.Value must be of type string
                If item IsNot Nothing Then
                    pb = item.Picture(e.Bounds.Width, e.Bounds.Height)
                End If
            End If
            If pb IsNot Nothing Then
                Dim ImageRectangle As Rectangle = e.Bounds
                pb.MakeTransparent()
                e.Graphics.DrawImage(pb, ImageRectangle)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Reports no standard values, so the converter adds no drop-down; the icon editor's list is
    ''' the only one offered.
    ''' </summary>
    Private Class NotEditableTypeConverter
        Inherits StringConverter
        ' the get standard values supported method must be overridden
        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            Return False
        End Function


        ' sets that the combo box is editable, in this case 'false' 
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            '***** for a non-editable version *****
            Return True
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Supplies an ISite whose only service is an IPropertyValueUIService. A property grid with
    ''' this site asks that service for glyphs per property, and the handler registered here marks
    ''' required properties that have no value.
    ''' </summary>
    Private Class PropertyGridSite

#Region "site impl"
        Private _site As ISite = Nothing

        Public Function GetSite() As ISite
            ' The site is built once per PropertyGridSite. CustomClass.GetSite creates a new
            ' PropertyGridSite each time, so this cache only helps repeated calls on the same
            ' object.
            If _site Is Nothing Then
                Dim basicSite = New SimpleSite()
                Dim propertyValueUiService As IPropertyValueUIService = New PropertyValueUiService()
                propertyValueUiService.AddPropertyValueUIHandler(AddressOf GenericPropertyValueUIHandler)
                ' Registered under the interface type, which is the key a caller passes to
                ' GetService.
                basicSite.AddService(Of IPropertyValueUIService)(propertyValueUiService)
                _site = basicSite
            End If
            Return _site
        End Function


        ''' <summary>
        ''' Adds one error item when the property is Required and its current value is Nothing or
        ''' has empty text. The value is read late-bound through a value member of the context
        ''' object, so it depends on what the grid passes at run time. For example, a Required
        ''' property holding "" gets the error image and the not-empty tooltip, while one holding
        ''' "x" gets nothing.
        ''' </summary>
        Private Sub GenericPropertyValueUIHandler(context As ITypeDescriptorContext, propDesc As PropertyDescriptor, itemList As ArrayList)
            Dim exceptionNeeded = False

            If context.Instance IsNot Nothing Then
                Dim cls = TryCast(context.Instance, CustomClass)
                ' A context instance that is not a CustomClass is skipped. For a CustomClass, the
                ' descriptor name must be present in the collection or Item throws.
                If cls IsNot Nothing AndAlso cls.Item(cls.IndexOf(context.PropertyDescriptor.Name)).Required Then
                    exceptionNeeded = True
                End If
            End If
            If exceptionNeeded Then
                If CObj(context).value Is Nothing OrElse CObj(context).value.ToString().Length = 0 Then
                    Dim uiItemList As New List(Of PropertyValueUIItem)()
                    uiItemList.Add(New PropertyValueUIItem(My.Resources.ErrorState_8, AddressOf Click, My.Resources.Language.CustomProperty_NotEmpyAllowed))
                    itemList.AddRange(uiItemList)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Click target for the glyph. Clicking it does nothing.
        ''' </summary>
        Private Sub Click()
        End Sub

        ''' <summary>
        ''' Minimal IPropertyValueUIService that keeps all its handlers in one multicast delegate.
        ''' </summary>
        Private Class PropertyValueUiService
            Implements IPropertyValueUIService
            Private _valueUiHandler As PropertyValueUIHandler

            Custom Event PropertyUIValueItemsChanged As EventHandler Implements IPropertyValueUIService.PropertyUIValueItemsChanged
                AddHandler(value As EventHandler)
                    SyncLock Me
                    End SyncLock
                End AddHandler
                RemoveHandler(value As EventHandler)
                    SyncLock Me
                    End SyncLock
                End RemoveHandler
                RaiseEvent(sender As Object, e As EventArgs)
                End RaiseEvent
            End Event

            Sub NotifyPropertyValueUIItemsChanged() Implements IPropertyValueUIService.NotifyPropertyValueUIItemsChanged
                RaiseEvent PropertyUIValueItemsChanged(Me, EventArgs.Empty)
            End Sub

            Sub AddPropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.AddPropertyValueUIHandler
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If

                SyncLock Me
                    ' Combine appends to the multicast delegate, so handlers run in registration
                    ' order. The lock keeps concurrent adds from losing a handler.
                    _valueUiHandler = CType([Delegate].Combine(_valueUiHandler, newHandler), PropertyValueUIHandler)
                End SyncLock
            End Sub

            Sub RemovePropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.RemovePropertyValueUIHandler
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If

                ' Remove drops the last matching registration. Removing the only handler leaves
                ' Nothing, which GetPropertyUIValueItems treats as having no handlers.
                _valueUiHandler = CType([Delegate].Remove(_valueUiHandler, newHandler), PropertyValueUIHandler)
            End Sub

            ''' <summary>
            ''' Every registered handler appends to one shared ArrayList, and the items come back as
            ''' a typed array. With no handlers, an empty array with upper bound -1 is returned.
            ''' </summary>
            Function GetPropertyUIValueItems(context As ITypeDescriptorContext, propDesc As PropertyDescriptor) As PropertyValueUIItem() Implements IPropertyValueUIService.GetPropertyUIValueItems
                If propDesc Is Nothing Then
                    Throw New ArgumentNullException("propDesc")
                End If

                If _valueUiHandler Is Nothing Then
                    Return New PropertyValueUIItem(-1) {}
                Else
                    SyncLock Me
                        Dim itemList As New ArrayList()
                        _valueUiHandler(context, propDesc, itemList)

                        ' ToArray with an element type throws if any handler added something other
                        ' than a PropertyValueUIItem.
                        Return DirectCast(itemList.ToArray(GetType(PropertyValueUIItem)), PropertyValueUIItem())
                    End SyncLock
                End If
            End Function

        End Class

#End Region


        ''' <summary>
        ''' Bare ISite and IServiceProvider: no component, never in design mode, its own empty
        ''' Container, and a dictionary of services keyed by type.
        ''' </summary>
        Private NotInheritable Class SimpleSite
            Implements ISite, IServiceProvider

            Private ReadOnly _container As IContainer = New Container()
            Private _name As String
            Private _services As Dictionary(Of Type, Object)

            Public ReadOnly Property Component As System.ComponentModel.IComponent Implements System.ComponentModel.ISite.Component
                Get
                    Return Nothing
                End Get
            End Property

            ReadOnly Property Container As IContainer Implements ISite.Container
                Get
                    Return _container
                End Get
            End Property

            Public ReadOnly Property DesignMode As Boolean Implements System.ComponentModel.ISite.DesignMode
                Get
                    Return False
                End Get
            End Property

            Public Property Name As String Implements System.ComponentModel.ISite.Name
                Get
                    Return _name
                End Get
                Set(value As String)
                    _name = value
                End Set
            End Property

            ''' <summary>
            ''' Keyed by the type argument T, not by the object's runtime type, and a second
            ''' registration under the same T replaces the first. For example, AddService(Of
            ''' IPropertyValueUIService)(svc) is found by
            ''' GetService(GetType(IPropertyValueUIService)) but not by the concrete class type.
            ''' </summary>
            Sub AddService(Of T As Class)(service As T)
                If _services Is Nothing Then
                    _services = New Dictionary(Of Type, Object)()
                End If

                _services(GetType(T)) = service
            End Sub

            Sub RemoveService(Of T As Class)()
                If _services IsNot Nothing Then
                    _services.Remove(GetType(T))
                End If
            End Sub

            ''' <summary>
            ''' Returns Nothing for unknown types, and also when no service has been added yet.
            ''' </summary>
            Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
                Dim service As Object = Nothing

                Return If(_services IsNot Nothing AndAlso _services.TryGetValue(serviceType, service), service, Nothing)

            End Function

        End Class
    End Class

End Class
