' One import under an Id. The import creates its rows, child rows are created from their parent
' metadata row, and each row must then be added with the matching Add method.
Imports System.Collections.Generic

Public Interface ITempDbImport
    ReadOnly Property Id As String

    ReadOnly Property MetaDataPropertyNames As ICollection(Of String)
    ReadOnly Property ParentChildPropertyNames As ICollection(Of String)

    Function CreateMetaDataRow() As IMetaDataRow
    Sub AddMetaDataRow(row As IMetaDataRow)

    Function CreateChildRow(parent As IMetaDataRow) As IParentChildRow
    Sub AddParentChildRow(row As IParentChildRow)

End Interface
