' An attribute holding a string list plus Editable and ShowVariable flags, all fixed by the
' constructor.
Imports System.Collections.Generic

<AttributeUsage(AttributeTargets.All)>
Public Class ListAttribute
    Inherits Attribute

    Private _editable As Boolean
    Private _showVariable As Boolean
    Private _list As List(Of String)

    Public ReadOnly Property Editable As Boolean
        Get
            Return _editable
        End Get
    End Property
    Public ReadOnly Property ShowVariable As Boolean
        Get
            Return _showVariable
        End Get
    End Property

    Public ReadOnly Property Values As List(Of String)
        Get
            Return _list
        End Get
    End Property

    Public Sub New(ByVal editable As Boolean, ByVal showVariable As Boolean, ByVal ParamArray values As String())

        _editable = editable
        _showVariable = showVariable
        ' ToList copies the ParamArray into a new list; with no values passed it is empty. Values
        ' returns this same list, so changes made through it alter the attribute's contents.
        _list = values.ToList

    End Sub

End Class
