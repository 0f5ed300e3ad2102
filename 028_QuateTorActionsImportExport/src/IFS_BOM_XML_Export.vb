' Exports bills of materials from two SQL Server tables into XML files, one file per parent item.
' Run resolves and validates the settings, checks that the requested GUID and/or DPSGUID exist in
' the metadata table, and then selects the matching metadata rows as BOM parents. For each parent,
' CreateXml reads its child links and its own link from the parent-child table and collects them
' in a dictionary keyed by the parent's DPSGUID. WriteBomXml turns each collected entry into a
' P2I_BOM document, taking element values from the metadata table first and the link table second.
' An optional export marker column lets WriteBomXml skip parents, and GetValueMetaDataTable and
' SqlLiteral support the lookups and the query text.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports QuateTor.Interfaces

''' <summary>
''' Identifies this IAction to the host with a fixed identifier plus display and category metadata;
''' Run is the method the host calls.
''' </summary>
<ActionAttribute("{E617280F-9FF8-4270-9D54-408B2317ABD6}",
                 Name:="IFS_BOM_XML_Export",
                 Title:="IFS_BOM_XML_Export_Title",
                 Description:="IFS_BOM_XML_Export_Description",
                 Category:="Global_Category_XmlExport",
                 Position:=5,
                 AllowSubAction:=False,
                 UseTimeout:=False)>
Public Class IFS_BOM_XML_Export
    Implements IAction

    'Output
    <CategoryOrderAttribute("Global_Category_Input_Sql", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.SQL),
     DisplayName("GLOBAL_XML_SQLSERVER"),
     Description("GLOBAL_XML_SQLSERVER_DESCRIPTION"),
     PropertyOrder(1),
     Required,
     Variable(False)>
    Public Property SQLServer As String = "(localdb)\MSSQLLocalDB"

    <CategoryOrderAttribute("Global_Category_Input_Sql", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.SQL),
     DisplayName("GLOBAL_XML_SQLDATABASE"),
     Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION"),
     PropertyOrder(2),
     Required,
     Variable(False)>
    Public Property SQLDatabase As String = "SOLROTIATools"

    ''' <summary>
    ''' When True, Run skips the user and password checks, and the flag is passed to SqlUtil
    ''' together with whatever user and password were entered.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input_Sql", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.SQL),
     DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY"),
     Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION"),
     PropertyOrder(3),
     DefaultValue(True)>
    Public Property IntegratedSecurity As Boolean = True

    <CategoryOrderAttribute("Global_Category_Input_Sql", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.SQL),
     DisplayName("GLOBAL_XML_SQLUSER"),
     Description("GLOBAL_XML_SQLUSER_DESCRIPTION"),
     PropertyOrder(4),
     Variable(False)>
    Public Property SQLUser As String = ""

    ''' <summary>
    ''' PasswordPropertyText(True) masks the value in a property grid; like every setting, it passes
    ''' through context.Variable.Resolve before use.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input_Sql", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.SQL),
     DisplayName("GLOBAL_XML_SQLPASSWORD"),
     Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION"),
     PropertyOrder(5),
     Variable(False),
     PasswordPropertyText(True)>
    Public Property SQLPwd As String = ""

    'Input
    <CategoryOrderAttribute("Global_Category_Input", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Source),
     DisplayName("Global_SolrotiaTaskId_DisplayName"),
     Description("Global_SolrotiaTaskId_Description"),
     DefaultValue("%GUID%"),
     PropertyOrder(1),
     Variable(False)>
    Public Property GUID As String = "%GUID%"

    ''' <summary>
    ''' At least one of this and GUID must resolve to non-blank text; when both are set, only
    ''' metadata rows matching both are exported.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Source),
    DisplayName("EPDM_XMLEXPORT_DPSGUID"),
     Description("GLOBAL_XMLEXPORT_DPSGUID_DESCRIPTION"),
     PropertyOrder(2),
     Variable(False)>
    Public Property DPSGUID As String = ""

    ''' <summary>
    ''' Read twice in Run: once for the BOM parents and once as the attribute source for every
    ''' element; it needs at least GUID and DPSGUID columns.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Source),
     DisplayName("IFS_BOM_XML_METADATA_TABLE"),
     Description("IFS_BOM_XML_METADATA_TABLE_DESCRIPTION"),
     PropertyOrder(3),
     Required,
     Variable(False)>
    Public Property MetaDataTable As String = ""

    ''' <summary>
    ''' Link table read by CreateXml through its DPSGUIDParent, DPSGUIDChild and GUID columns.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Source),
     DisplayName("IFS_BOM_XML_PARENTCHILD_TABLE"),
     Description("IFS_BOM_XML_PARENTCHILD_TABLE_DESCRIPTION"),
     PropertyOrder(4),
     Required,
     Variable(False)>
    Public Property ParentChild As String = ""

    ''' <summary>
    ''' Name of a metadata column; when set, WriteBomXml writes a parent's file only if that column
    ''' holds a value that converts to 1.
    ''' </summary>
    <CategoryOrderAttribute("Global_Category_Input", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Source),
    DisplayName("EPDM_XMLEXPORT_EXPORTMARKER"),
    Description("EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION"),
    PropertyOrder(5),
    Variable(False)>
    Public Property ExportMarker As String = ""

    'Output
    <CategoryOrderAttribute("Global_Category_Output", Global.QuateTor.Interfaces.CategoryOrderAttribute.CategoryPosition.Target),
    DisplayName("IFS_BOM_XML_OUTPUT_FILE"),
    Description("IFS_BOM_XML_OUTPUT_FILE_DESCRIPTION"),
    PropertyOrder(1),
    Required,
    Variable(False)>
    Public Property XMLDirectory As String = ""

    ''' <summary>
    ''' Resolves and validates all settings, then runs two passes: first every selected parent is
    ''' collected through CreateXml, then each collected entry is written through WriteBomXml.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            'DateiPfad XML
            Dim sXMLDirectory As String = context.Variable.Resolve(XMLDirectory)
            Dim sSqlServer As String = context.Variable.Resolve(SQLServer)
            Dim sSqlDatabase As String = context.Variable.Resolve(SQLDatabase)
            Dim sSqlUser As String = context.Variable.Resolve(SQLUser)
            Dim sSqlPwd As String = context.Variable.Resolve(SQLPwd)
            Dim sSqlMetaDataTable As String = context.Variable.Resolve(MetaDataTable)
            Dim sSqlParentChildTable As String = context.Variable.Resolve(ParentChild)
            Dim sGuid As String = context.Variable.Resolve(GUID)
            Dim sSolrotiaGuid As String = context.Variable.Resolve(DPSGUID)
            Dim sExportMarker As String = context.Variable.Resolve(ExportMarker)

            Try
                ' CreateDirectory also creates missing intermediate folders; any failure,
                ' including an empty path, is replaced by the single localized folder message.
                If System.IO.Directory.Exists(sXMLDirectory) = False Then
                    System.IO.Directory.CreateDirectory(sXMLDirectory)
                End If
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING)
            End Try

            If sSqlServer.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
            End If

            If sSqlDatabase.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
            End If

            ' Credentials are required only for SQL authentication.
            If IntegratedSecurity = False Then
                If sSqlUser.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
                End If

                If sSqlPwd.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
                End If
            End If

            If sSqlMetaDataTable.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If

            If sSqlParentChildTable.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If

            ' Every query below filters on one or both identifiers, so at least one must be
            ' present.
            If sGuid.Trim = String.Empty AndAlso sSolrotiaGuid.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId_AND_NO_DPSGUID)
            End If

            Dim db As SqlUtil
            db = New SqlUtil(sSqlServer, sSqlDatabase, sSqlUser, sSqlPwd, IntegratedSecurity)

            ' Fails early with a specific message per case: both identifiers must match the same
            ' row, or the single given one must exist.
            If Not sSolrotiaGuid.Trim = String.Empty And Not sGuid.Trim = String.Empty Then
                If db.Read("select Top(1) * FROM " & sSqlMetaDataTable & " where [GUID]='" & SqlLiteral(sGuid) & "' and [DPSGUID]='" & SqlLiteral(sSolrotiaGuid) & "'", False).Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_WITH_DPSGUID_DIDNT_EXIST)
                End If
            ElseIf Not sGuid.Trim = String.Empty Then
                If db.Read("select Top(1) * FROM " & sSqlMetaDataTable & " where [GUID]='" & SqlLiteral(sGuid) & "'", False).Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_DIDNT_EXIST)
                End If
            Else
                ' Reached only when GUID is blank, and the earlier check guarantees DPSGUID is
                ' then set.
                If Not sSolrotiaGuid.Trim = String.Empty Then
                    If db.Read("select Top(1) * FROM " & sSqlMetaDataTable & " where [DPSGUID]='" & SqlLiteral(sSolrotiaGuid) & "'", False).Rows.Count = 0 Then
                        Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST)
                    End If
                End If
            End If

            Dim sWhereThirdSql As String = String.Empty
            ' The same three cases choose the parent filter; for example, GUID "A" with a blank
            ' DPSGUID gives "where GUID='A'", so every metadata row of that GUID becomes a BOM
            ' parent.
            If Not sSolrotiaGuid.Trim = String.Empty And Not sGuid.Trim = String.Empty Then
                sWhereThirdSql = "where [GUID]='" + SqlLiteral(sGuid) + "' and [DPSGUID]='" + SqlLiteral(sSolrotiaGuid) + "'"
            ElseIf sGuid.Trim = String.Empty Then
                sWhereThirdSql = "where DPSGUID='" + SqlLiteral(sSolrotiaGuid) + "'"
            ElseIf sSolrotiaGuid.Trim = String.Empty Then
                sWhereThirdSql = "where GUID='" + SqlLiteral(sGuid) + "'"
            End If

            Dim resultBomEntries As DataTable = db.Read("select * from [" + sSqlMetaDataTable + "] " + sWhereThirdSql, False)

            ' Filters on GUID alone, so children whose DPSGUID differs from the requested one
            ' still find their attributes; a blank GUID loads the whole table.
            Dim sWhereMetadataSql As String = String.Empty
            If Not sGuid.Trim = String.Empty Then
                sWhereMetadataSql = "where [GUID]='" + SqlLiteral(sGuid) + "'"
            End If
            Dim resultMetaData As DataTable = db.Read("select * from [" + sSqlMetaDataTable + "] " + sWhereMetadataSql, False)
            Dim bomXmlInfo As New Dictionary(Of String, XMLInfo)
            ' CStr throws on a DBNull DPSGUID, so every selected parent row must carry one.
            For Each row As DataRow In resultBomEntries.Rows
                CreateXml(db, sGuid, CStr(row("DPSGUID")), sSqlParentChildTable, bomXmlInfo)
            Next

            ' fileNumber advances only when a file is written, so skipped parents leave no gaps:
            ' with three entries where the second is skipped, the names end in _0 and _1. The
            ' names use the resolved inputs, not the entry's DPSGUID, so GUID "A" with a blank
            ' DPSGUID gives "A__0.xml".
            Dim fileNumber As Integer = 0
            For Each kvp As KeyValuePair(Of String, XMLInfo) In bomXmlInfo
                Dim fileName As String = Path.Combine(sXMLDirectory, sGuid.Trim & "_" & sSolrotiaGuid.Trim & "_" & fileNumber.ToString & ".xml")
                If WriteBomXml(context, fileName, sExportMarker, kvp.Value.BOMEntries, resultMetaData, kvp.Value.DPSGUID) Then
                    fileNumber += 1
                End If
            Next

        Catch ex As Exception
            ' The full exception text, including the stack trace, goes to the host log, while the
            ' rethrown exception carries only the message, so the localized messages above reach
            ' the caller unchanged.
            context.Log(IRunContext.LogLevel.Error, ex.ToString)
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one BOM table for parentGuid: its direct child links, preceded at index 0 by a row
    ''' describing the parent itself, stored under parentGuid in guidsToProcess.
    ''' </summary>
    Private Sub CreateXml(db As SqlUtil, sGuid As String, parentGuid As String, sSqlParentChildTable As String, ByRef guidsToProcess As Dictionary(Of String, XMLInfo))

        ' Child links of this parent, limited to the requested GUID when one is given.
        Dim whereClause As String = String.Format("where DPSGUIDParent = '{0}'", SqlLiteral(parentGuid))
        If Not sGuid.Trim = String.Empty Then
            whereClause += String.Format(" AND GUID='{0}'", SqlLiteral(sGuid))
        End If

        Dim resultChild As DataTable = db.Read("select * from [" + sSqlParentChildTable + "] " & whereClause, False)

        ' Get the parent entry
        whereClause = String.Format("where DPSGUIDChild = '{0}'", SqlLiteral(parentGuid))
        If Not sGuid.Trim = String.Empty Then
            whereClause += String.Format(" AND GUID='{0}'", SqlLiteral(sGuid))
        End If

        Dim resultParent As DataTable = db.Read("select * from [" + sSqlParentChildTable + "] " & whereClause, False)

        resultChild.Copy()
        ' Both reads come from the same table, so the ItemArray copy lines up column by column;
        ' only the first parent link is used.
        If resultParent.Rows.Count > 0 Then
            Dim newRowParent As DataRow = resultChild.NewRow()
            newRowParent.ItemArray = resultParent.Rows(0).ItemArray
            resultChild.Rows.InsertAt(newRowParent, 0)
        Else
            ' A top-level item has no link row, so a root row is synthesized with no parent and
            ' the given GUID or, when none was given, a fresh one.
            Dim newRowParent As DataRow = resultChild.NewRow()
            newRowParent("DPSGUIDChild") = parentGuid
            newRowParent("GUID") = IIf(sGuid.Length > 0, sGuid, System.Guid.NewGuid.ToString)
            newRowParent("DPSGUIDParent") = DBNull.Value
            resultChild.Rows.InsertAt(newRowParent, 0)
        End If

        ' The first table stored for a DPSGUID is kept; later parents with the same DPSGUID add no
        ' second file.
        If Not guidsToProcess.Keys.Contains(parentGuid) Then
            Dim bomEntries As New XMLInfo(parentGuid, resultChild)
            guidsToProcess.Add(parentGuid, bomEntries)
        End If

    End Sub

    ''' <summary>
    ''' Writes one BOM file for parentGuid and returns True, or returns False without writing when
    ''' the export marker filters the parent out.
    ''' </summary>
    Private Function WriteBomXml(context As IRunContext, filePath As String, sExportMarker As String, resultBomEntries As DataTable, resultMetaData As DataTable, parentGuid As String) As Boolean
        If Not sExportMarker = String.Empty Then
            Dim metaDataValueObject As Object = GetValueMetaDataTable(resultMetaData, parentGuid, sExportMarker)
            If metaDataValueObject Is Nothing Then Return False

            Try
                ' For example, "1" or 1 passes, 0 or "2" returns False, and a DBNull cell raises
                ' InvalidCastException and also returns False; a value out of Int16 range raises
                ' OverflowException, which reaches Run's handler.
                Dim metaDataInt As Int16 = Convert.ToInt16(metaDataValueObject)
                If Not metaDataInt = 1 Then Return False
                ' All good, lets move on
            Catch ex As FormatException
                Return False
            Catch ex As InvalidCastException
                Return False
            End Try
        End If

        ' The returned names fix both the element names and their order, for the root as well as
        ' for each component.
        Dim dBAttributeNames As List(Of String) = TempDBInformation.GetTempDBAttributeNames(resultMetaData, resultBomEntries, False)
        Dim xmlFile As XmlDocument = New XmlDocument()

        'Erstelle Deklaration
        Dim xmlDeclaration As XmlDeclaration = xmlFile.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        ' An empty document has no DocumentElement, so the declaration is appended; the root added
        ' next then follows it.
        xmlFile.InsertBefore(xmlDeclaration, xmlFile.DocumentElement)

        'Erstelle Root- / Parent-Element
        Dim xmlRoot As XmlElement = xmlFile.CreateElement("P2I_BOM")
        xmlFile.AppendChild(xmlRoot)

        ' Root-level values come from the parent's own metadata row and, unlike component values,
        ' are not right-trimmed.
        Dim rowMetaData As DataRow = resultMetaData.Select(String.Format("{0} = '{1}'", "DPSGUID", parentGuid)).FirstOrDefault
        For Each attributeName As String In dBAttributeNames
            Dim component As XmlElement = xmlFile.CreateElement(attributeName)
            If resultMetaData.Columns.Contains(attributeName) Then
                If Not IsDBNull(rowMetaData(attributeName)) AndAlso rowMetaData(attributeName).ToString.Length > 0 Then
                    component.InnerText = CStr(Convert.ChangeType(rowMetaData(attributeName), GetType(String)))
                End If
            End If
            xmlRoot.AppendChild(component)
        Next

        'Erstelle COMPONENTS
        Dim xmlComponents As XmlElement = xmlFile.CreateElement("COMPONENTS")
        xmlRoot.AppendChild(xmlComponents)

        'Erstelle Components
        Dim comps As List(Of DataRow) = resultBomEntries.Select(String.Format("{0} = '{1}'", "DPSGUIDParent", parentGuid)).ToList
        For Each component As DataRow In comps
            Dim xmlComponent As XmlElement = xmlFile.CreateElement("COMPONENT")
            xmlComponents.AppendChild(xmlComponent)
            ' May be Nothing when a child has no metadata row; its metadata-sourced elements then
            ' stay empty.
            Dim componentMetadata As DataRow = resultMetaData.Select(String.Format("{0} = '{1}'", "DPSGUID", component("DPSGUIDChild").ToString)).FirstOrDefault
            For Each attributeName As String In dBAttributeNames
                Dim subelement As XmlElement = xmlFile.CreateElement(attributeName)
                ' A metadata column takes precedence; any other attribute is read from the link
                ' row, which must then contain that column.
                If resultMetaData.Columns.Contains(attributeName) Then
                    ' Get data from metadata
                    If componentMetadata IsNot Nothing AndAlso Not IsDBNull(componentMetadata(attributeName)) AndAlso componentMetadata(attributeName).ToString.Length > 0 Then
                        subelement.InnerText = Convert.ChangeType(componentMetadata(attributeName), GetType(String)).ToString.TrimEnd
                    End If
                Else
                    ' Check if we have the attribute in the BOM table
                    If Not IsDBNull(component(attributeName)) AndAlso component(attributeName).ToString.Length > 0 Then
                        subelement.InnerText = Convert.ChangeType(component(attributeName), GetType(String)).ToString.TrimEnd
                    End If
                End If
                If attributeName.Equals("", StringComparison.InvariantCultureIgnoreCase) Then
                    subelement.InnerText.TrimEnd()
                End If

                xmlComponent.AppendChild(subelement)
            Next
        Next

        'Speichern
        xmlFile.Save(filePath)
        context.Log(IRunContext.LogLevel.Information, String.Format("XML gespeichert: {0}", filePath))
        Return True

    End Function

    ''' <summary>
    ''' Returns the columnName value of the first metadata row for the given DPSGUID, or Nothing
    ''' when the column or the row is missing; a present but empty cell comes back as DBNull.Value.
    ''' </summary>
    Private Function GetValueMetaDataTable(resultMetaData As DataTable, sSolrotiaGuid As String, columnName As String) As Object
        Dim metaDataRowsSolrotiaGuid() As DataRow = resultMetaData.Select("DPSGUID='" & sSolrotiaGuid & "'")

        If Not resultMetaData.Columns.Contains(columnName) Then Return Nothing
        If metaDataRowsSolrotiaGuid.Count < 1 Then Return Nothing

        Return metaDataRowsSolrotiaGuid(0)(columnName)

    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a T-SQL string literal; for example, ab'c
    ''' becomes ab''c, and Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlLiteral(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
