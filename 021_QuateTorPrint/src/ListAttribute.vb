''' <summary>
''' Attribute for any target that holds a list of string values and an editable flag. The
''' constructor copies the array into a new list, and a Nothing array throws.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class ListAttribute
	Inherits Attribute

	Private ReadOnly _list As List(Of String)
	Private ReadOnly _editable As Boolean

	Public Sub New(editable As Boolean, values As String())
		_editable = editable
		_list = values.ToList()
	End Sub

	Public ReadOnly Property Editable() As Boolean
		Get
			Return _editable
		End Get
	End Property

	Public ReadOnly Property Values() As List(Of String)
		Get
			Return _list
		End Get
	End Property
End Class
