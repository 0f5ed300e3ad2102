Imports System.ComponentModel

Public Class PropertySorter
    Inherits ExpandableObjectConverter

    Private _order As Integer = 0

    ' Override GetPropertiesSupported to return True indicating 
    ' that this converter provides a custom property sort.
    Public Overrides Function GetPropertiesSupported( _
       ByVal context As ITypeDescriptorContext) As Boolean

        Return True
    End Function

    ' Override GetProperties to return a sorted collection 
    ' of properties based on the PropertyOrderAttribute 
    ' of each property.
    Public Overrides Function GetProperties( _
       ByVal context As ITypeDescriptorContext, _
       ByVal value As Object, _
       ByVal attributes() As Attribute) As PropertyDescriptorCollection

        Dim pdc As PropertyDescriptorCollection = _
           TypeDescriptor.GetProperties(value, attributes)
        _order = Integer.MaxValue - pdc.Count
        Dim orderedProperties As New ArrayList()
        For Each pd As PropertyDescriptor In pdc

            Dim attr As Attribute = _
               pd.Attributes(GetType(PropertyOrderAttribute))

            ' A property with PropertyOrderAttribute is placed by its declared Order.
            If (Not (attr) Is Nothing) Then
                Dim poa As PropertyOrderAttribute = _
                   CType(attr, PropertyOrderAttribute)
                orderedProperties.Add( _
                   New PropertyOrderPair(pd.Name, poa.Order))
            Else
                ' A property without the attribute gets the next counter value. The counter is
                ' reset on each call to just below Integer.MaxValue, so unmarked properties keep
                ' their relative order and are placed after the declared orders.
                _order += 1
                orderedProperties.Add( _
                   New PropertyOrderPair(pd.Name, _order))
            End If
        Next

        orderedProperties.Sort()
        Dim propertyNames As New ArrayList()
        For Each pop As PropertyOrderPair In orderedProperties
            propertyNames.Add(pop.Name)
        Next

        ' The names are passed in the sorted order, and the collection is returned in that order.
        Return pdc.Sort(CType(propertyNames.ToArray(GetType(String)), String()))
    End Function
End Class

Public Class PropertyOrderPair
    Implements IComparable
    Public Sub New(ByVal name As String, ByVal order As Integer)
        _order = order
        _name = name
    End Sub

    Private ReadOnly _order As Integer
    Private ReadOnly _name As String

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' A lower order comes first. Equal orders fall back to a culture-aware name compare, so the
    ''' sort is deterministic. Any other object type throws on the cast.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer _
       Implements IComparable.CompareTo
        Dim otherOrder As Integer = CType(obj, PropertyOrderPair)._order

        If otherOrder = _order Then
            Dim otherName As String = CType(obj, PropertyOrderPair)._name
            Return String.Compare(_name, otherName)
        ElseIf otherOrder > _order Then
            Return -1
        End If

        Return 1
    End Function
End Class
