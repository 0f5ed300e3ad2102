' Orders property-grid categories by padding each category name with leading tab characters. A
' higher position gets fewer tabs, and a tab sorts before printable characters in ordinal
' comparison.
Imports System.ComponentModel

Namespace Interfaces
Public Class CategoryOrderAttribute
    Inherits CategoryAttribute
    Private Const NonPrintableChar As Char = Chr(9)
    Private Const CTotalCategories As Integer = 10
    Sub New(category As String, categoryPos As CategoryPosition)
        ' Adds 10 minus the position in tabs: Position_01 gets nine and Position_10 none.
        MyBase.new(category.PadLeft(category.Length + (CTotalCategories - categoryPos), NonPrintableChar))
    End Sub

    Enum CategoryPosition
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
End Class
End Namespace
