' Exports rows of a SQL metadata table to XML files, driven by task and DPS identifiers that the
' run context resolves from configured properties. The abstract base holds the connection and
' filter settings and runs the pipeline: validate inputs, confirm the database and a matching row
' exist, read the rows to export, and group them by DPSGUID into a dictionary of XMLInfo. A
' derived class then writes that dictionary to disk. The Friend fields are filled inside Run, so
' CreateXMLs and WriteXMLs must only run after Run has resolved them.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports QuateTor.Interfaces

''' <summary>
''' Concrete actions inherit the settings and the Run sequence and supply only WriteXMLs, which
''' receives the rows to export and the collected XMLInfo entries.
''' </summary>
Public MustInherit Class XML_Export
    Implements IAction

#Region "protected variables"
    ''' <summary>
    ''' These fields hold the values after variable resolution, not the raw property text, and are
    ''' shared by Run, CreateXMLs and the derived writer.
    ''' </summary>
    Friend _sSQLMetaDataTable As String = String.Empty
    ''' <summary>
    ''' Nothing shown assigns this, so CreateXMLs reads the parent/child table only when a derived
    ''' class sets it.
    ''' </summary>
    Friend _sSQLParentChildTable As String = String.Empty
    Friend _sFolderPath As String = String.Empty
    Friend _sGUID As String = String.Empty
    Friend _sDPSGUID As String = String.Empty
    Friend _msExportMarker As String = String.Empty
    ''' <summary>
    ''' Set first in Run so that derived writers can log through the same context.
    ''' </summary>
    Friend _context As IRunContext
#End Region

#Region "Public Properties"

    Private _SQLServer As String = "(localdb)\MSSQLLocalDB"
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLSERVER")>
    <Description("GLOBAL_XML_SQLSERVER_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property SQLServer As String
        Get
            Return _SQLServer
        End Get
        Set(value As String)
            _SQLServer = value
        End Set
    End Property

    Private _SQLDatabase As String = "SOLROTIATools"
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLDATABASE")>
    <Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property SQLDatabase As String
        Get
            Return _SQLDatabase
        End Get
        Set(value As String)
            _SQLDatabase = value
        End Set
    End Property

    Private _IntegratedSecurity As Boolean = True
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY")>
    <Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(3)>
    Public Property IntegratedSecurity As Boolean
        Get
            Return _IntegratedSecurity
        End Get
        Set(value As Boolean)
            _IntegratedSecurity = value
        End Set
    End Property

    Private _SQLUser As String = ""
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLUSER")>
    <Description("GLOBAL_XML_SQLUSER_DESCRIPTION")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property SQLUser As String
        Get
            Return _SQLUser
        End Get
        Set(value As String)
            _SQLUser = value
        End Set
    End Property

    ''' <summary>
    ''' PasswordPropertyText masks the value in property editors that honour System.ComponentModel
    ''' attributes; the stored string itself is plain.
    ''' </summary>
    Private _SQLPwd As String = ""
    <CategoryOrder("Global_Category_Input_Sql", 1)>
    <DisplayName("GLOBAL_XML_SQLPASSWORD")>
    <Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION")>
    <PropertyOrder(5)>
    <Variable(False)>
    <PasswordPropertyText(True)>
    Public Property SQLPwd As String
        Get
            Return _SQLPwd
        End Get
        Set(value As String)
            _SQLPwd = value
        End Set
    End Property

#Region "EPDM General properties"


    ''' <summary>
    ''' The default is literal text; Run passes it through context.Variable.Resolve before use, like
    ''' every other string setting.
    ''' </summary>
    Private _GUID As String = "%GUID%"
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("Global_SolrotiaTaskId_Description")>
    <DefaultValue("%GUID%")>
    <PropertyOrder(1)>
    <Variable(False)>
    Public Property GUID() As String
        Get
            Return Me._GUID
        End Get
        Set(ByVal value As String)
            Me._GUID = value
        End Set
    End Property

    Private _DPSGUID As String = ""
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XMLEXPORT_DPSGUID")>
    <Description("GLOBAL_XMLEXPORT_DPSGUID_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property DPSGUID As String
        Get
            Return _DPSGUID
        End Get
        Set(value As String)
            _DPSGUID = value
        End Set
    End Property

    Private _MetaDataTable As String = "MetaData"
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XML_METADATA_TABLE")>
    <Description("EPDM_XML_METADATA_TABLE_DESCRIPTION")>
    <PropertyOrder(3)>
    <Required>
    <Variable(False)>
    Public Property MetaDataTable As String
        Get
            Return _MetaDataTable
        End Get
        Set(value As String)
            _MetaDataTable = value
        End Set
    End Property

    Private _ExportMarker As String = ""
    <CategoryOrder("Global_Category_Input", 2)>
    <DisplayName("EPDM_XMLEXPORT_EXPORTMARKER")>
    <Description("EPDM_XMLEXPORT_EXPORTMARKER_DESCIRPTION")>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property ExportMarker As String
        Get
            Return _ExportMarker
        End Get
        Set(value As String)
            _ExportMarker = value
        End Set
    End Property

#End Region

    Private _XMLDirectory As String = ""
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("EPDM_XML_OUTPUT_FILE")>
    <Description("EPDM_XML_OUTPUT_FILE_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property XMLDirectory As String
        Get
            Return _XMLDirectory
        End Get
        Set(value As String)
            _XMLDirectory = value
        End Set
    End Property

#End Region

#Region "Run"
    ''' <summary>
    ''' The order is fixed: resolve settings, ensure the output folder, validate required values,
    ''' check the database, confirm a matching metadata row, read the rows, group them by DPSGUID,
    ''' then write. Any failure is logged in full at Critical level and rethrown as an
    ''' ApplicationException carrying only the message.
    ''' </summary>
    Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        _context = context
        Try
            _sFolderPath = context.Variable.Resolve(XMLDirectory)


            Dim sSQLServer = context.Variable.Resolve(SQLServer)
            Dim sSQLDatabase = context.Variable.Resolve(SQLDatabase)
            Dim sSQLUser = context.Variable.Resolve(SQLUser)
            Dim sSQLPwd = context.Variable.Resolve(SQLPwd)
            _sSQLMetaDataTable = context.Variable.Resolve(MetaDataTable)
            _sGUID = context.Variable.Resolve(GUID)
            _sDPSGUID = context.Variable.Resolve(DPSGUID)
            _msExportMarker = context.Variable.Resolve(ExportMarker)


            'Checkfolder
            Try
                ' The resolved folder is created if it does not exist.
                If Not Directory.Exists(_sFolderPath) Then
                    Directory.CreateDirectory(_sFolderPath)
                End If
            Catch ex As Exception
                ' Any failure to check or create the folder is replaced by the localized message,
                ' so the underlying exception detail is dropped here.
                Throw New ApplicationException(My.Resources.Language.EPDM_XML_OUTPUT_FOLDER_NOT_EXISTING)
            End Try

            'Check SQl input
            If sSQLServer.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
            End If
            If sSQLDatabase.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
            End If
            ' IntegratedSecurity is used as set, without variable resolution, and user and
            ' password are required only when it is False.
            If IntegratedSecurity = False Then
                If sSQLUser.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
                End If
                If sSQLPwd.Trim = String.Empty Then
                    Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
                End If
            End If
            If _sSQLMetaDataTable.Trim = String.Empty Then
                Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
            End If

            'Guid query
            If (_sGUID.Trim = String.Empty And _sDPSGUID.Trim = String.Empty) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId_AND_NO_DPSGUID)
            End If




            Dim sqlutilDatabaseExist As New SqlUtil(sSQLServer, sSQLDatabase, sSQLUser, sSQLPwd, IntegratedSecurity)
            ' The database must exist before any table is queried; the message is formatted with
            ' the database name first and the server second.
            If sqlutilDatabaseExist.CheckDatabaseExists = False Then
                Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_DATABASE_NOT_EXISTS, sSQLDatabase, sSQLServer))
            End If

            Dim sqlutil As New SqlUtil(sSQLServer, sSQLDatabase, sSQLUser, sSQLPwd, IntegratedSecurity)

            ' The existence check follows the same three cases as the filter below: both
            ' identifiers must match the same row, or else whichever single one is non-empty. For
            ' example, GUID "a" with DPSGUID "" runs only the GUID query and fails with the
            ' task-id message when it returns no rows.
            If (_sDPSGUID.Trim <> String.Empty And _sGUID.Trim <> String.Empty) Then
                Dim result = sqlutil.Read("select Top(1) * FROM " & _sSQLMetaDataTable & " where [GUID]='" & SqlEscape(_sGUID) & "' and [DPSGUID]='" & SqlEscape(_sDPSGUID) & "'", False)
                If result.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_WITH_DPSGUID_DIDNT_EXIST)
                End If
            ElseIf _sGUID.Trim <> String.Empty Then
                Dim result = sqlutil.Read("select Top(1) * FROM " & _sSQLMetaDataTable & " where [GUID]='" & SqlEscape(_sGUID) & "'", False)
                If result.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_SOLROTIATaksID_DIDNT_EXIST)
                End If
            ElseIf _sDPSGUID.Trim <> String.Empty Then
                Dim result = sqlutil.Read("select Top(1) * FROM " & _sSQLMetaDataTable & " where [DPSGUID]='" & SqlEscape(_sDPSGUID) & "'", False)
                If result.Rows.Count = 0 Then
                    Throw New ApplicationException(My.Resources.Language.EPDM_XML_EXPORT_DPSGUID_DIDNT_EXIST)
                End If
            End If

            ' Chooses the filter for the rows to export: DPSGUID only when GUID is blank, GUID
            ' only when DPSGUID is blank, otherwise both. The blank-both case was rejected above.
            Dim sAddtionalWhere As String = String.Empty
            If _sGUID.Trim = String.Empty Then
                sAddtionalWhere = "where DPSGUID='" & SqlEscape(_sDPSGUID) & "'"
            ElseIf _sDPSGUID.Trim = String.Empty Then
                sAddtionalWhere = "where GUID='" & SqlEscape(_sGUID) & "'"
            ElseIf (_sDPSGUID.Trim <> String.Empty And _sGUID.Trim <> String.Empty) Then
                sAddtionalWhere = "where [GUID]='" & SqlEscape(_sGUID) & "' and [DPSGUID]='" & SqlEscape(_sDPSGUID) & "'"
            End If

            Dim resultMetaDataEntriesToProcess = sqlutil.Read("select * from [" & _sSQLMetaDataTable & "] " & sAddtionalWhere, False)

            Dim sAdditionalFilter As String = String.Empty
            'Guid query
            If _sGUID.Trim <> String.Empty Then
                sAdditionalFilter = "where [GUID]='" & SqlEscape(_sGUID) & "'"
            End If

            'Query MetaData
            Dim resultMetaDataAll = sqlutil.Read("select * from [" & _sSQLMetaDataTable & "] " & sAdditionalFilter, False)

            Dim key = ""
            Dim guidsToProcess As New Dictionary(Of String, XMLInfo)

            'Create all XMLs for each DPSGUID
            For Each row As DataRow In resultMetaDataEntriesToProcess.Rows
                ' A DBNull DPSGUID becomes an empty string and is grouped under that key like any
                ' other value.
                key = row.Item("DPSGUID").ToString
                ' Repeated DPSGUID values are harmless, because CreateXMLs keeps only the first
                ' entry per key. Three rows with DPSGUIDs x, x and y yield two dictionary entries.
                CreateXMLs(sqlutil, key, guidsToProcess)
            Next

            WriteXMLs(resultMetaDataEntriesToProcess, guidsToProcess)

        Catch ex As Exception
            context.Log(IRunContext.LogLevel.Critical, ex.ToString)
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one XMLInfo per distinct parentGuid to the shared dictionary. When no parent/child
    ''' table name is set, the entry carries Nothing instead of a table.
    ''' </summary>
    Private Sub CreateXMLs(db As SqlUtil, parentGuid As String, ByRef guidsToProcess As Dictionary(Of String, XMLInfo))

        Dim tableParentChild As DataTable = Nothing

        If Not _sSQLParentChildTable = String.Empty Then

            ' Each filter adds the task GUID when one was given, so child rows from other tasks
            ' that share the same parent DPSGUID are excluded.
            Dim where1 As String = "where DPSGUIDParent = '" & SqlEscape(parentGuid) & "'"
            If Not _sGUID.Trim = String.Empty Then
                where1 = where1 & " AND GUID='" & SqlEscape(_sGUID) & "'"
            End If

            tableParentChild = db.Read("select * from [" & _sSQLParentChildTable & "] " & where1, False)

            Dim where2 As String = "where DPSGUIDParent = '" & SqlEscape(parentGuid) & "'"
            If Not _sGUID.Trim = String.Empty Then
                where2 = where2 & " AND GUID='" & SqlEscape(_sGUID) & "'"
            End If

            Dim tableParentChildParent As DataTable = db.Read("select * from [" & _sSQLParentChildTable & "] " & where2, False)
            ' The first row of the second query is copied by value into a new row of the first
            ' table and inserted at index 0, so that row always leads the table passed to XMLInfo.
            ' NewRow on the first table keeps the column layout identical.
            If tableParentChildParent.Rows.Count > 0 Then
                Dim rowParent As DataRow = tableParentChild.NewRow()
                rowParent.ItemArray = tableParentChildParent.Rows(0).ItemArray
                tableParentChild.Rows.InsertAt(rowParent, 0)
            End If
        End If

        ' Only the first call for a key records its table; later calls for the same DPSGUID still
        ' query the database but their results are discarded.
        If Not guidsToProcess.Keys.Contains(parentGuid) Then
            guidsToProcess.Add(parentGuid, New XMLInfo(parentGuid, tableParentChild))
        End If

    End Sub

    Friend MustOverride Sub WriteXMLs(resultMetaDataEntriesToProcess As DataTable, guidsToProcess As Dictionary(Of String, XMLInfo))

    ''' <summary>
    ''' Returns the type a value must be converted to for prop. For a Nullable(Of Integer) property
    ''' this is Integer, for a non-nullable property it is the declared type, and for a Nothing prop
    ''' it is Nothing.
    ''' </summary>
    Friend Function GetTypeOfProperty(prop As PropertyInfo) As Type
        Dim result As Type = Nothing

        If Not prop Is Nothing Then
            result = Nullable.GetUnderlyingType(prop.PropertyType)
            If result Is Nothing Then result = prop.PropertyType
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the column value from the first row whose DPSGUID equals SOLROTIAGuid. It gives
    ''' Nothing when the column is absent or no row matches, but a database null comes back as
    ''' DBNull.Value rather than Nothing.
    ''' </summary>
    Friend Function GetValueMetaDataTable(resultMetaData As DataTable, SOLROTIAGuid As String, columnName As String) As Object

        Dim resultMetaDaSolrotiaTaskId = resultMetaData.Select("DPSGUID='" & SqlEscape(SOLROTIAGuid) & "'")

        If Not resultMetaData.Columns.Contains(columnName) Then
            Return Nothing
        End If

        If resultMetaDaSolrotiaTaskId.Count < 1 Then
            Return Nothing
        End If

        Return resultMetaDaSolrotiaTaskId(0)(columnName)
    End Function

    ''' <summary>
    ''' Doubles single quotes so that a value can sit inside a quoted SQL literal, turning a'b into
    ''' a''b. A Nothing value is returned unchanged.
    ''' </summary>
    Friend Function SqlEscape(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

#End Region

End Class
''' <summary>
''' The attribute registers this subclass as an action; its WriteXMLs writes one XML file per
''' dictionary entry.
''' </summary>
<Action("{7D4185B7-B8F7-4595-8922-6E35A913DAD3}", Name:="LANDETRA_PROJECT_XML_Export",
    Title:="LANDETRA_PROJECT_XML_EXPORT_TITLE",
    Description:="LANDETRA_PROJECT_XML_EXPORT_DESCRIPTION",
    Category:="Global_Category_XmlExport", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class LANDETRA_Project_XML_Export
    Inherits XML_Export

    Friend Overrides Sub WriteXMLs(resultMetaDataEntriesToProcess As DataTable, guidsToProcess As Dictionary(Of String, XMLInfo))
        Dim iPartlistIndex As Integer = 0
        For Each item In guidsToProcess
            ' The file name uses the run-wide GUID and DPSGUID plus a running index, not the
            ' entry's own key. With GUID "g1", a blank DPSGUID and two entries, the files are
            ' g1__0.xml and g1__1.xml, numbered in dictionary enumeration order.
            Dim sFilePath As String = Path.Combine(_sFolderPath, _sGUID & "_" & _sDPSGUID & "_" & iPartlistIndex.ToString & ".xml")
            WriteBOMXML(sFilePath, resultMetaDataEntriesToProcess, item.Value.DPSGUID)
            iPartlistIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' The entry's DPSGUID is used only for the export-marker lookup; the XML body is built from
    ''' every row of resultMetaData.
    ''' </summary>
    Private Sub WriteBOMXML(sFilePath As String, resultMetaData As DataTable, ParentGUID As String)
        'Check if we should export this
        If Not _msExportMarker = String.Empty Then
            ' A missing marker column or a missing row yields Nothing, and the file is then
            ' written. A present value must convert to exactly 1: "1" exports, "0" or "2" skip,
            ' while text such as "yes" or a DBNull skip through the catches. A number outside the
            ' Int16 range raises OverflowException, which is not caught here.
            Dim oExport As Object = GetValueMetaDataTable(resultMetaData, ParentGUID, _msExportMarker)
            If Not oExport Is Nothing Then
                Try
                    If Convert.ToInt16(oExport) <> 1 Then
                        Return
                    End If
                Catch ex As FormatException
                    Exit Sub
                Catch ex As InvalidCastException
                    Exit Sub
                End Try
            End If
        End If

        Dim metaDataRoot As New LANDETRA_Project.METADATA

        Dim metaDataName As LANDETRA_Project.METADATAProperty

        Dim metaDataColumnsNames = New List(Of String)

        'The first two columns (DPSTAKID, VAULTGUID) are skipped
        Dim iAdditionalColumns = 2

        ' The loop collects the names of the columns after the two skipped ones. With five
        ' columns, y runs from 0 to 2 and takes the names of columns 2, 3 and 4.
        For y As Integer = 0 To resultMetaData.Columns.Count - iAdditionalColumns - 1
            metaDataColumnsNames.Add(resultMetaData.Columns(y + iAdditionalColumns).ColumnName)
        Next

        ' Each row appends one property per collected column, flattened into a single
        ' PropertiesCollection, so three rows with three columns produce nine entries.
        For r As Integer = 0 To resultMetaData.Rows.Count - 1

            Dim currentRow As DataRow = resultMetaData.Rows(r)

            For Each currentField As String In metaDataColumnsNames
                metaDataName = New LANDETRA_Project.METADATAProperty()

                metaDataName.UserPropName = currentField
                Dim getPI As PropertyInfo = metaDataName.GetType.GetProperty("Value")
                Dim tToConvert As Type = GetTypeOfProperty(getPI)

                ' The cell is converted to the Value property's declared type, with any Nullable
                ' wrapper removed, and then turned into text. A cell that cannot be converted
                ' throws, and the exception ends the run through Run's catch.
                metaDataName.Value = Convert.ChangeType(currentRow.Item(currentField), tToConvert).ToString

                metaDataRoot.PropertiesCollection.Add(metaDataName)
            Next
        Next

        'Save it
        Dim oRet As Exception = Nothing
        ' SaveToFile reports failure through oRet rather than by throwing, so the error is
        ' rethrown here explicitly. The file is encoded as big-endian UTF-16.
        metaDataRoot.SaveToFile(sFilePath, Text.Encoding.BigEndianUnicode, oRet)
        If Not oRet Is Nothing Then
            Throw oRet
        Else
            _context.Log(IRunContext.LogLevel.Information, String.Format("XML gespeichert: {0}", sFilePath))
        End If

    End Sub

End Class
