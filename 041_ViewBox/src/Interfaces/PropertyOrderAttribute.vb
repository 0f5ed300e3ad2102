' Marks a property with an integer order value, fixed at construction and read back through Order.
Namespace Interfaces
<AttributeUsage(AttributeTargets.Property)>
Public Class PropertyOrderAttribute
    Inherits Attribute
    Sub New(order As Integer)
        _order = order
    End Sub
    Private ReadOnly _order As Integer
    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property
End Class
End Namespace
