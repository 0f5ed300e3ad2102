' Exposes an arbitrary object's public properties to a property grid. CustomClass.Fill reflects
' over the object, records its ActionAttribute, and adds one CustomProperty per public property.
' GetProperties with attributes then wraps each item in a CustomPropertyDescriptor, which forwards
' value, metadata, reset and serialize decisions to that item. Fill also replaces the shared
' resource manager that GetString reads, so names resolve against the assembly of the most
' recently filled object. GetSite supplies a site whose value-UI service puts an error glyph on
' required properties that are empty.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports QuateTor.Interfaces

Public Class CustomPropertyGrid

    ''' <summary>
    ''' Shared by every CustomClass and written only by Fill. While it is Nothing, GetString returns
    ''' names unchanged.
    ''' </summary>
    Private Shared _locRm As System.Resources.ResourceManager

#Region "Propertygrid binding"

    ''' <summary>
    ''' Unwraps Nullable(Of T) to T and converts with Convert.ChangeType. For example, "5" with
    ''' Nullable(Of Integer) gives the Integer 5. A type of Nothing returns Nothing, and Nothing for
    ''' a non-nullable type throws. DBNull is not Nothing, so it passes the check on any type and
    ''' yields Nothing.
    ''' </summary>
    Public Overloads Shared Function ConvertToPropType(value As [Object], type As Type) As Object
        Dim result As Object = Nothing
        If type IsNot Nothing Then
            Dim underlyingType As Type = Nullable.GetUnderlyingType(type)
            Dim isNullable = (underlyingType IsNot Nothing)
            If Not isNullable Then
                underlyingType = type
            End If

            If value Is Nothing And Not isNullable Then
                Throw New Exception("Cant attrib null on non nullable. ")
            End If
            ' ChangeType throws for input it cannot convert, for example FormatException for "abc"
            ' to Integer, and callers must catch it.
            result = If(value Is Nothing OrElse Convert.IsDBNull(value), Nothing, Convert.ChangeType(value, underlyingType))
        End If
        Return result

    End Function

    ''' <summary>
    ''' Returns the localized text for name, or name itself when no manager is set or the key is
    ''' missing. A name of Nothing returns Nothing.
    ''' </summary>
    Friend Shared Function GetString(name As String) As String

        Dim s As String = Nothing
        If name IsNot Nothing Then
            If _locRm IsNot Nothing Then
                s = _locRm.GetString(name)
            End If
            If s Is Nothing Then
                s = name
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' A CollectionBase of CustomProperty items that acts as its own ICustomTypeDescriptor, so a
    ''' grid sees these items instead of the class's own members.
    ''' </summary>
    <TypeConverter(GetType(PropertySorter))>
    Public Class CustomClass
        Inherits CollectionBase
        Implements ICustomTypeDescriptor
        Private _job As Job
        Private _actionAttribute As ActionAttribute
        Public ReadOnly Property ActionAttribute As ActionAttribute
            Get
                Return _actionAttribute
            End Get
        End Property

        ''' <summary>
        ''' Any exception from the attribute lookup or from GetLocalResMgr is swallowed, leaving s
        ''' as Nothing. A type without an ActionAttribute leaves _actionAttribute as Nothing.
        ''' </summary>
        Public Sub Fill(cls As [Object], job As Job)
            _job = job
            Dim s As System.Resources.ResourceManager = Nothing
            Try
                _actionAttribute = CType(cls.[GetType]().GetCustomAttributes(GetType(ActionAttribute), False).FirstOrDefault, ActionAttribute)
                s = Action.GetLocalResMgr(cls.[GetType]().Assembly)
            Catch
            End Try
            ' Assigned even when s is Nothing, so strings from an earlier filled object's assembly
            ' stop resolving.
            CustomPropertyGrid._locRm = s

            ' Items keep reflection order, which is the order GetProperties with attributes later
            ' emits.
            For Each prop As System.Reflection.PropertyInfo In cls.[GetType]().GetProperties()
                Me.Add(New CustomProperty(cls, prop))
            Next
        End Sub
        ''' <summary>
        ''' Each call creates a new PropertyGridSite, so every call returns a fresh site and
        ''' service.
        ''' </summary>
        Public Function GetSite() As ISite

            Dim m As New PropertyGridSite()
            Return m.GetSite()
        End Function

        Private Sub Add(value As CustomProperty)
            List.Add(value)
        End Sub

        Default Public Property Item(index As Integer) As CustomProperty
            Get
                Return CType(List(index), CustomProperty)
            End Get
            Set
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Linear search that returns the first item whose Name matches exactly, or -1.
        ''' </summary>
        Friend Function IndexOf(name As String) As Integer
            For Each prop As CustomProperty In List
                If prop.Name = name Then
                    Return List.IndexOf(prop)
                End If
            Next
            Return -1
        End Function

        Friend Function Job() As Job
            Return _job
        End Function

#Region "TypeDescriptor implementation"
        ''' <summary>
        ''' Passing True (noCustomTypeDesc) makes TypeDescriptor read this class's own metadata
        ''' instead of calling back into these methods, which would recurse.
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

        Public Function GetEditor(editorBaseType As Type) As [Object] Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Overloads Function GetEvents(attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Overloads Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        ''' <summary>
        ''' The attributes are passed to each descriptor as its own attributes and are not used to
        ''' filter. An empty collection gives Count - 1 = -1, a zero-length array.
        ''' </summary>
        Public Overloads Function GetProperties(attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim properties As PropertyDescriptor() = New PropertyDescriptor(Count - 1) {}
            For i As Integer = 0 To Count - 1
                Dim prop As CustomProperty = Item(i)
                properties(i) = New CustomPropertyDescriptor(prop, attributes)
            Next
            Return New PropertyDescriptorCollection(properties)
        End Function

        ''' <summary>
        ''' Returns the class's reflected members, not the CustomProperty items. Only the overload
        ''' taking attributes exposes the items.
        ''' </summary>
        Public Overloads Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return TypeDescriptor.GetProperties(Me, True)
        End Function

        ''' <summary>
        ''' Descriptors get this collection as their component, but they ignore the component
        ''' argument.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As [Object] Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function
#End Region
    End Class


    ''' <summary>
    ''' Adapts one CustomProperty to PropertyDescriptor. Every member reads or writes the wrapped
    ''' item, whatever component is passed.
    ''' </summary>
    Public Class CustomPropertyDescriptor
        Inherits PropertyDescriptor
        Private ReadOnly _property As CustomProperty

        ''' <summary>
        ''' The base class is built from myProperty.Name before the field is set, so myProperty must
        ''' not be Nothing.
        ''' </summary>
        Public Sub New(ByRef myProperty As CustomProperty, attrs As Attribute())
            MyBase.New(myProperty.Name, attrs)
            _property = myProperty
        End Sub

        Public ReadOnly Property List() As List(Of String)
            Get
                Return _property.List
            End Get
        End Property

        Public Overrides Function GetEditor(editorBaseType As Type) As [Object]
            Return MyBase.GetEditor(editorBaseType)
        End Function

        ''' <summary>
        ''' Reset is offered only when the item has a default, matching ResetValue, which does
        ''' nothing otherwise.
        ''' </summary>
        Public Overrides Function CanResetValue(component As [Object]) As Boolean
            Return _property.DefaultValue IsNot Nothing
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Function GetValue(component As [Object]) As Object
            Return _property.Value
        End Function

        Public Overrides ReadOnly Property Description() As String
            Get
                Return _property.Description
            End Get
        End Property

        Public Overrides ReadOnly Property Category() As String
            Get
                Return _property.Category
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return _property.Name
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return _property.DisplayName
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return _property.ReadOnly
            End Get
        End Property

        ''' <summary>
        ''' An enum default is round-tripped through its string form by Enum.Parse, so a default
        ''' held as a name or a numeric string becomes a value of the enum type.
        ''' </summary>
        Public Overrides Sub ResetValue(component As [Object])
            If _property.DefaultValue IsNot Nothing Then
                If _property.Type.IsEnum Then
                    _property.Value = [Enum].Parse(_property.Type, _property.DefaultValue.ToString())
                Else
                    _property.Value = _property.DefaultValue
                End If
            End If
        End Sub

        ''' <summary>
        ''' True only when the value differs from the default after being converted to the default's
        ''' runtime type. For example, with a default of Integer 5, a value "5" converts to 5,
        ''' compares equal and gives False. A missing default or value, or a failed conversion, also
        ''' gives False.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(component As [Object]) As Boolean
            If _property.DefaultValue IsNot Nothing AndAlso _property.Value IsNot Nothing Then
                Try
                    Return Not _property.DefaultValue.Equals(CustomPropertyGrid.ConvertToPropType(_property.Value, _property.DefaultValue.[GetType]()))
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Function

        Public Overrides Sub SetValue(component As [Object], value As Object)
            _property.Value = value
        End Sub

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return _property.Type
            End Get
        End Property

        Public Overrides ReadOnly Property Attributes() As AttributeCollection
            Get
                ' FromExisting replaces attributes of the same type. The TypeConverterAttribute
                ' added below for Boolean or enum types therefore overrides any converter the item
                ' already declares.
                Dim s = AttributeCollection.FromExisting(MyBase.Attributes, _property.Attributes)
                If _property.Type Is GetType(Boolean) Then
                    s = AttributeCollection.FromExisting(s, New Attribute() {New TypeConverterAttribute(GetType(QuateTor.Converter.YesNoTypeConverter))})
                ElseIf _property.Type.IsEnum Then
                    s = AttributeCollection.FromExisting(s, New Attribute() {New TypeConverterAttribute(GetType(QuateTor.Converter.EnumTypeConverter))})
                End If

                Return s
            End Get
        End Property

        Public ReadOnly Property GetProperty As CustomProperty

            Get
                Return _property
            End Get
        End Property
    End Class

#End Region

    ''' <summary>
    ''' Builds, once per instance, a SimpleSite carrying the value-UI service that flags empty
    ''' required properties.
    ''' </summary>
    Private Class PropertyGridSite

        Private _site As ISite = Nothing

        Public Function GetSite() As ISite

            If _site Is Nothing Then
                Dim m = New SimpleSite()
                ' The cast makes AddService infer T as IPropertyValueUIService, so the service is
                ' stored under the interface type that GetService will be asked for.
                Dim uiService = DirectCast(New PropertyValueUiService(), System.Drawing.Design.IPropertyValueUIService)
                uiService.AddPropertyValueUIHandler(AddressOf GenericPropertyValueUIHandler)
                m.AddService(uiService)
                _site = m
            End If
            Return _site

        End Function

        ''' <summary>
        ''' The item is looked up by the name of context.PropertyDescriptor, not propDesc, inside
        ''' the CustomClass being edited. Only items marked Required can get the glyph.
        ''' </summary>
        Private Sub GenericPropertyValueUIHandler(context As System.ComponentModel.ITypeDescriptorContext, propDesc As PropertyDescriptor, itemList As System.Collections.ArrayList)
            Dim error_valid As Boolean = False

            If context.Instance IsNot Nothing Then
                Dim m As CustomPropertyGrid.CustomClass = TryCast(context.Instance, CustomPropertyGrid.CustomClass)
                If m IsNot Nothing AndAlso m(m.IndexOf(context.PropertyDescriptor.Name)).Required Then
                    error_valid = True
                End If
            End If

            If error_valid Then
                ' CObj(context).value is a late-bound read of a Value member on the runtime
                ' context object. An empty string is flagged, but a value such as 0 turns into
                ' "0", which has length 1, and is not.
                If CObj(context).value Is Nothing OrElse CObj(context).value.ToString().Length = 0 Then
                    ' Add UI item
                    Dim itembox As New List(Of System.Drawing.Design.PropertyValueUIItem) From {New System.Drawing.Design.PropertyValueUIItem(My.Resources.ErrorState_8, AddressOf Click, My.Resources.Language.CustomProperty_NotEmpyAllowed)}
                    itemList.AddRange(itembox)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Supplied as the glyph's click callback; clicking does nothing.
        ''' </summary>
        Private Sub Click()

        End Sub

        ''' <summary>
        ''' Holds the registered handlers as one multicast delegate, and GetPropertyUIValueItems
        ''' runs them all into a single list.
        ''' </summary>
        Private Class PropertyValueUiService
            Implements IPropertyValueUIService


            Private _valueUiHandler As PropertyValueUIHandler

            Private Custom Event PropertyUIValueItemsChanged As EventHandler Implements IPropertyValueUIService.PropertyUIValueItemsChanged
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

            Private Sub NotifyPropertyValueUIItemsChanged() Implements IPropertyValueUIService.NotifyPropertyValueUIItemsChanged
                RaiseEvent PropertyUIValueItemsChanged(Me, EventArgs.Empty)
            End Sub

            Private Sub AddPropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.AddPropertyValueUIHandler
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If
                SyncLock Me
                    ' Combine with a Nothing first argument returns newHandler itself, so the
                    ' first registration stores it and later ones chain after it.
                    _valueUiHandler = DirectCast(System.Delegate.Combine(_valueUiHandler, newHandler), PropertyValueUIHandler)
                End SyncLock
            End Sub

            Private Sub RemovePropertyValueUIHandler(newHandler As PropertyValueUIHandler) Implements IPropertyValueUIService.RemovePropertyValueUIHandler
                If newHandler Is Nothing Then
                    Throw New ArgumentNullException("newHandler")
                End If
                ' Removing the last handler leaves Nothing, which GetPropertyUIValueItems treats
                ' as no items.
                _valueUiHandler = DirectCast(System.Delegate.Remove(_valueUiHandler, newHandler), PropertyValueUIHandler)
            End Sub

            Private Function GetPropertyUIValueItems(context As System.ComponentModel.ITypeDescriptorContext, propDesc As PropertyDescriptor) As System.Drawing.Design.PropertyValueUIItem() Implements IPropertyValueUIService.GetPropertyUIValueItems
                If propDesc Is Nothing Then
                    Throw New ArgumentNullException("propDesc")
                End If

                If _valueUiHandler Is Nothing Then
                    ' An upper bound of -1 makes a zero-length array.
                    Return New System.Drawing.Design.PropertyValueUIItem(-1) {}
                End If

                SyncLock Me
                    Dim itemList As New ArrayList()
                    ' Each chained handler appends to the same itemList in registration order.
                    _valueUiHandler.Invoke(context, propDesc, itemList)
                    Return DirectCast(itemList.ToArray(GetType(PropertyValueUIItem)), PropertyValueUIItem())
                End SyncLock

            End Function
        End Class

        ''' <summary>
        ''' Minimal site that returns services looked up by exact type. It has no component and is
        ''' never in design mode.
        ''' </summary>
        Private NotInheritable Class SimpleSite
            Implements ISite, IServiceProvider
            Private _services As Dictionary(Of Type, Object)
            Private ReadOnly _container As IContainer = New Container()
            Private _name As String

            Public Sub New()
            End Sub

            Public ReadOnly Property Component() As IComponent Implements ISite.Component
                Get
                    Return Nothing
                End Get
            End Property

            Private ReadOnly Property Container() As IContainer Implements ISite.Container
                Get
                    Return _container
                End Get
            End Property

            Public ReadOnly Property DesignMode() As Boolean Implements ISite.DesignMode
                Get
                    Return False
                End Get
            End Property

            Public Property Name() As String Implements ISite.Name
                Get
                    Return _name
                End Get
                Set

                    _name = Value
                End Set
            End Property

            ''' <summary>
            ''' The key is the static type argument T, not the runtime type of service, and adding
            ''' the same T again replaces the earlier service.
            ''' </summary>
            Public Sub AddService(Of T As Class)(service As T)
                If _services Is Nothing Then
                    _services = New Dictionary(Of Type, Object)()
                End If
                _services(GetType(T)) = service

            End Sub

            Public Sub RemoveService(Of T As Class)()
                If _services IsNot Nothing Then
                    _services.Remove(GetType(T))
                End If
            End Sub

            ''' <summary>
            ''' Returns Nothing when nothing was added or the type has no exact key match.
            ''' </summary>
            Private Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
                Dim o As Object = Nothing
                If _services IsNot Nothing AndAlso _services.TryGetValue(serviceType, o) Then
                    Return o
                Else
                    Return Nothing
                End If
            End Function
        End Class

    End Class

End Class
