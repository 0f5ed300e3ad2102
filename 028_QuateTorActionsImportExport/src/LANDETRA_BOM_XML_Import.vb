' Reads a bill-of-materials XML file and flattens it into metadata rows and parent-child link rows
' for the import driven by XML_Import. FillDataTables builds a tree of rows: one root row for the
' main name, one row per external group under it, one row per part under its group, and one row
' per other property under its part. Every row carries the caller's task id in GUID and a newly
' generated id in DPSGUID. Each parent-child row joins a parent DPSGUID to a child DPSGUID. Values
' other than the ids are copied by FillAttributeValuesInRows, which writes only to columns the
' target tables already have.
Imports System.ComponentModel
Imports System.Xml.Schema
Imports QuateTor.Actions.Import_Export.LANDETRA_BOM
Imports QuateTor.Interfaces

<Action("{93A6488A-3194-4232-A5DB-850CAC04A956}", Name:="LANDETRA_BOM_XML_Import",
       Title:="LANDETRA_BOM_XML_IMPORT_TITLE",
       Description:="LANDETRA_BOM_XML_IMPORT_DESCRIPTION",
       Category:="Global_Category_XmlImport",
       Position:=5,
       AllowSubAction:=False,
       UseTimeout:=True)>
Public Class LANDETRA_BOM_XML_Import
    Inherits XML_Import

    ''' <summary>
    ''' This method fills the overridable datatables
    ''' </summary>
    Friend Overrides Sub FillDataTables(ByVal sFilePath As String, ByVal sGuid As String, ByRef metaDataTbl As DataTable, ByRef parentChildTbl As DataTable)
        ' If the loader returns Nothing, this becomes a localized error that names the file;
        ' exceptions thrown by the loader itself are left for Run to catch.
        Dim myBom As Bom = Bom.LoadFromFile(sFilePath, System.Text.Encoding.Unicode)
        If myBom Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR, sFilePath))
        End If

        ' Every group row uses the root's DPSGUID as its DPSGUIDParent; the root itself gets only
        ' a metadata row and no parent-child row.
        Dim sSolrotiaTaksIdMainname As String = System.Guid.NewGuid.ToString
        Dim metaDataRowMainName As DataRow = metaDataTbl.NewRow
        ' ExternalMainName is written only when the metadata table has that column, while GUID and
        ' DPSGUID are written unconditionally, so those two columns must exist in the metadata
        ' table.
        If metaDataTbl.Columns.Contains("ExternalMainName") Then metaDataRowMainName("ExternalMainName") = myBom.ExternalMainName.value
        metaDataRowMainName("GUID") = sGuid
        metaDataRowMainName("DPSGUID") = sSolrotiaTaksIdMainname
        metaDataTbl.Rows.Add(metaDataRowMainName)

        ' Add externalgroupname This is multiple
        Dim mainNameXml As BomExternalMainName = myBom.ExternalMainName
        For Each groupName As BomExternalMainNameExternalGroupName In mainNameXml.ExternalGroupName
            ' For each subgroup etc. Create new uids
            Dim sGroupGuid As String = System.Guid.NewGuid.ToString
            'Add external groupname to metadata
            Dim oGroupNameParentChildRow As DataRow = parentChildTbl.NewRow
            Dim oGroupNameMetaDataRow As DataRow = metaDataTbl.NewRow
            oGroupNameMetaDataRow("GUID") = sGuid
            oGroupNameMetaDataRow("DPSGUID") = sGroupGuid
            oGroupNameParentChildRow("GUID") = sGuid
            oGroupNameParentChildRow("DPSGUIDParent") = sSolrotiaTaksIdMainname
            oGroupNameParentChildRow("DPSGUIDChild") = sGroupGuid
            ' Add groupname gruopdrawingnumber etc
            FillAttributeValuesInRows(Of BomExternalMainNameExternalGroupName)(groupName, "ExternalGroupName", oGroupNameParentChildRow, oGroupNameMetaDataRow)
            ' With an empty node name, Group's named properties are merged into the same two rows
            ' as the group, so one metadata row describes both the group and its Group element.
            FillAttributeValuesInRows(Of BomExternalMainNameExternalGroupNameGroup)(groupName.Group, "", oGroupNameParentChildRow, oGroupNameMetaDataRow)
            ' Add new data rows to datatables.
            metaDataTbl.Rows.Add(oGroupNameMetaDataRow)
            parentChildTbl.Rows.Add(oGroupNameParentChildRow)
            ' Iterate for each partnodes
            For Each part As BomExternalMainNameExternalGroupNamePart In groupName.Part
                ' Create new guids again
                Dim sPartGuid As String = System.Guid.NewGuid.ToString
                Dim metaDataRow As DataRow = metaDataTbl.NewRow
                Dim parentChildRow As DataRow = parentChildTbl.NewRow
                metaDataRow("GUID") = sGuid
                metaDataRow("DPSGUID") = sPartGuid
                parentChildRow("GUID") = sGuid
                ' Parts hang under their group's DPSGUID, which gives three levels below the root:
                ' group, part and property.
                parentChildRow("DPSGUIDParent") = sGroupGuid
                parentChildRow("DPSGUIDChild") = sPartGuid
                FillAttributeValuesInRows(Of BomExternalMainNameExternalGroupNamePart)(part, "", parentChildRow, metaDataRow)
                metaDataTbl.Rows.Add(metaDataRow)
                parentChildTbl.Rows.Add(parentChildRow)
                For Each [property] As BomExternalMainNameExternalGroupNamePartProperty In part.OtherProperties
                    Dim sPropertyGuid As String = System.Guid.NewGuid.ToString
                    ' The part's row variables are reused for the property rows; this works
                    ' because the part rows were already added to their tables above.
                    metaDataRow = metaDataTbl.NewRow
                    parentChildRow = parentChildTbl.NewRow
                    metaDataRow("GUID") = sGuid
                    metaDataRow("DPSGUID") = sPropertyGuid
                    parentChildRow("GUID") = sGuid
                    parentChildRow("DPSGUIDParent") = sPartGuid
                    parentChildRow("DPSGUIDChild") = sPropertyGuid
                    FillAttributeValuesInRows(Of BomExternalMainNameExternalGroupNamePartProperty)([property], "", parentChildRow, metaDataRow)
                    metaDataTbl.Rows.Add(metaDataRow)
                    parentChildTbl.Rows.Add(parentChildRow)
                Next
            Next
        Next
    End Sub
End Class
