' Base action for XML imports into two SQL tables: one for metadata rows and one for parent-child
' links. Run resolves and checks the settings, then refuses a task id that already appears in
' either table. Next it reads each table filtered by that id to get an empty table with the
' database's columns, and lets the subclass's FillDataTables add rows to it. Finally it inserts
' the rows through SqlUtil. Its Finally block then backs up and/or deletes the source file.
' FillAttributeValuesInRows is the shared reflection helper that subclasses use to copy object
' properties into matching columns.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports System.IO

Public MustInherit Class XML_Import
    Implements IAction

#Region "IAction Properties"
    ''' <summary>
    ''' IntegratedSecurity is used exactly as set, while the text connection settings are resolved
    ''' through the run context before use.
    ''' </summary>
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLSERVER")>
    <Description("GLOBAL_XML_SQLSERVER_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property SQLServer As String = "(localdb)\MSSQLLocalDB"
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLDATABASE")>
    <Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property SQLDatabase As String = "SOLROTIATools"
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY")>
    <Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(3)>
    Public Property IntegratedSecurity As Boolean = True
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLUSER")>
    <Description("GLOBAL_XML_SQLUSER_DESCRIPTION")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property SQLUser As String = ""
    ''' <summary>
    ''' PasswordPropertyText masks the value in the property editor; Run requires a password only
    ''' when integrated security is off.
    ''' </summary>
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLPASSWORD")>
    <Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION")>
    <PasswordPropertyText(True)>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property SQLPwd As String = ""
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_IMPORT_FILE")>
    <Description("EPDM_XML_IMPORT_FILE_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property XML_File As String = ""
    ''' <summary>
    ''' This task id is stamped into the GUID column of every imported row, and Run uses it to
    ''' refuse a second import with the same id.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("Global_SolrotiaTaskId_Description")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property GUID As String = ""
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_METADATA_TABLE")>
    <Description("EPDM_XML_METADATA_TABLE_DESCRIPTION")>
    <PropertyOrder(3)>
    <Required>
    <Variable(False)>
    Public Property MetaDataTable As String = "MetaData"
    ''' <summary>
    ''' If this resolves to an empty name, the parent-child checks are skipped and Nothing is passed
    ''' to FillDataTables as the parent-child table.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_PARENTCHILD_TABLE")>
    <Description("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION")>
    <PropertyOrder(4)>
    <Required>
    <Variable(False)>
    Public Property ParentChild As String = "ParentChild"
    ''' <summary>
    ''' Not marked Required; the backup step runs only when this resolves to an existing folder.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_BACKUPFOLDER")>
    <Description("EPDM_XML_BACKUPFOLDER_DESCRIPTION")>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property BackUpFolder As String = ""
#End Region

#Region "IRunnable Members"
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Dim sFilePath As String = String.Empty
        Dim sBackupPath As String = String.Empty
        Dim bImported As Boolean = False
        Try
            sFilePath = context.Variable.Resolve(XML_File)
            Dim sSqlServer As String = context.Variable.Resolve(SQLServer)
            Dim sSqlDatabase As String = context.Variable.Resolve(SQLDatabase)
            Dim sSqlUser As String = context.Variable.Resolve(SQLUser)
            Dim sSqlPwd As String = context.Variable.Resolve(SQLPwd)
            Dim sMetaDataTable As String = context.Variable.Resolve(MetaDataTable)
            Dim sParentChildTable As String = context.Variable.Resolve(ParentChild)
            ' Check for backup folder
            sBackupPath = context.Variable.Resolve(BackUpFolder)
            ' Check for variable input
            Dim sSolrotiaTaksID As String = context.Variable.Resolve(GUID)
            ' Check file exists
            If IO.File.Exists(sFilePath) = False Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_FILE_DOES_NOT_EXIST)
            End If
            ' Check SolrotiaTaskId is not empty
            If sSolrotiaTaksID.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
            End If
            ' Check SQL server and database are defined.
            If sSqlServer.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
            End If
            If sSqlDatabase.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
            End If
            ' User and password are required only for SQL authentication; with integrated security
            ' they are passed to SqlUtil but not checked.
            If IntegratedSecurity = False Then
                If sSqlUser.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
                End If
                If sSqlPwd.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
                End If
            End If
            ' Check metadata table is not empty string.
            If sMetaDataTable.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If
            ' One SqlUtil instance serves the duplicate checks, the schema reads and the inserts.
            Dim sqlComm As New QuateTor.Actions.Import_Export.SqlUtil(sSqlServer, sSqlDatabase, sSqlUser, sSqlPwd, IntegratedSecurity)
            ' Quote the names and values used in the queries
            Dim sSqlTaskId As String = sSolrotiaTaksID.Replace("'", "''")
            ' Brackets quote the table names, and any closing bracket inside is doubled, so a name
            ' of a]b becomes [a]]b]; the task id above doubles single quotes the same way, so a'b
            ' becomes a''b.
            Dim sSqlMetaDataTable As String = "[" & sMetaDataTable.Replace("]", "]]") & "]"
            Dim sSqlParentChildTable As String = "[" & sParentChildTable.Replace("]", "]]") & "]"
            ' A single existing row with this task id in either table stops the import before
            ' anything is written.
            Dim numRows As Integer = sqlComm.Read("SELECT TOP(1) * FROM " & sSqlMetaDataTable & " WHERE GUID='" & sSqlTaskId & "'", False).Rows.Count
            If numRows > 0 Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
            End If
            If Not sParentChildTable = String.Empty Then
                numRows = sqlComm.Read("SELECT TOP(1) * FROM " & sSqlParentChildTable & " WHERE GUID='" & sSqlTaskId & "'", False).Rows.Count
                If numRows > 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
                End If
            End If

            ' Because the checks above found no row with this task id, this query returns an empty
            ' table that still has the database's columns; the fill methods test those columns
            ' with Columns.Contains and add new rows to this table.
            Dim metaDataTbl As DataTable = sqlComm.Read("SELECT * FROM " & sSqlMetaDataTable & " WHERE [GUID]='" & sSqlTaskId & "'", False)
            Dim parentChildTbl As DataTable = Nothing
            If Not sParentChildTable = String.Empty Then
                parentChildTbl = sqlComm.Read("SELECT * FROM " & sSqlParentChildTable & " WHERE [GUID]='" & sSqlTaskId & "'", False)
            End If

            ' Read document
            FillDataTables(sFilePath, sSolrotiaTaksID, metaDataTbl, parentChildTbl)
            ' Metadata rows are written first, then parent-child rows, but only when a
            ' parent-child table was read.
            sqlComm.Insert(metaDataTbl)
            If Not parentChildTbl Is Nothing Then sqlComm.Insert(parentChildTbl)
            ' Set only after the inserts return; it lets the Finally block delete the source file
            ' even when there is no backup folder.
            bImported = True

        Catch ex As Exception
            ' Only the message is carried into the new exception; the original exception type and
            ' its stack trace are not kept.
            Throw New ApplicationException(ex.Message)
        Finally
            ' The Finally block runs on both success and failure. The source file is deleted
            ' after a successful import, or once a backup copy was made. The backup copy is made
            ' only when the backup folder exists, and a backup with the same file name is
            ' overwritten.
            If IO.File.Exists(sFilePath) And IO.Directory.Exists(sBackupPath) Then
                ' Example: a failed import with an existing backup folder copies the file there
                ' under its own name and then deletes the source; with no backup folder, the
                ' source stays in place.
                IO.File.Copy(sFilePath, Path.Combine(sBackupPath, IO.Path.GetFileName(sFilePath)), True)
            End If
            ' VB's And and Or evaluate both sides. If resolving the path failed early, sFilePath
            ' is still empty and File.Exists returns false, so nothing is copied or deleted.
            If IO.File.Exists(sFilePath) And (bImported Or IO.Directory.Exists(sBackupPath)) Then IO.File.Delete(sFilePath)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Copies each public property of obj onto the same-named columns of both rows. The properties
    ''' come from reflection on the runtime type of obj, not on T. A property named value, in any
    ''' letter case, is renamed to nodeName, so the text content of an XML node lands in a column
    ''' named after that node. With an empty nodeName, that value goes to no column in practice.
    ''' </summary>
    Friend Sub FillAttributeValuesInRows(Of T)(ByVal obj As T, ByVal nodeName As String, ByRef parentChildRow As DataRow, ByRef metaDataRow As DataRow)
        Dim sPropertyName As String
        Dim oValue As Object

        ' The target tables are taken from the rows themselves; both callers pass rows from NewRow
        ' that have not been added yet.
        Dim metaDatatbl As DataTable = metaDataRow.Table
        Dim parentChildTbl As DataTable = parentChildRow.Table

        For Each proPinfo As Reflection.PropertyInfo In obj.GetType().GetProperties()
            sPropertyName = proPinfo.Name
            If String.Compare(sPropertyName, "value", True) = 0 Then sPropertyName = nodeName
            oValue = proPinfo.GetValue(obj, Nothing)
            'Check datarow columns contains property name
            Try
                ' An ArgumentException while storing, such as a value the column's type cannot
                ' hold, skips that column for this row, and the loop moves on to the next
                ' property.
                If parentChildTbl.Columns.Contains(sPropertyName) Then
                    parentChildRow(sPropertyName) = oValue
                End If
            Catch ex As System.ArgumentException
            End Try
            ' Fill metadata row if it contains it
            Try
                ' The same value goes to the metadata row on its own, so one table may accept it
                ' while the other rejects it.
                If metaDatatbl.Columns.Contains(sPropertyName) Then
                    metaDataRow(sPropertyName) = oValue
                End If
            Catch ex As System.ArgumentException
            End Try
        Next
    End Sub

    ''' <summary>
    ''' This method fills the overridable datatables
    ''' </summary>
    Friend MustOverride Sub FillDataTables(ByVal sFilePath As String, ByVal sGuid As String, ByRef metaDataTbl As DataTable, ByRef parentChildTbl As DataTable)
End Class
