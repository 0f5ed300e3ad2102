' Imports every worksheet of an Excel workbook into two database tables, MetaData and ParentChild,
' tagging all rows with one task id. ExcelImport.Run first checks its inputs: the task id, the
' datasource variable and that the file exists. It then resolves two alias sets and refuses a task
' id already present in either table. For each sheet it finds the used area with GetLastUsedRow,
' loads it into a DataTable (naming columns A, B, C… when there is no header row) and passes it to
' ImportSheetDataTables, which fills empty schema tables that are then inserted.
' MetaDataParentChild pairs a MetaData row with a ParentChild row, and TempDBInformation collects
' attribute column names from such tables.
#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Globalization
Imports System.IO
Imports SpreadsheetGear
Imports SpreadsheetGear.Data
Imports QuateTor.Interfaces

#End Region


''' <summary>
''' Pairs a MetaData row (md) with a ParentChild row (pc) so callers can read or write fields on
''' either row by name through one default indexer.
''' </summary>
Public Class MetaDataParentChild

    Private _md As DataRow = Nothing

    Private _pc As DataRow = Nothing

    Public ReadOnly Property md As DataRow
        Get
            Return _md
        End Get
    End Property

    Public ReadOnly Property pc As DataRow
        Get
            Return _pc
        End Get
    End Property

    Public Sub New(md As DataRow, pc As DataRow)
        Me._md = md
        Me._pc = pc
    End Sub

    ''' <summary>
    ''' Reads md directly without the indexer's guards, so md must be set and must have a DPSGUID
    ''' column; the two properties below need the same of pc.
    ''' </summary>
    Public ReadOnly Property SolrotiaGuid As String
        Get
            Return md("DPSGUID").ToString()
        End Get
    End Property

    Public ReadOnly Property SolrotiaGuidParent As String
        Get
            Return pc("DPSGUIDParent").ToString()
        End Get
    End Property

    Public ReadOnly Property SolrotiaGuidChild As String
        Get
            Return pc("DPSGUIDChild").ToString()
        End Get
    End Property

    ''' <summary>
    ''' The parentchild flag selects pc instead of md. A read returns defaultvalue when the row is
    ''' Nothing, when the field lookup throws (the exception is swallowed), or when the value
    ''' converts to an empty string. DBNull converts to an empty string, so obj("Name", True, "x")
    ''' on a pc whose Name is DBNull returns "x".
    ''' </summary>
    Default Public Property Data(field As String, Optional parentchild As Boolean = False, Optional defaultvalue As String = "") As String
        Get
            Dim dr As DataRow

            If parentchild Then
                dr = pc
            Else
                dr = md
            End If

            If Not dr Is Nothing Then
                Try
                    Dim value As String = dr(field).ToString()

                    If String.IsNullOrEmpty(value) Then
                        Return defaultvalue
                    End If

                    Return value
                Catch
                End Try
            End If

            Return defaultvalue
        End Get
        Set(value As String)
            Dim dr As DataRow

            If parentchild Then
                dr = pc
            Else
                dr = md
            End If

            ' A write silently does nothing when the row is Nothing or the assignment throws, for
            ' example on an unknown column or an incompatible value; defaultvalue plays no part
            ' here.
            If Not dr Is Nothing Then
                Try
                    dr(field) = value
                Catch
                End Try
            End If
        End Set
    End Property

End Class

''' <summary>
''' Importiert eine Excel-Datei
''' </summary>
<[Action]("{4EE550C9-7147-4A60-87C1-6B81B8FBCFA1}", Name:="Excel_Import", Title:="EXCEL_IMPORT_TITLE", Description:="EXCEL_IMPORT_DESCRIPTION", Category:="EXCEL_IMPORT_CATEGORY", Position:=2, AllowSubAction:=False, UseTimeout:=True)>
Public Class ExcelImport
    Implements IAction

    ''' <summary>
    ''' Both constants hold the same alias name. It is the default text of both alias properties and
    ''' also the alias whose mapped column receives the 1-based Excel row number.
    ''' </summary>
    Private Const CMetaDataAliasList As String = "SOLROTIARow"

    Private Const CParentChildAliasList As String = "SOLROTIARow"

    ''' <summary>
    ''' Executes Action
    ''' </summary>
    ''' <param name="context">The context.</param>
    ''' <param name="options">The options.</param>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim aliasSetMetaData As AliasSetsUtil.AliasSet = Nothing
        Dim aliasSetParentChild As AliasSetsUtil.AliasSet = Nothing

        ' A culture with an empty name is treated as no culture at all, so the workbook is later
        ' opened with the GetWorkbook overload that takes no culture.
        If Me.Culture IsNot Nothing AndAlso String.IsNullOrEmpty(Me.Culture.Name) Then
            Me.Culture = Nothing
        End If

        ' The resolved task id is written to the GUID column of every row created, so it must not
        ' be empty.
        Dim solrotiaTaskId As String = context.Variable.Resolve(Me.SolrotiaTaskId)

        If String.IsNullOrEmpty(solrotiaTaskId) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
        End If

        ' Datasource names a variable that holds a dictionary of connection settings;
        ' SqlUtil.CheckDatasource must accept that dictionary before any SQL runs.
        Dim datasource As Dictionary(Of String, Object) = context.Variable.[Get](Me.Datasource)

        If datasource Is Nothing OrElse SqlUtil.CheckDatasource(datasource) = False Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If

        Dim excelFile As String = context.PathCompletion(context.Variable.Resolve(Me.ExcelFile))

        If Not File.Exists(excelFile) Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileDoesNotExisit, excelFile))
        End If

        Try
            Dim sqlHelper As New SqlUtil(datasource)

            ' The MetaData alias set is resolved first and the ParentChild set second. Each
            ' failure result has its own message, and the import goes on only when both calls
            ' succeed. The not-found messages quote only the first line of the alias text.
            Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.MetaDataAlias, aliasSetMetaData)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)

                Case AliasSetsUtil.Result.AliasSetNotFound
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(Me.MetaDataAlias, vbNewLine).First()))

                Case Else
                    Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.ParentChildAlias, aliasSetParentChild)
                        Case AliasSetsUtil.Result.NoAliasSet
                            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)

                        Case AliasSetsUtil.Result.NoAlias
                            Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)

                        Case AliasSetsUtil.Result.AliasSetNotFound
                            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(Me.ParentChildAlias, vbNewLine).First()))

                        Case Else
                            ' If the task id already appears in MetaData or ParentChild, the
                            ' import stops, so rows from two imports never share a GUID. Single
                            ' quotes are doubled so the id stays a valid SQL literal.
                            If sqlHelper.Read(String.Format("SELECT TOP(1) * FROM MetaData WHERE [{0}]='{1}'", "GUID", solrotiaTaskId.Replace("'", "''")), False).Rows.Count > 0 Then
                                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
                            End If
                            If sqlHelper.Read(String.Format("SELECT TOP(1) * FROM ParentChild WHERE [{0}]='{1}'", "GUID", solrotiaTaskId.Replace("'", "''")), False).Rows.Count > 0 Then
                                Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_SOLROTIATaksID_ALLREADY_USED)
                            End If


                            Dim book As IWorkbook = If(Me.Culture Is Nothing, SpreadsheetGear.Factory.GetWorkbook(excelFile), SpreadsheetGear.Factory.GetWorkbook(excelFile, Me.Culture))

                            ' Sheets are processed one after another; each sheet's rows are
                            ' inserted at the end of its own iteration, before the next sheet is
                            ' read.
                            For i As Integer = 0 To book.Worksheets.Count - 1
                                Dim sheet = book.Worksheets(i)

                                If sheet Is Nothing Then
                                    Throw New ApplicationException("ExcelFileReader_Sheetname_NotExistingError")
                                End If

                                Dim firstRowIndex = 0
                                Dim firstColumnIndex = 0
                                Dim lastRowIndex = 0
                                Dim lastColumnIndex = 0

                                ' Both indices start at 0 and are raised to the furthest non-empty
                                ' cell, so an empty sheet yields the single-cell range A1.
                                GetLastUsedRow(sheet, lastRowIndex, lastColumnIndex)

                                ' The range always starts at A1, so any leading empty rows and
                                ' columns become part of the DataTable.
                                Dim range = sheet.Range(firstRowIndex, firstColumnIndex, lastRowIndex, lastColumnIndex)

                                Dim flags = SpreadsheetGear.Data.GetDataFlags.None

                                If Me.NoColumnTypes Then
                                    flags = flags Or GetDataFlags.NoColumnTypes
                                End If

                                If Me.FormattedText Then
                                    flags = flags Or GetDataFlags.FormattedText
                                End If

                                Dim dt As DataTable

                                ' With headers, the first row supplies the column names. Without
                                ' them, every row is data and the columns are renamed A, B, C…, so
                                ' alias entries can refer to column letters.
                                If Me.FirstLineAreColumnHeaders Then
                                    dt = range.GetDataTable(flags)
                                Else
                                    dt = range.GetDataTable(flags Or GetDataFlags.NoColumnHeaders)
                                    InsertColumnNamesToDataTable(dt)
                                End If

                                ' WHERE 1=0 returns no rows, only the schema. Fresh empty tables
                                ' are made for each sheet, so each Insert carries only that
                                ' sheet's rows.
                                Dim tableMetaData = sqlHelper.Read("SELECT * FROM MetaData WHERE 1=0", False)
                                Dim tableParentChild = sqlHelper.Read("SELECT * FROM ParentChild WHERE 1=0", False)

                                ' The sheet name is passed as the parentguid argument. It becomes
                                ' the DPSGUID of the sheet's own MetaData row and the
                                ' DPSGUIDParent of every ParentChild row from that sheet.
                                ImportSheetDataTables(dt, tableMetaData, aliasSetMetaData, tableParentChild, aliasSetParentChild, solrotiaTaskId, sheet.Name)

                                sqlHelper.Insert(tableMetaData)
                                sqlHelper.Insert(tableParentChild)
                            Next
                            book.Close()
                    End Select
            End Select
        Catch ex As Exception
            ' Every failure inside the Try, including the alias and duplicate-id messages above,
            ' is rethrown as a new ApplicationException that keeps only the message text.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds rows in memory only; the caller inserts them. It writes one MetaData row for the
    ''' sheet, then for each Excel row a MetaData row plus a ParentChild row that links that row to
    ''' the sheet. A sheet "Parts" with 3 data rows yields 4 MetaData rows and 3 ParentChild rows,
    ''' all with GUID set to taskGuid.
    ''' </summary>
    Private Sub ImportSheetDataTables(dtExcel As DataTable, dtMetaData As DataTable, aliasMetaData As AliasSetsUtil.AliasSet, dtParentChild As DataTable, aliasParentChild As AliasSetsUtil.AliasSet, taskGuid As String, parentguid As String)
        Dim drMetaData As DataRow
        Dim drParentChild As DataRow

        ' The sheet-level row gets only GUID and DPSGUID; its other columns keep their defaults.
        drMetaData = dtMetaData.NewRow()
        drMetaData("GUID") = taskGuid
        drMetaData("DPSGUID") = parentguid
        dtMetaData.Rows.Add(drMetaData)

        For i As Integer = 0 To dtExcel.Rows.Count - 1
            Dim drExcel As DataRow = dtExcel.Rows(i)

            drMetaData = dtMetaData.NewRow()

            drMetaData("GUID") = taskGuid
            ' A new GUID for each Excel row is reused below as DPSGUIDChild; it is what joins the
            ' MetaData row to its ParentChild row.
            drMetaData("DPSGUID") = Guid.NewGuid().ToString()

            drParentChild = dtParentChild.NewRow()
            drParentChild("GUID") = taskGuid
            drParentChild("DPSGUIDParent") = parentguid
            drParentChild("DPSGUIDChild") = drMetaData("DPSGUID")

            ' Each Excel column is copied into the database column its alias maps to in each set.
            ' One column may land in both tables, and columns with no alias are dropped. Values
            ' are assigned as Object, so they must fit the target column's type.
            For Each dc As DataColumn In dtExcel.Columns
                Dim name As String = dc.ColumnName
                Dim value As Object = drExcel(name)

                If aliasMetaData.Contains(name) Then
                    drMetaData(aliasMetaData.Attribute(name)) = value
                End If


                If aliasParentChild.Contains(name) Then
                    drParentChild(aliasParentChild.Attribute(name)) = value
                End If
            Next

            ' Write Excel Row in MetaData if SOLROTIARow Alias exists
            If aliasMetaData.Contains(CMetaDataAliasList) Then
                ' The number counts data rows from 1. With a header row, the first data row (Excel
                ' row 2) gets 1.
                drMetaData(aliasMetaData.Attribute(CMetaDataAliasList)) = i + 1
            End If

            ' Write Excel Row in ParentChild if SOLROTIARow Alias exists
            If aliasParentChild.Contains(CParentChildAliasList) Then
                drParentChild(aliasParentChild.Attribute(CParentChildAliasList)) = i + 1
            End If

            dtMetaData.Rows.Add(drMetaData)
            dtParentChild.Rows.Add(drParentChild)
        Next
    End Sub

    Private Sub InsertColumnNamesToDataTable(dt As DataTable)
        For i As Integer = 0 To dt.Columns.Count - 1
            ' Columns are named by 1-based position: index 0 becomes A and index 26 becomes AA.
            dt.Columns(i).ColumnName = GetExcelColumnName(i + 1)
        Next
    End Sub

    ''' <summary>
    ''' Converts a 1-based number to Excel column letters. Tracing 28: (28-1) Mod 26 = 1 gives "B"
    ''' and the dividend becomes 1; then 0 Mod 26 = 0 prepends "A", giving "AB". A value of zero or
    ''' less returns an empty string.
    ''' </summary>
    Private Function GetExcelColumnName(columnNumber As Integer) As String
        Dim dividend As Integer = columnNumber
        Dim columnName As String = String.Empty
        Dim modulo As Integer

        While dividend > 0
            modulo = (dividend - 1) Mod 26
            columnName = Convert.ToChar(65 + modulo).ToString() & columnName
            dividend = ((dividend - modulo) \ 26)
        End While

        Return columnName
    End Function

    ''' <summary>
    ''' Gets the last used row.
    ''' </summary>
    ''' <param name="sheet">The sheet.</param>
    ''' <param name="lastRowIndex">Last index of the row.</param>
    ''' <param name="lastColumnIndex">Last index of the column.</param>
    Private Sub GetLastUsedRow(sheet As IWorksheet, ByRef lastRowIndex As Long, ByRef lastColumnIndex As Long)
        Dim emptyRowLoop As Integer = 0
        Dim emptyColumnLoop As Integer

        For row = 0 To 1048575
            emptyColumnLoop = 0

            For column = 0 To 16383
                If sheet.Cells(row, column).Value IsNot Nothing Then
                    If lastColumnIndex <= column Then
                        lastColumnIndex = column
                    End If

                    If lastRowIndex <= row Then
                        lastRowIndex = row
                    End If


                    emptyColumnLoop = 0
                    emptyRowLoop = 0
                Else
                    emptyColumnLoop += 1
                End If

                ' Within one row, the scan stops after more than 50 consecutive empty cells. With
                ' values only in columns 0 and 60, the counter reaches 51 at column 51, so column
                ' 60 is never seen.
                If emptyColumnLoop > 50 Then
                    Exit For
                End If
            Next

            ' Each row below the last row found so far adds to emptyRowLoop, and any value found
            ' resets it. If data ends at row 10, rows 11 through 61 raise the counter to 51 and
            ' the scan ends. Leading empty rows count the same way, so data starting at row 52 or
            ' later is not found.
            If lastRowIndex < row Then
                emptyRowLoop += 1
            End If

            If emptyRowLoop > 50 Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The value may contain variables; Run resolves them and completes the path before checking
    ''' that the file exists.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("EXCEL_IMPORT_FILE")>
    <Description("EXCEL_IMPORT_FILE_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(False)>
    Public Property ExcelFile As String = ""

    ''' <summary>
    ''' Resolved at run time and required to be non-empty and unused in both target tables.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("Global_SolrotiaTaskId_Description")>
    <PropertyOrder(2)>
    <Required()>
    <Variable(False)>
    Public Property SolrotiaTaskId As String = ""

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(3)>
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' Alias text passed to AliasSetsUtil.GetAliasSet together with UseAliasSets; its first line
    ''' appears in the not-found error message.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("ExcelImport_MetaDataAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(4)>
    <Variable(False)>
    Public Property MetaDataAlias As String = CMetaDataAliasList

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("ExcelImport_ParentChildAlias_Description")>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <PropertyOrder(5)>
    <Variable(False)>
    Public Property ParentChildAlias As String = CParentChildAliasList

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("EXCEL_IMPORT_FIRSTLINEISHEADER")>
    <Description("EXCEL_IMPORT_FIRSTLINEISHEADER_DESCRIPTION")>
    <DefaultValue(True)>
    <PropertyOrder(1)>
    Public Property FirstLineAreColumnHeaders As Boolean = True

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ExcelImport_NoColumnTypes_DisplayName")>
    <Description("ExcelImport_NoColumnTypes_Description")>
    <DefaultValue(False)>
    <PropertyOrder(2)>
    Public Property NoColumnTypes As Boolean = False

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ExcelImport_FormattedText_DisplayName")>
    <Description("ExcelImport_FormattedText_Description")>
    <DefaultValue(False)>
    <PropertyOrder(3)>
    Public Property FormattedText As Boolean = False

    ''' <summary>
    ''' Used only when it has a non-empty name; it is then passed to GetWorkbook when the file is
    ''' opened.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Second)>
    <DisplayName("ExcelImport_Culture_DisplayName")>
    <Description("ExcelImport_Culture_Description")>
    <DefaultValue(False)>
    <PropertyOrder(4)>
    Public Property Culture As CultureInfo = Nothing

    ''' <summary>
    ''' Holds the name of the variable that contains the connection dictionary, not the connection
    ''' settings themselves.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Third)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required()>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

End Class

Public Class TempDBInformation
    Public Const DPSGUID As String = "DPSGUID"
    Public Const DPSGUIDParent As String = "DPSGUIDParent"
    Public Const DPSGUIDChild As String = "DPSGUIDChild"

    ''' <summary>
    ''' Collects column names by position: it skips the first two MetaData columns and, unless
    ''' OnlyFromMetaDataTable is set, the first three columns of the second table, and appends names
    ''' not already listed, keeping their order. For example, MetaData columns GUID, DPSGUID, Name
    ''' and second-table columns GUID, DPSGUIDParent, DPSGUIDChild, Name, Qty give Name, Qty. A
    ''' table with fewer columns than are skipped contributes nothing.
    ''' </summary>
    Public Shared Function GetTempDBAttributeNames(ByVal resultMetaData As DataTable, ByVal resultBomEntries As DataTable, ByVal OnlyFromMetaDataTable As Boolean) As List(Of String)
        Dim idx As Integer
        Dim tmpAttributName As String

        ' Get TempDB Attribute from MetaData table
        Dim liTmpDBAttributName As New List(Of String)
        idx = 2
        For i As Integer = 0 To resultMetaData.Columns.Count - idx - 1
            liTmpDBAttributName.Add(resultMetaData.Columns(i + idx).ColumnName)
        Next

        ' Get missing columns from bom entries datatable
        If OnlyFromMetaDataTable = False Then
            idx = 3
            For i As Integer = 0 To resultBomEntries.Columns.Count - idx - 1
                tmpAttributName = resultBomEntries.Columns(i + idx).ColumnName
                If liTmpDBAttributName.Contains(tmpAttributName) = False Then
                    liTmpDBAttributName.Add(tmpAttributName)
                End If
            Next
        End If

        Return liTmpDBAttributName
    End Function
End Class
