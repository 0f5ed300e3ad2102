' Orders categories by prepending leading tab characters to the category text before it reaches
' CategoryAttribute. The tab count is ten minus the position, so lower positions get more tabs and
' come first in an ordinal sort of category names, since a tab sorts before printable characters.
' The tabs do not print.
Imports System.ComponentModel

Public Class CategoryOrderAttribute
    Inherits CategoryAttribute

    ''' <summary>
    ''' There are ten distinct values; every other member is an alias for one of them, so different
    ''' names can produce the same padding.
    ''' </summary>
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
        ' Names of other versions of this contract, each an alias of the position it means
        First = Position_01
        One = Position_01
        Top = Position_01
        Start = Position_01
        Input = Position_01
        Source = Position_01
        Datasource = Position_01
        DatasourceFirst = Position_01
        Setup = Position_01
        Global_Category_Input = Position_01
        Global_Category_Datasource = Position_01
        Before_1 = Position_01
        Item1 = Position_01
        Position01 = Position_01
        Position1 = Position_01
        Subcategory1 = Position_01
        Second = Position_02
        Two = Position_02
        SQL = Position_02
        MetaData = Position_02
        Subcategory = Position_02
        Target = Position_02
        Before_2 = Position_02
        Item2 = Position_02
        Position02 = Position_02
        Subcategory2 = Position_02
        Third = Position_03
        Three = Position_03
        Options = Position_03
        optionbox = Position_03
        defaultbox = Position_03
        Middle = Position_03
        Before_3 = Position_03
        Item3 = Position_03
        Position03 = Position_03
        Position3 = Position_03
        Fourth = Position_04
        Output = Position_04
        MainOutput = Position_04
        FileOutput = Position_04
        Before_4 = Position_04
        Fifth = Position_05
        Before_5 = Position_05
        Last = Position_10
        Bottom = Position_10
        Final = Position_10
        After = Position_10
    End Enum

    ''' <summary>
    ''' This is a tab character.
    ''' </summary>
    Private Const NonPrintableChar As Char = ChrW(9)
    ''' <summary>
    ''' Position_10 gets no padding and Position_01 gets the most.
    ''' </summary>
    Private Const CTotalCategories As Integer = 10

    Public Sub New(ByVal category As String, ByVal categoryPos As CategoryPosition)

        ' Example: "Output" with Position_04 gets 10-4=6 tabs, so the padded length is 6+6=12.
        ' "Input" with Position_01 gets 9 tabs and sorts ahead of it. The category must not be
        ' Nothing, because its Length is read.
        MyBase.New(category.PadLeft(category.Length + (CTotalCategories - CInt(categoryPos)), NonPrintableChar))

    End Sub

End Class
