' Declares two option enums: one picks which level of a structure to take, the other which version
' to use.
Imports QuateTor.JobList.Lib
Imports EPDM.Interop.epdm
Public Enum EPDMstructure
  OnlySelected
  OnlyTopLevel
  AllLevel
  UsedIn
End Enum

Public Enum EPDMVersion
  AsBuilt
  LastVersion
End Enum
