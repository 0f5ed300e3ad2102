' Pairs an Action with the groups allowed to run it and decides from the global group and user
' lists whether a named user may execute it.
Imports System.ComponentModel

Public Class ActionItem

    Private ReadOnly _groups As New List(Of Group)
    Private ReadOnly _action As Action

    Public Sub New(action As Action)
        _action = action
    End Sub

    <Browsable(False)>
    Public ReadOnly Property Groups() As List(Of Group)
        Get
            Return _groups
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Action() As Action
        Get
            Return _action
        End Get
    End Property

    Public ReadOnly Property Guid As String
        Get
            Return _action.Guid
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _action.Name
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _action.Description
        End Get
    End Property

    ''' <summary>
    ''' With no groups defined anywhere, everyone may run it; otherwise the user must exist and
    ''' share a group with this item. Example: user in {A}, item groups {B, A} gives True; item
    ''' groups empty gives False.
    ''' </summary>
    Public Function CanExecute(userName As String) As Boolean

        'wenn keine Gruppen existieren, dann immer execute = true
        If GroupList.List.Count = 0 Then Return True

        Dim user = UserList.GetUserByName(userName)
        If user Is Nothing Then Return False

        If Groups.Count > 0 Then

            'Der user muss nur in einer Gruppe drin sein
            If Groups.Any(Function(grp As Group) user.Groups.Contains(grp)) Then
                Return True
            End If

        End If

        Return False

    End Function

End Class
