Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports QuateTor.Interfaces

''' <summary>
''' Registers an action that reads an XML bill of materials and turns each row into INSERT
''' statements for two SQL tables, one holding item data and one holding parent-child links. All
''' statements are keyed by the task id.
''' </summary>
<[Action]("{F1B5BFAB-C80F-4B87-81C3-548272417FD4}", _
Name:="EPDM_XML_Import", _
Title:="EPDM_XML_IMPORT_TITLE", _
Description:="EPDM_XML_IMPORT_DESCRIPTION", _
Category:="Global_Category_XmlImport", _
Position:=1, _
AllowSubAction:=False, _
UseTimeout:=True _
)> _
<Obsolete("Use PdmpXmlImport instead")> _
Public Class EpdmXmlImport
    Implements IAction

    ''' <summary>
    ''' Each text setting below is passed through context.Variable.Resolve in Run before it is used,
    ''' so the stored value may contain variable references rather than the final text.
    ''' </summary>
    Private _SQLServer As String = "(localdb)\MSSQLLocalDB"
    <CategoryOrder("Global_Category_Input_Sql", 1)> _
    <DisplayName("GLOBAL_XML_SQLSERVER")> _
    <Description("GLOBAL_XML_SQLSERVER_DESCRIPTION")> _
    <PropertyOrder(1)> _
    <Required()> _
    <Variable(False)> _
    Public Property SQLServer() As String
        Get
            Return _SQLServer
        End Get
        Set(ByVal value As String)
            _SQLServer = value
        End Set
    End Property

    Private _SQLDatabase As String = "SOLROTIATools"
    <CategoryOrder("Global_Category_Input_Sql", 1)> _
    <DisplayName("GLOBAL_XML_SQLDATABASE")> _
    <Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION")> _
    <PropertyOrder(2)> _
    <Required()> _
    <Variable(False)> _
    Public Property SQLDatabase() As String
        Get
            Return _SQLDatabase
        End Get
        Set(ByVal value As String)
            _SQLDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' When True, Run skips the user and password checks and hands the flag to SqlUtil. Unlike the
    ''' text settings, this value is used directly and is not resolved through context variables.
    ''' </summary>
    Private _IntegratedSecurity As Boolean = True
    <CategoryOrder("Global_Category_Input_Sql", 1)> _
    <DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY")> _
    <Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION")> _
    <DefaultValue(True)> _
    <PropertyOrder(3)> _
    Public Property IntegratedSecurity() As Boolean
        Get
            Return _IntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            _IntegratedSecurity = value
        End Set
    End Property

    Private _SQLUser As String = ""
    <CategoryOrder("Global_Category_Input_Sql", 1)> _
    <DisplayName("GLOBAL_XML_SQLUSER")> _
    <Description("GLOBAL_XML_SQLUSER_DESCRIPTION")> _
    <PropertyOrder(4)> _
    <Variable(False)> _
    Public Property SQLUser() As String
        Get
            Return _SQLUser
        End Get
        Set(ByVal value As String)
            _SQLUser = value
        End Set
    End Property

    Private _SQLPwd As String = ""
    <CategoryOrder("Global_Category_Input_Sql", 1)> _
    <DisplayName("GLOBAL_XML_SQLPASSWORD")> _
    <Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION")> _
    <PasswordPropertyText(True)> _
    <PropertyOrder(5)> _
    <Variable(False)> _
    Public Property SQLPwd() As String
        Get
            Return _SQLPwd
        End Get
        Set(ByVal value As String)
            _SQLPwd = value
        End Set
    End Property

    ''' <summary>
    ''' After resolution this path must name an existing file. The Finally block in Run deletes it
    ''' once the import has succeeded or once it has been copied to an existing backup folder.
    ''' </summary>
    Private _XML_File As String = ""
    <CategoryOrder("Global_Category_Input", 2)> _
    <DisplayName("EPDM_XML_IMPORT_FILE")> _
    <Description("EPDM_XML_IMPORT_FILE_DESCRIPTION")> _
    <PropertyOrder(1)> _
    <Required()> _
    <Variable(False)> _
    Public Property XML_File() As String
        Get
            Return _XML_File
        End Get
        Set(ByVal value As String)
            _XML_File = value
        End Set
    End Property

    ''' <summary>
    ''' The resolved task id is written into the GUID column of every inserted row in both tables.
    ''' Run stops before reading the XML if either table already holds a row with this id.
    ''' </summary>
    Private _GUID As String = ""
    <CategoryOrder("Global_Category_Input", 2)> _
    <DisplayName("Global_SolrotiaTaskId_DisplayName")> _
    <Description("Global_SolrotiaTaskId_Description")> _
    <PropertyOrder(2)> _
    <Required()> _
    <Variable(False)> _
    Public Property GUID() As String
        Get
            Return Me._GUID
        End Get
        Set(ByVal value As String)
            Me._GUID = value
        End Set
    End Property

    ''' <summary>
    ''' The table name is concatenated into the SQL text as it stands. Its column list, read from
    ''' the database, decides which XML columns are imported.
    ''' </summary>
    Private _MetaDataTable As String = "MetaData"
    <CategoryOrder("Global_Category_Input", 2)> _
    <DisplayName("EPDM_XML_METADATA_TABLE")> _
    <Description("EPDM_XML_METADATA_TABLE_DESCRIPTION")> _
    <PropertyOrder(3)> _
    <Required()> _
    <Variable(False)> _
    Public Property MetaDataTable() As String
        Get
            Return _MetaDataTable
        End Get
        Set(ByVal value As String)
            _MetaDataTable = value
        End Set
    End Property

    Private _ParentChild As String = "ParentChild"
    <CategoryOrder("Global_Category_Input", 2)> _
    <DisplayName("EPDM_XML_PARENTCHILD_TABLE")> _
    <Description("EPDM_XML_PARENTCHILD_TABLE_DESCRIPTION")> _
    <PropertyOrder(4)> _
    <Required()> _
    <Variable(False)> _
    Public Property ParentChild() As String
        Get
            Return _ParentChild
        End Get
        Set(ByVal value As String)
            _ParentChild = value
        End Set
    End Property

    ''' <summary>
    ''' This setting is optional. If the resolved path is an existing directory, Run copies the XML
    ''' file there in its Finally block, overwriting a file of the same name, whether or not the
    ''' import succeeded.
    ''' </summary>
    Private _BackUpFolder As String = ""
    <CategoryOrder("Global_Category_Input", 2)> _
    <DisplayName("EPDM_XML_BACKUPFOLDER")> _
    <Description("EPDM_XML_BACKUPFOLDER_DESCRIPTION")> _
    <PropertyOrder(5)> _
    <Variable(False)> _
    Public Property BackUpFolder() As String
        Get
            Return _BackUpFolder
        End Get
        Set(ByVal value As String)
            _BackUpFolder = value
        End Set
    End Property

    ''' <summary>
    ''' The format is detected in Run from which element paths exist in the loaded document.
    ''' Statements are built only for tabulary.
    ''' </summary>
    Private Enum eXML_Format
        unkown = 0
        tabulary = 10
        structured = 20
    End Enum

    ''' <summary>
    ''' Run follows a fixed order: it resolves the settings, validates them, probes both tables for
    ''' the task id and their columns, and parses the XML. It then builds every INSERT, executes
    ''' them in one Execute call, and finally backs up and removes the input file.
    ''' </summary>
    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Dim sXML_File As String = String.Empty
        Dim sSQLServer As String = String.Empty
        Dim sSQLDatabase As String = String.Empty
        Dim sSQLUser As String = String.Empty
        Dim sSQLPwd As String = String.Empty
        Dim sMetaDataTable As String = String.Empty
        Dim sParentChild As String = String.Empty
        Dim sBackUpFolder As String = String.Empty
        Dim sSolrotiaTaskId As String = String.Empty
        Dim bImported As Boolean = False

        Try
            sXML_File = context.Variable.Resolve(XML_File)
            sSQLServer = context.Variable.Resolve(SQLServer)
            sSQLDatabase = context.Variable.Resolve(SQLDatabase)
            sSQLUser = context.Variable.Resolve(SQLUser)
            sSQLPwd = context.Variable.Resolve(SQLPwd)
            sMetaDataTable = context.Variable.Resolve(MetaDataTable)
            sParentChild = context.Variable.Resolve(ParentChild)
            sBackUpFolder = context.Variable.Resolve(BackUpFolder)
            sSolrotiaTaskId = context.Variable.Resolve(GUID)

            ' The file check comes first, so a missing file is reported before any setting or
            ' database problem.
            If Not File.Exists(sXML_File) Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_FILE_DOES_NOT_EXIST)
            End If

            If sSolrotiaTaskId.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
            End If

            ' Check if all mandatory parameter are defined
            If sSQLServer.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
            End If

            If sSQLDatabase.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
            End If
            If Not IntegratedSecurity Then
                If sSQLUser.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
                End If

                If sSQLPwd.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
                End If
            End If

            If sMetaDataTable.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If

            If sParentChild.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If

            Dim sql As String
            Dim dtSQL As DataTable
            Dim oSQL As SqlUtil
            oSQL = New SqlUtil(sSQLServer, sSQLDatabase, sSQLUser, sSQLPwd, IntegratedSecurity)
            sql = ""
            ' TOP(1) with a filter on the task id serves two purposes. A returned row means the id
            ' is already used, and even an empty result carries the table's columns for the list
            ' built below. The id is placed inside quotes after its apostrophes are doubled.
            sql = "SELECT TOP(1) * FROM " & sMetaDataTable & " WHERE [GUID]='" & Apo2DblApo(sSolrotiaTaskId) & "'"
            dtSQL = oSQL.Read(sql, False)
            If dtSQL.Rows.Count > 0 Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
            End If
            ' These are the table's columns without the two keys that the code fills itself.
            ' Caption equals the column name unless it is set otherwise. Later lookups use
            ' List.Contains, so XML names must match them case for case.
            Dim lstMetaDataCols As List(Of String) = (From oCol As DataColumn In dtSQL.Columns Where oCol.Caption <> "GUID" And oCol.Caption <> "DPSGUID" Select oCol.Caption).ToList

            sql = "SELECT TOP(1) * FROM " & sParentChild & " WHERE [GUID]='" & Apo2DblApo(sSolrotiaTaskId) & "'"
            dtSQL = oSQL.Read(sql, False)
            If dtSQL.Rows.Count > 0 Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
            End If
            ' The same column list is built for the link table, leaving out its three key columns,
            ' which are filled from the task id and the row ids.
            Dim lstParentChildCols As List(Of String) = (From oCol As DataColumn In dtSQL.Columns Where oCol.Caption <> "GUID" And oCol.Caption <> "DPSGUIDParent" And oCol.Caption <> "DPSGUIDChild" Select oCol.Caption).ToList

            Dim oXMLFile As XmlDocument = New XmlDocument()
            ' With no resolver, Load does not fetch external resources that the document refers
            ' to.
            oXMLFile.XmlResolver = Nothing
            Try
                ' A load or parse failure is rethrown with a localized message and the original
                ' exception as its inner exception.
                oXMLFile.Load(sXML_File)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.GLOBAL_XML_XML_ERROR, ex)
            End Try

            Dim eExportFormat As eXML_Format = eXML_Format.unkown
            ' The bom check runs second, so a file that has both document and bom elements is
            ' treated as tabulary.
            If oXMLFile.SelectNodes("/xml/transactions/transaction/document").Count > 0 Then eExportFormat = eXML_Format.structured

            If oXMLFile.SelectNodes("/xml/transactions/transaction/bom").Count > 0 Then eExportFormat = eXML_Format.tabulary

            If eExportFormat = eXML_Format.unkown Then
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_UNKOWN_XML_FORMAT)
            End If

            ' All statements are collected first and only executed at the end. Any exception while
            ' building them therefore means nothing is written.
            Dim lstSqlStatements As New List(Of String)
            Select Case eExportFormat
                Case eXML_Format.tabulary
                    Dim oBomTransaction As XmlNode 'Xml Node <bom>
                    Dim oBomHeader As XmlNode 'Xml Node <bomheader>
                    Dim oBomRow As XmlNode
                    Dim oBomCol As XmlNode
                    Dim lstAttributeMapping As List(Of AttributeMapping)
                    Dim oProcessNode As XmlNode = Nothing
                    Dim sSQL As String
                    Dim sGUID As String
                    Dim sParentGUID As String = String.Empty

                    ' Each bom element is handled on its own. Resetting oProcessNode stops a
                    ' parent row found in one bom from being linked to children in the next.
                    For Each oBomTransaction In oXMLFile.SelectNodes("/xml/transactions/transaction/bom")
                        oProcessNode = Nothing

                        oBomHeader = oBomTransaction.SelectSingleNode("bomheader")
                        Dim lstAttributes As New List(Of AttributeMapping)

                        'Extract Meta-Data from XML
                        For Each oBomCol In oBomHeader.ChildNodes
                            ' The header maps each col_no to an attribute name. If a header column
                            ' lacks either attribute, the code throws, and that error reaches the
                            ' caller as an ApplicationException through the outer Catch.
                            lstAttributes.Add(New AttributeMapping(oBomCol.Attributes("name").Value, oBomCol.Attributes("col_no").Value))
                        Next

                        'Extract Meta-Data to SQL Table
                        For Each oBomRow In oBomTransaction.SelectNodes("bomrow")
                            Dim sFields As String
                            Dim sValues As String
                            Dim sRowGUID As String
                            'Meta data Satz aufbereiten

                            sGUID = sSolrotiaTaskId
                            ' Every row gets a fresh DPSGUID. The same value is reused below as
                            ' the parent or child id in the link table.
                            sRowGUID = System.Guid.NewGuid.ToString
                            sFields = "([GUID],[DPSGUID],"
                            sValues = "('" & Apo2DblApo(sGUID) & "','" & sRowGUID & "',"

                            For Each oBomCol In oBomRow.ChildNodes
                                Dim iNumber As Integer
                                ' A row column is matched to header entries by col_no, and it is
                                ' only used when exactly one match names a column of the table.
                                ' For example, a header entry with col_no 3 named Material, in a
                                ' table that has Material, adds [Material] and N'value'. Columns
                                ' with no header entry, or with an unknown name, are skipped.
                                lstAttributeMapping = (From oAtt As AttributeMapping In lstAttributes Where oAtt.Number = oBomCol.Attributes("col_no").Value Select oAtt).ToList
                                iNumber = (From oAtt As AttributeMapping In lstAttributeMapping Where lstMetaDataCols.Contains(oAtt.Name) Select oAtt).Count
                                If iNumber = 1 Then
                                    sFields &= "[" & lstAttributeMapping.First.Name & "],"
                                    sValues &= "N'" & Apo2DblApo(oBomCol.Attributes("value").Value) & "',"
                                End If
                            Next

                            ' Trimming removes the trailing comma from both lists. If no column
                            ' matched, the row is still inserted with just GUID and DPSGUID.
                            sSQL = "Insert into " & sMetaDataTable & " " & sFields.Trim(","c) & ") VALUES " & sValues.Trim(","c) & ")"
                            lstSqlStatements.Add(sSQL)

                            ' ParentChild 
                            If oBomRow.Attributes("row_no").Value = 0 And oBomTransaction.SelectNodes("bomrow").Count > 1 Then
                                oProcessNode = oBomRow
                                sParentGUID = sRowGUID
                            End If
                            If Not oProcessNode Is Nothing And oBomRow.Attributes("row_no").Value > 0 Then
                                sSQL = "INSERT INTO " & sParentChild & " "
                                sFields = "([GUID],[DPSGUIDParent],[DPSGUIDChild],"
                                Dim sChildGUID As String = sRowGUID
                                sValues = "('" & Apo2DblApo(sGUID) & "','" & sParentGUID & "','" & sChildGUID & "',"
                                If oBomRow.Attributes("row_no").Value > 0 Then
                                    For Each oBomCol In oBomRow.ChildNodes
                                        Dim iNumber As Integer
                                        lstAttributeMapping = (From oAtt As AttributeMapping In lstAttributes Where oAtt.Number = oBomCol.Attributes("col_no").Value Select oAtt).ToList
                                        ' The link table uses the same mapping checked against its
                                        ' own column list, so one header column can feed both
                                        ' tables.
                                        iNumber = (From oAtt As AttributeMapping In lstAttributeMapping Where lstParentChildCols.Contains(oAtt.Name) Select oAtt).Count
                                        If iNumber = 1 Then
                                            sFields &= "[" & lstAttributeMapping.First.Name & "],"
                                            sValues &= "N'" & Apo2DblApo(oBomCol.Attributes("value").Value) & "',"
                                        End If
                                    Next

                                End If
                                sSQL &= sFields.Trim(","c) & ") VALUES " & sValues.Trim(","c) & ")"
                                lstSqlStatements.Add(sSQL)

                            End If
                        Next
                    Next

                Case eXML_Format.structured
                Case Else

            End Select
            'Execute SQL Statements
            oSQL.Execute(lstSqlStatements)
            ' This flag is set only after Execute returns, so the Finally block can tell a
            ' finished import from a failed one.
            bImported = True

        Catch exApp As ApplicationException
            ' Validation errors raised above are passed on as they are. Any other exception is
            ' rethrown as an ApplicationException carrying only its message.
            Throw exApp
        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        Finally
            ' Finally runs on success and on failure. If the import fails and there is no backup
            ' folder, the file stays in place. If the import fails and the backup folder exists,
            ' the file is copied and then deleted. If resolution never ran, the path is still
            ' empty and File.Exists returns False, so nothing happens.
            If File.Exists(sXML_File) And Directory.Exists(sBackUpFolder) Then
                File.Copy(sXML_File, Path.Combine(sBackUpFolder, Path.GetFileName(sXML_File)), True)
            End If
            If File.Exists(sXML_File) And (bImported Or Directory.Exists(sBackUpFolder)) Then
                File.Delete(sXML_File)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Public Shared Function Apo2DblApo(ByVal sql As String) As String
        Return Replace(sql, "'", "''")
    End Function

End Class
