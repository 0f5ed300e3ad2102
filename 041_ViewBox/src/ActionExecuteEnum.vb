''' <summary>
''' Values are distinct powers of two, so actions can be combined with Or.
''' </summary>
Public Enum ActionExecuteEnum

  RefreshClassArea = 1
  RefreshLinkArea = 2
  CloseViewBox = 4
  [Error] = 32768
  ' Names other ViewBox versions use for the same flags
  None = 0
  CreateClassArea = RefreshClassArea
  CreateLinkArea = RefreshLinkArea
  ErrorRunning = [Error]
  CloseWindow = CloseViewBox
  ExecuteOnMaster = RefreshClassArea
  ExecuteOnConnected = RefreshLinkArea
  Reload = RefreshLinkArea
  FillLoad = RefreshClassArea

End Enum
