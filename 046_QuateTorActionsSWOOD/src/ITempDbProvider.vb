''' <summary>
''' Returns a temporary database chosen by the given parameter object.
''' </summary>
Public Interface ITempDbProvider
    Function GetTempDb(parameter As TempDbParameter) As ITempDb
End Interface
