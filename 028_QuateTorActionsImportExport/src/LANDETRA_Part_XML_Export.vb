' Exports parts from a metadata table into one XML file, using one of two document layouts chosen
' by Version. WriteXMLs clears the chosen document and calls WriteBOMXML once per entry of
' guidsToProcess. Each call appends one part built from that entry's metadata row. WriteXMLs then
' saves the document as big-endian UTF-16 and rethrows any save error. WriteBOMXML relies on
' metaDataNames, which WriteXMLs resets each run and fills from the first entry before the first
' part is written.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports QuateTor.Actions.Import_Export.LANDETRA_Part_XML_Import

<Interfaces.Action("{89A9BC99-359B-450B-913D-BF5FABBAC329}",
          Name:="LANDETRA_PART_XML_Export",
          Title:="LANDETRA_PART_XML_EXPORT_TITLE",
          Description:="LANDETRA_PART_XML_EXPORT_DESCRIPTION",
          Category:="Global_Category_XmlExport",
          Position:=3,
          AllowSubAction:=False,
          UseTimeout:=True)>
Public Class LANDETRA_Part_XML_Export
  Inherits XML_Export

  ''' <summary>
  ''' Backing field for Version, which selects the document field that WriteXMLs and WriteBOMXML
  ''' fill.
  ''' </summary>
  Private _Version As LANDETRA_Part_XML_Import.xmlVersion_e
  <Interfaces.CategoryOrder("Global_Category_Input", 2)>
  <DisplayName("LANDETRA_PART_FORMAT_VERSION_DISPLAYNAME")>
  <Description("LANDETRA_PART_FORMAT_VERSION_DESCRIPTION")>
  <DefaultValue(0)>
  <Interfaces.PropertyOrder(3)>
  Public Property Version As LANDETRA_Part_XML_Import.xmlVersion_e
    Get
      Return _Version
    End Get
    Set(value As LANDETRA_Part_XML_Import.xmlVersion_e)
      _Version = value
    End Set
  End Property

  ''' <summary>
  ''' These documents are reused across runs, so each run clears its part list first; otherwise
  ''' parts from an earlier run would be saved again.
  ''' </summary>
  Private ReadOnly xml As New LANDETRA_Part.xml
  Private ReadOnly parts As New LANDETRA_Part_V2.Parts

  Dim metaDataNames As List(Of String) = Nothing

  Friend Overrides Sub WriteXMLs(resultMetaDataEntriesToProcess As DataTable, guidsToProcess As Dictionary(Of String, XMLInfo))
    Dim iXMLCounter As Integer = 0
    Dim sNameXML As String
    ' The counter stays 0, so every run targets the same name pattern,
    ' folder\<_sGUID>_<_sDPSGUID>_0.xml, and overwrites any earlier file of that name.
    sNameXML = IO.Path.Combine(_sFolderPath, _sGUID & "_" & _sDPSGUID & "_" & iXMLCounter.ToString & ".xml")
    ' Cleared so the column list is taken again from this run's first entry rather than kept from
    ' a previous run.
    metaDataNames = Nothing

    ' If Version matches neither case, nothing is written, yet the log line below still reports
    ' the file name.
    Select Case Version
      Case xmlVersion_e.v1_Before2022
        xml.encoding = "utf-16"
        xml.version = 1.0
        xml.Part.Clear()
        For Each guidsToProcessEntry In guidsToProcess
          ' Column names come from the first entry of this run only and are read again on each
          ' run, so every part within a run must carry the same columns.
          If metaDataNames Is Nothing Then
            metaDataNames = TempDBInformation.GetTempDBAttributeNames(resultMetaDataEntriesToProcess, guidsToProcessEntry.Value.BOMEntries, True)           'Metadaten-Spaltennamen kopieren
          End If
          WriteBOMXML(resultMetaDataEntriesToProcess, guidsToProcessEntry.Value.DPSGUID)
        Next
        Dim ex1 As Exception = Nothing
        ' SaveToFile returns its failure in ex1 instead of throwing, so it is rethrown here to
        ' stop the run.
        xml.SaveToFile(sNameXML, System.Text.Encoding.BigEndianUnicode, ex1)
        If ex1 IsNot Nothing Then
          Throw ex1
        End If
      Case xmlVersion_e.v2_2022
        parts.Part.Clear()
        For Each guidsToProcessEntry In guidsToProcess
          If metaDataNames Is Nothing Then
            metaDataNames = TempDBInformation.GetTempDBAttributeNames(resultMetaDataEntriesToProcess, guidsToProcessEntry.Value.BOMEntries, True)           'Metadaten-Spaltennamen kopieren
          End If
          WriteBOMXML(resultMetaDataEntriesToProcess, guidsToProcessEntry.Value.DPSGUID)
        Next
        Dim ex As Exception = Nothing
        parts.SaveToFile(sNameXML, System.Text.Encoding.BigEndianUnicode, ex)
        If ex IsNot Nothing Then
          Throw ex
        End If
    End Select

    _context.Log(Interfaces.IRunContext.LogLevel.Debug, String.Format("XML gespeichert: {0}", sNameXML))
  End Sub

  Private Sub WriteBOMXML(resultMetaData As DataTable, DPSGUID As String)
    ' With a marker column configured, a part is exported only if its marker value converts to 1.
    ' For example, 1 exports the part. A 0, a missing value, non-numeric text or a non-convertible
    ' type skips the part silently.
    If _msExportMarker <> String.Empty Then
      Dim firstEntry As Object = GetValueMetaDataTable(resultMetaData, DPSGUID, _msExportMarker)
      If firstEntry Is Nothing Then
        Exit Sub
      End If
      Try
        If Convert.ToInt16(firstEntry) <> 1 Then
          Exit Sub
        End If
      Catch ex As FormatException 'Ungültiger Wert in der Spalte 'Exportmarker'
        Exit Sub
      Catch ex As InvalidCastException 'Spaltentyp für 'Exportmarker' muss numerisch sein
        Exit Sub
      End Try
    End If

    Dim part As DataRow
    'Einzelteil-Informationen herausfiltern
    part = resultMetaData.Select("DPSGUID = '" + DPSGUID.Replace("'", "''") + "'")(0)

    Select Case Version
      Case xmlVersion_e.v1_Before2022
        Dim part_v1 As New LANDETRA_Part.xmlPart
        'Metadaten kopieren
        For Each columnName In metaDataNames
          Dim partProperty As New LANDETRA_Part.xmlPartProperty
          partProperty.propertyIndex = columnName
          ' The target type comes from the Value property through GetTypeOfProperty. Each cell is
          ' converted to that type with Convert.ChangeType, and its string form is stored.
          Dim pi As Reflection.PropertyInfo = partProperty.GetType.GetProperty("Value")
          Dim t As Type = GetTypeOfProperty(pi)
          partProperty.Value = Convert.ChangeType(part(columnName), t).ToString
          part_v1.PartProperty.Add(partProperty)
        Next
        ' The part is only collected here, and it reaches disk when WriteXMLs saves after the
        ' loop.
        xml.Part.Add(part_v1)
      Case xmlVersion_e.v2_2022
        Dim part_v2 As New LANDETRA_Part_V2.PartsPart

        'Metadaten kopieren
        For Each columnName In metaDataNames
          Dim partProperty As New LANDETRA_Part_V2.PartsPartPartProperty
          partProperty.PropertyIndex = columnName
          ' Same conversion as in version 1, but the result goes into the version 2 part's
          ' Properties list.
          Dim pi As Reflection.PropertyInfo = partProperty.GetType.GetProperty("Value")
          Dim t As Type = GetTypeOfProperty(pi)
          partProperty.Value = Convert.ChangeType(part(columnName), t).ToString
          part_v2.Properties.Add(partProperty)
        Next

        parts.Part.Add(part_v2)
    End Select


  End Sub

End Class
