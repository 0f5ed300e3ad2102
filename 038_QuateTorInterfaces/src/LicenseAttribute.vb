' An assembly-level attribute, allowed once per assembly, that holds one LicenseEnum value fixed
' by its constructor.
Imports System.Reflection

<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=False, Inherited:=False)>
Public NotInheritable Class LicenseAttribute
    Inherits Attribute

    Public ReadOnly License As LicenseEnum

    Public Sub New(ByVal license As LicenseEnum)

        Me.License = license

    End Sub

End Class
