Imports System.ComponentModel

''' <summary>A property XmlUtils leaves out of the saved configuration.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class IgnoreSaveAttribute
    Inherits Attribute
End Class

''' <summary>The values a property may take; XmlUtils saves the chosen one's position as Index.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class ListAttribute
    Inherits Attribute

    Public Sub New(ParamArray values As String())
        Me.Values = values.ToList()
    End Sub

    Public ReadOnly Property Values As List(Of String)
End Class
