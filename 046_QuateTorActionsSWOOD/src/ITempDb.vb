''' <summary>
''' Hands out an import object and executes one that is passed back.
''' </summary>
Public Interface ITempDb
    Function CreateImport() As ITempDbImport
    Sub ExecuteImport(import As ITempDbImport)

End Interface
