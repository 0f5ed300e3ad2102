''' <summary>
''' Only one per class and not passed to subclasses; Guid is the only value the constructor
''' requires, and the other fields are set as named arguments.
''' </summary>
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=False, Inherited:=False)>
Public NotInheritable Class ActionAttribute
    Inherits Attribute
    Public [Guid] As String

    Public Name As String
    Public Title As String
    Public [Description] As String
    Public Category As String
    Public Position As Integer

    Public AllowSubAction As Boolean = False
    Public UseTimeout As Boolean = False

    Public Sub New(ByVal [Guid] As String)

        Me.Guid = [Guid]

    End Sub

End Class
