Imports System.ComponentModel

Public Class CategoryOrderAttribute
    Inherits CategoryAttribute

    Public Enum CategoryPosition
        Position_01 = 1
        Position_02 = 2
        Position_03 = 3
        Position_04 = 4
        Position_05 = 5
        Position_06 = 6
        Position_07 = 7
        Position_08 = 8
        Position_09 = 9
        Position_10 = 10
    End Enum

    Private Const NonPrintableChar As Char = ChrW(9)
    Private Const CTotalCategories As Integer = 10

    Public Sub New(ByVal category As String, ByVal categoryPos As CategoryPosition)

        ' Adds one tab (ChrW(9)) per step below 10 so that lower positions sort first, because a
        ' tab sorts before printable characters. Example: Position_01 gives nine tabs, Position_10
        ' gives none. A null category throws.
        MyBase.New(category.PadLeft(category.Length + (CTotalCategories - CInt(categoryPos)), NonPrintableChar))

    End Sub

End Class
