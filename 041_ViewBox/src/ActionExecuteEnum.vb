''' <summary>
''' Values are distinct powers of two, so actions can be combined with Or.
''' </summary>
Public Enum ActionExecuteEnum

  RefreshClassArea = 1
  RefreshLinkArea = 2
  CloseViewBox = 4
  [Error] = 32768

End Enum
