' Imports a parts XML file in one of two layouts into flat metadata rows, one per part, and writes
' no parent-child rows. The layout is chosen by first trying the older classes; if that load
' throws InvalidOperationException, the newer classes are used instead. In both layouts each part
' property is written to the metadata column named after its property index, and indices with no
' matching column are dropped.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{B8D446B5-D753-439E-AE8D-634FCF2503DB}", Name:="LANDETRA_PART_XML_IMPORT",
       Title:="LANDETRA_PART_XML_IMPORT_TITLE",
       Description:="LANDETRA_PART_XML_IMPORT_DESCRIPTION",
       Category:="Global_Category_XmlImport",
       Position:=4,
       AllowSubAction:=False,
       UseTimeout:=True)>
Public Class LANDETRA_Part_XML_Import
    Inherits XML_Import

    ''' <summary>
    ''' Labels for the two supported file layouts; the Description attributes hold resource keys.
    ''' </summary>
    Public Enum xmlVersion_e
        <Description("LANDETRA_PART_XML_VERSION_Enum_v1_before2022")> v1_Before2022
        <Description("LANDETRA_PART_XML_VERSION_Enum_2_2022")> v2_2022
    End Enum
    Friend Overrides Sub FillDataTables(ByVal sFilePath As String, ByVal sGuid As String, ByRef metaDataTbl As System.Data.DataTable, ByRef parentChildTbl As System.Data.DataTable)
        Dim defXmlVersion As xmlVersion_e = xmlVersion_e.v1_Before2022
        ' Find out the xml version by interate and use catch exceptions.
        Dim landetraPartObsolete As LANDETRA_Part.xml = Nothing
        ' Only InvalidOperationException switches to the newer layout; any other exception from
        ' this load leaves the method and reaches Run.
        Try
            landetraPartObsolete = LANDETRA_Part.xml.LoadFromFile(sFilePath, System.Text.Encoding.Unicode)
        Catch ex As InvalidOperationException
            defXmlVersion = xmlVersion_e.v2_2022
        End Try
        ' Because this version is changed
        Select Case defXmlVersion
            Case xmlVersion_e.v1_Before2022
                ' Reached when the older load neither threw nor returned a document.
                If landetraPartObsolete Is Nothing Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR, sFilePath))
                End If
                For Each part As LANDETRA_Part.xmlPart In landetraPartObsolete.Part
                    Dim sTempSolrotiaTaskId As String = System.Guid.NewGuid.ToString
                    Dim metaDataRow As System.Data.DataRow = metaDataTbl.NewRow
                    metaDataRow("GUID") = sGuid
                    ' Each part gets a fresh DPSGUID, while GUID stays the caller's task id, so
                    ' all parts from one file share the same GUID.
                    metaDataRow("DPSGUID") = System.Guid.NewGuid.ToString
                    For Each partProperty As LANDETRA_Part.xmlPartProperty In part.PartProperty
                        ' The lookup uses the index's string form as a column name; a property
                        ' whose index matches no metadata column is ignored rather than raising an
                        ' error.
                        If metaDataTbl.Columns.Contains(partProperty.propertyIndex.ToString) Then
                            metaDataRow(partProperty.propertyIndex.ToString) = partProperty.Value
                        End If
                    Next
                    metaDataTbl.Rows.Add(metaDataRow)
                Next
            Case xmlVersion_e.v2_2022
                ' The newer layout has no fallback, so a file that fits neither layout ends either
                ' in an exception from this load or in the Nothing check below.
                Dim landetraPartNew As LANDETRA_Part_V2.Parts = LANDETRA_Part_V2.Parts.LoadFromFile(sFilePath, System.Text.Encoding.Unicode)
                If landetraPartNew Is Nothing Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.LANDETRA_BOM_XML_IMPORT_IMPORT_ERROR, sFilePath))
                End If
                For Each part As LANDETRA_Part_V2.PartsPart In landetraPartNew.Part
                    Dim sTempSolrotiaTaskId As String = System.Guid.NewGuid.ToString
                    Dim metaDataRow As System.Data.DataRow = metaDataTbl.NewRow
                    metaDataRow("GUID") = sGuid
                    metaDataRow("DPSGUID") = System.Guid.NewGuid.ToString
                    For Each partProperty As LANDETRA_Part_V2.PartsPartPartProperty In part.Properties
                        If metaDataTbl.Columns.Contains(partProperty.PropertyIndex.ToString) Then
                            metaDataRow(partProperty.PropertyIndex.ToString) = partProperty.Value
                        End If
                    Next
                    metaDataTbl.Rows.Add(metaDataRow)
                Next
        End Select
    End Sub
End Class
