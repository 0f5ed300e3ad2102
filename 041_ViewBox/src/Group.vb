' Describes a group by identifier, name and description, and produces shallow copies of itself for
' editing.
Imports System.ComponentModel

Public Class Group
	Implements IViewBox

	Public Property Guid As String = "" Implements IViewBox.Guid
	Public Property Description As String = "" Implements IViewBox.Description
	Public Property Name As String = "" Implements IViewBox.Name

    <Browsable(False)>
    <IgnoreSaveAttribute>
    Public ReadOnly Property Users As List(Of User)
        Get
            ' Recomputed on every read: the users whose Groups collection contains this instance.
            Return (From u In UserList.List Where u.Groups.Contains(Me)).ToList
        End Get
    End Property

	Function Clone() As IViewBox Implements IViewBox.Clone
		Return CType(Me.MemberwiseClone(), IViewBox)
	End Function

End Class
