''' <summary>
''' Marker attribute for properties; it holds no data, so only its presence counts.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class HideInPropertyGridAttribute
	Inherits Attribute

	Public Sub New()
	End Sub

End Class
