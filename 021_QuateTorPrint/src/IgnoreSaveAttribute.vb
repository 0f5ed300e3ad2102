''' <summary>
''' Data-less property marker, used here on object references whose Guid-string counterparts stay
''' unmarked.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class IgnoreSaveAttribute
	Inherits Attribute
End Class
