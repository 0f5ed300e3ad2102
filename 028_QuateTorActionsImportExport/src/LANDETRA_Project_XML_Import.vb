' Imports one project XML file as a single MetaData row under the given task GUID. Its
' FillDataTables override of XML_Import loads the file as Unicode and throws if loading yields
' nothing. Each property whose UserPropName matches a MetaData column is copied into that column.
Imports QuateTor.Interfaces
Imports SpreadsheetGear
Imports System.Xml

''' <summary>
''' <list type="bullet">
''' <item>BOM-XML-Import</item>
''' </list>
''' </summary>
<Action("{29F43A88-B530-43DC-931A-901F1DD16672}",
    Name:="LANDETRA_PROJECT_XML_IMPORT",
    Title:="LANDETRA_PROJECT_XML_IMPORT_TITLE",
    Description:="LANDETRA_PROJECT_XML_IMPORT_DESCRIPTION",
    Category:="Global_Category_XmlImport",
    Position:=3,
    AllowSubAction:=False,
    UseTimeout:=True)>
Public Class LANDETRA_Project_XML_Import

  Inherits XML_Import

  ''' <summary>
  ''' parentChildTbl is left untouched; no ParentChild row is written.
  ''' </summary>
  Friend Overrides Sub FillDataTables(sFilePath As String, sGuid As String, ByRef metaDataTbl As DataTable, ByRef parentChildTbl As DataTable)
    Dim landetraMetadata As LANDETRA_Project.METADATA = LANDETRA_Project.METADATA.LoadFromFile(sFilePath, System.Text.Encoding.Unicode)

    If (landetraMetadata Is Nothing) Then
      Throw New ApplicationException(String.Format(My.Resources.[Language].LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR, sFilePath))
    End If

    Dim metaDataRow As DataRow = metaDataTbl.NewRow()
    metaDataRow("GUID") = sGuid
    metaDataRow("DPSGUID") = System.Guid.NewGuid.ToString

    For Each landetraProperty As LANDETRA_Project.METADATAProperty In landetraMetadata.PropertiesCollection
      ' Properties without a matching column are skipped silently, and a later property with the
      ' same name overwrites an earlier value.
      If (metaDataTbl.Columns.Contains(landetraProperty.UserPropName)) Then
        metaDataRow(landetraProperty.UserPropName.ToString()) = landetraProperty.Value
      End If
    Next

    metaDataTbl.Rows.Add(metaDataRow)

  End Sub

End Class
