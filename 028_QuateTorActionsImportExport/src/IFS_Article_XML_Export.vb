' Writes one XML file per item in a dictionary, filling each file from the item's row in a
' metadata table. WriteXMLs works out the column names once, from the first entry, and reuses them
' for every item. For each item it calls WriteArticleXml, which can skip the item through an
' optional export marker. Otherwise WriteArticleXml copies plain columns into ITEM, groups BOM_
' columns by position into COMPONENT elements, and writes TCL_ columns as NAME/VALUE pairs. The
' file counter only moves forward when a file was actually written.
Imports System.IO
Imports System.Xml
Imports QuateTor.Interfaces

<ActionAttribute("{0B40A572-00FB-4D6E-BF75-6C48A6EA3F0D}", Name := "IFS_Article_XML_Export", Title := "IFS_Article_XML_EXPORT_TITLE", Description := "IFS_Article_XML_EXPORT_DESCRIPTION", Category := "Global_Category_XmlExport", Position := 4, AllowSubAction := False, UseTimeout := True)> _
Public Class IFS_Article_XML_Export
	Inherits XML_Export
	Public Sub New()
	End Sub

	Friend Overrides Sub WriteXMLs(resultMetaDataEntriesToProcess As DataTable, guidsToProcess As Dictionary(Of String, XMLInfo))
		Dim tclAttributesColumnNames As List(Of String) = Nothing

		Dim i As Integer = 0
		For Each kvp As KeyValuePair(Of String, XMLInfo) In guidsToProcess
			' The column list comes from the first entry's BOMEntries and is reused for all later
			' entries, so every item is expected to share the same columns.
			If tclAttributesColumnNames Is Nothing Then
				tclAttributesColumnNames = TempDBInformation.GetTempDBAttributeNames(resultMetaDataEntriesToProcess, kvp.Value.BOMEntries, True)
			End If


			' The base name comes from the base-class fields _sGUID and _sDPSGUID, not from the
			' dictionary entry, so the trailing index is what tells the files apart.
			Dim filePath As String = Path.Combine(_sFolderPath, _sGUID & "_" & _sDPSGUID & "_" & i.ToString & ".xml")
			' The index only advances when a file was saved, so a skipped item's number goes to
			' the next written file. If items 0 and 2 are written and item 1 is skipped, the files
			' are _0 and _1.
			If WriteArticleXml(filePath, resultMetaDataEntriesToProcess, kvp.Value.DPSGUID, tclAttributesColumnNames) Then
				i += 1
			End If
		Next kvp
	End Sub

	Private Function WriteArticleXml(filePath As String, resultMetaData As DataTable, dpsGuid As String, metaDataNames As List(Of String)) As Boolean
		' With a marker column configured, the file is written only when its value converts to the
		' integer 1. A missing value, text that won't convert, or any other number returns False.
		If Not _msExportMarker = String.Empty Then
			Dim exportMarker As Object = GetValueMetaDataTable(resultMetaData, dpsGuid, _msExportMarker)
			If exportMarker Is Nothing Then Return False
			Try
				'Export muss durchgeführt werden
				If Not Convert.ToInt16(exportMarker) = 1 Then Return False
			Catch ex As FormatException
				Return False
			Catch ex As InvalidCastException
				Return False
			End Try
		End If

		Dim xmlDocument As New XmlDocument()
		Dim xmlDeclaration As XmlDeclaration = xmlDocument.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
		' The document has no root yet, so the declaration is inserted as its first node, ahead of
		' the root appended next.
		xmlDocument.InsertBefore(xmlDeclaration, xmlDocument.DocumentElement)
		Dim rootNode As XmlElement = xmlDocument.CreateElement("P2I_ITEM")
		xmlDocument.AppendChild(rootNode)
		Dim itemsNode As XmlElement = xmlDocument.CreateElement("ITEMS")
		rootNode.AppendChild(itemsNode)
		Dim itemNode As XmlElement = xmlDocument.CreateElement("ITEM")
		itemsNode.AppendChild(itemNode)

		' Single quotes in the GUID are doubled so the value stays a valid DataTable filter
		' literal.
		Dim currentArticleRow As DataRow = resultMetaData.Select("DPSGUID='" & If(dpsGuid, String.Empty).Replace("'", "''") & "'").FirstOrDefault

		' Alle Metadaten, die keinen Bezug zur Stückliste oder den TCL-Werten haben, werden direkt in den Artikel übernommen.

		For Each metaDataName As String In metaDataNames.Where(Function(mdn) Not (New List(Of String) From {"GUID", "DPSGUID"}.Contains(mdn) OrElse mdn.StartsWith("BOM_", StringComparison.OrdinalIgnoreCase) OrElse mdn.StartsWith("TCL_", StringComparison.OrdinalIgnoreCase)))
			Dim metaDataElement = xmlDocument.CreateElement(metaDataName)
			' A DBNull or empty value still produces its element, just with no text.
			If Not IsDBNull(currentArticleRow(metaDataName)) AndAlso currentArticleRow(metaDataName).ToString.Length > 0 Then
				metaDataElement.InnerText = CType(Convert.ChangeType(currentArticleRow(metaDataName), GetType(String)), String)
			End If
			itemNode.AppendChild(metaDataElement)
		Next

		If metaDataNames.Where(Function(mdn) mdn.StartsWith("BOM_", StringComparison.OrdinalIgnoreCase)).Count > 0 Then
			Dim componentsNode As XmlElement = xmlDocument.CreateElement("COMPONENTS")
			itemNode.AppendChild(componentsNode)

			' Im ersten Schritt werden alle Positionen zusammengetragen und dann anschließend ausgegeben, um sicherzustellen, dass immer alle vorhandenen Positionen ausgegeben werden.
			' Das verursacht einen gewissen Overhead.

			Dim positions As New Dictionary(Of String, XmlElement)
			' BOM_

			For Each metaDataName As String In metaDataNames.Where(Function(mdn) mdn.StartsWith("BOM_", StringComparison.OrdinalIgnoreCase))
				' Name der Position ermitten. Bei BOM_1_KomponentenNummer ist das 1.
				Dim parts() As String = Split(metaDataName, "_")
				' For a column such as BOM_1_KomponentenNummer, the position key is "1".
				Dim positionName As String = parts(1).Trim

				Dim componentNode As XmlElement = Nothing

				If positions.Keys.Contains(positionName) Then
					componentNode = positions(positionName)
				Else
					componentNode = xmlDocument.CreateElement("COMPONENT")
					positions.Add(positionName, componentNode)
				End If

				' The position segment is dropped, so BOM_2_A_B becomes BOM_A_B inside its
				' COMPONENT.
				Dim newName As String = "BOM_" & Join(parts.Skip(2).ToArray, "_")

				Dim metaDataElement = xmlDocument.CreateElement(newName)
				If Not IsDBNull(currentArticleRow(metaDataName)) AndAlso currentArticleRow(metaDataName).ToString.Length > 0 Then
					metaDataElement.InnerText = CType(Convert.ChangeType(currentArticleRow(metaDataName), GetType(String)), String)
					If Not String.IsNullOrEmpty(metaDataElement.InnerText) Then
						' This temporary attribute marks positions that have at least one
						' non-empty value.
						componentNode.SetAttribute("HasValues", "1")
					End If
				End If
				componentNode.AppendChild(metaDataElement)
			Next

			' Val sorts the keys numerically, so "10" comes after "2"; a non-numeric key evaluates
			' to 0 and sorts first.
			For Each positionName As String In positions.Keys.OrderBy(Function(k) Val(k))
				Dim componentNode As XmlElement = positions(positionName)

				' Positions with only empty values are never appended. The marker is removed
				' before output so it doesn't appear in the file.
				If componentNode.HasAttribute("HasValues") Then
					componentNode.RemoveAttribute("HasValues")
					componentsNode.AppendChild(componentNode)
				End If
			Next
		End If

		If metaDataNames.Where(Function(mdn) mdn.StartsWith("TCL_", StringComparison.OrdinalIgnoreCase)).Count > 0 Then
			Dim attributesNode As XmlElement = xmlDocument.CreateElement("TCL_ATTRIBUTES")
			itemNode.AppendChild(attributesNode)

			For Each metaDataName As String In metaDataNames.Where(Function(mdn) mdn.StartsWith("TCL_", StringComparison.OrdinalIgnoreCase))
				Dim attributeNode As XmlElement = xmlDocument.CreateElement("TCL_ATTRIBUTE")
				attributesNode.AppendChild(attributeNode)

				Dim nameNode As XmlElement = xmlDocument.CreateElement("NAME")
				Dim valueNode As XmlElement = xmlDocument.CreateElement("VALUE")

				' NAME keeps the full column name, TCL_ prefix included.
				nameNode.InnerText = metaDataName
				If Not IsDBNull(currentArticleRow(metaDataName)) AndAlso currentArticleRow(metaDataName).ToString.Length > 0 Then
					valueNode.InnerText = CType(Convert.ChangeType(currentArticleRow(metaDataName), GetType(String)), String)
				End If

				attributeNode.AppendChild(nameNode)
				attributeNode.AppendChild(valueNode)
			Next
		End If

		' Datei speicheren
		xmlDocument.Save(filePath)
		' Returning True after the save is what tells WriteXMLs to advance its file index.
		_context.Log(IRunContext.LogLevel.info, String.Format("XML gespeichert: {0}", filePath))

		Return True
	End Function

End Class
