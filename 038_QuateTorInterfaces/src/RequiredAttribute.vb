''' <summary>
''' A marker attribute for properties; it carries no data or members of its own.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class RequiredAttribute
    Inherits Attribute


End Class
