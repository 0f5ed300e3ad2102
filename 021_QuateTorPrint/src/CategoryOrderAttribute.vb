' Builds a category attribute whose name is prefixed with tab characters, more for lower
' positions, so that ordinal ordering of category names follows the given position.
Imports System.ComponentModel

Public Class CategoryOrderAttribute
	Inherits CategoryAttribute

	Private Const NonPrintableChar As Char = ChrW(9)
	Private Const CTotalCategories As Integer = 10

	' Enumeration for the order value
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

	' Class constructor
	Public Sub New(category As String, categoryPos As CategoryPosition)
		' For example, "Print" with Position_03 pads to length 5+7, giving seven leading tabs,
		' while Position_10 adds none.
		MyBase.New(category.PadLeft((category.Length + (CTotalCategories - (categoryPos))), NonPrintableChar))
	End Sub
End Class
