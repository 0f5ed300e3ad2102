''' <summary>
''' Holds a display text, a Long value and a Boolean flag for one entry; clsTransition keeps lists
''' of these.
''' </summary>
Public Class clsComboBoxMapping
    Public Property Displaymember() As String
    Public Property ValueMember() As Long
    Public Property Flag() As Boolean

End Class
