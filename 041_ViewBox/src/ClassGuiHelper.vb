' Exposes the double-click action of a [Class] as an editable action name for one area. The area
' chosen at construction decides whether DoubleclickActionClassArea or DoubleclickActionLinkArea
' is read and written; names are turned into Action objects through ActionList.GetActionByName.
Imports System.ComponentModel

Public Class ClassGuiHelper

    Private ReadOnly _cls As [Class]
    Private ReadOnly _area As AreaEnum

    Public Sub New(ByRef [class] As [Class], area As AreaEnum)
        _cls = [class]
        _area = area
    End Sub

    Public Enum AreaEnum
        ClassArea = 1
        LinkArea = 2
    End Enum

    <Category("Global_Category_Actions"),
    DisplayName("ConnectedClass_DoubleclickAction_DisplayName"),
    Description("ConnectedClass_DoubleclickAction_Description"),
    ListActions(),
    IgnoreSave()>
    Public Property DoubleclickActionName As String
        Get

            ' A missing class or an area outside the two enum values reads as an empty name.
            If _cls Is Nothing Then Return ""

            Dim action As Action = Nothing
            Select Case _area

                Case AreaEnum.ClassArea
                    action = _cls.DoubleclickActionClassArea

                Case AreaEnum.LinkArea
                    action = _cls.DoubleclickActionLinkArea

            End Select

            If action Is Nothing Then
                Return ""
            Else
                Return action.Name
            End If

        End Get
        Set(value As String)

            'Action über Namen holen
            Dim action As Action = Nothing
            ' An empty or unknown name assigns Nothing, which clears the double-click action for
            ' this area.
            If Not String.IsNullOrEmpty(value) Then
                action = ActionList.GetActionByName(value)
            End If

            Select Case _area
                Case AreaEnum.ClassArea
                    _cls.DoubleclickActionClassArea = action

                Case AreaEnum.LinkArea
                    _cls.DoubleclickActionLinkArea = action

            End Select

        End Set
    End Property

End Class
