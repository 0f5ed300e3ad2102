''' <summary>
''' Property marker with an optional value, which is Nothing when the parameterless constructor is
''' used.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class RequiredAttribute
	Inherits Attribute
	Public ReadOnly Value As Object

	Public Sub New()
		Value = Nothing
	End Sub

	Public Sub New(ByVal value As Object)
		Me.Value = value
	End Sub
End Class
