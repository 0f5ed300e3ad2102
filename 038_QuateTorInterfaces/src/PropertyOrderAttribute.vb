' A property attribute storing one integer order. It is set only by the constructor and read
' through Order.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.Property)>
Public Class PropertyOrderAttribute
    Inherits Attribute

    Private ReadOnly _order As Integer

    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property

    Public Sub New(ByVal order As Integer)
        _order = order
    End Sub

End Class
