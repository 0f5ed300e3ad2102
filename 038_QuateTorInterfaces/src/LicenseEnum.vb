Public Enum LicenseEnum
    ''' <summary>
    ''' None is 0 and is also the value of an unset LicenseEnum field.
    ''' </summary>
    None = 0
    SingleComputer = 1
    Domain = 2
    ' Names of other versions of this contract
    LicenseUnknown = None
    Normal = SingleComputer
    LicenseOrServerAndMachine = Domain
    Vip = Domain
End Enum
