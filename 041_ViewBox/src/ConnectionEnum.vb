Imports System.ComponentModel

''' <summary>
''' Equal is zero, so an unset connection value reads as Equal.
''' </summary>
Public Enum ConnectionEnum
  ''' <summary>Iguals</summary>
  <Description("Enums_ConnectionEnum_Equal")> Equal = 0
  ''' <summary>Fill</summary>
  <Description("Enums_ConnectionEnum_Child")> Child = 1
  ''' <summary>Pare</summary>
  <Description("Enums_ConnectionEnum_Parent")> Parent = 2
  ' Names other ViewBox versions use for the same connections
  Parents = Parent
  Update = Parent
  Add = Child
  LeftToRight = Equal
  LeftDirected = Child
  RightDirected = Parent
  DirectClasses = Equal
  Source = Parent
  Subordinated = Child
  Amounting = Equal
End Enum
