Public Interface ITempDbRow
    ReadOnly Property Id As String

End Interface

''' <summary>
''' Links a metadata row to the metadata row of its parent.
''' </summary>
Public Interface IParentChildRow
    Inherits ITempDbRow
    ReadOnly Property MetaData As IMetaDataRow
    ReadOnly Property Parent As IMetaDataRow
End Interface
