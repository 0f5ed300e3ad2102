' Property attribute that holds one integer order value, fixed at construction and exposed
' read-only.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.Property)> _
Public Class PropertyOrderAttribute
	Inherits Attribute

	Private ReadOnly _order As Integer

	Public Sub New(order As Integer)
		_order = order
	End Sub

	Public ReadOnly Property Order() As Integer
		Get
			Return _order
		End Get
	End Property
End Class
