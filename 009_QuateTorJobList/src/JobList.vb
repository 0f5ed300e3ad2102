Imports SOLROTIA.FrameWork.Common
Imports System.IO

''' <summary>
''' Holds the shared job definitions, connection types, grid columns and property-to-column mappings
''' that are loaded from the settings database. It also builds the grid DataTables for pending,
''' outstanding and completed job rows. Initialize must run first, because Columns and
''' PropertiesToColumns stay Nothing until it has loaded them.
''' </summary>
Public Class JobList

#Region "Constants: Jobs table, Settings table"
    ''' <summary>
    ''' Each row is a client job request. Rows whose JobId is still NULL have not been sent to the
    ''' JOBLIST table yet. Its columns outside DataSourceJobList.StandardTableColumns are what
    ''' PropertiesToColumns maps.
    ''' </summary>
    Public Const CJobListFilesTable As String = "JobList_Files"
    ''' <summary>
    ''' Each job definition is stored here as XML in the Data column, keyed by GUID. Name and
    ''' Description are kept as plain columns so Initialize can order by Name.
    ''' </summary>
    Private Const CJobListJobsTable As String = "JobList_Jobs"
    ''' <summary>
    ''' Holds one XML document per key. The GUID column holds the fixed keys "Columns",
    ''' "Connectiontypes" and "PropertiesToColumns" instead of a real GUID.
    ''' </summary>
    Private Const CJobListSettingsTable As String = "JobList_Settings"
#End Region

    ''' <summary>
    ''' Prefix for grid columns that show parameter values by alias. For example, alias "Customer"
    ''' becomes grid column "JobList_Column_Parameter_Customer", and the update routines strip the
    ''' prefix again to get the alias back.
    ''' </summary>
    Public Const CColumnInternParameterAlias As String = "JobList_Column_Parameter_"

    ''' <summary>
    ''' Table a job is inserted into when it is sent. The read functions join its JOB_ID back to the
    ''' JobId column of the files table.
    ''' </summary>
    Public Const CQuateTorServerTable As String = "JOBLIST"


#Region "Members: JobdefinitionList"
    ''' <summary>
    ''' Shared by the whole process. Initialize fills it in name order, and SaveJob and DeleteFromDb
    ''' change it, matching jobs by GUID without regard to case.
    ''' </summary>
    Public Shared Jobs As New List(Of Job)
    ''' <summary>
    ''' GetConnectiontypes replaces this list with a new instance rather than clearing it, so
    ''' references taken before Initialize keep the old list.
    ''' </summary>
    Public Shared Connectiontypes As New List(Of Connectiontype)

    ''' <summary>
    ''' Builds a new list on every read, so changes made to the result are not written back to
    ''' Connectiontypes.
    ''' </summary>
    Public Shared ReadOnly Property ConnectiontypeNames As List(Of String)
        Get
            Return Connectiontypes.Select(Function(ct) ct.Name).ToList()
        End Get
    End Property

#End Region


#Region "Members: Columns"
    ''' <summary>
    ''' Stays Nothing until GetColumns runs during Initialize. Read it through Columns so the
    ''' autorefresh flag is honoured.
    ''' </summary>
    Private Shared _columns As List(Of Column) = Nothing
    ''' <summary>
    ''' When True, the next read of Columns rebuilds _columns once from the job parameter aliases
    ''' and then clears the flag. GetColumns and SaveColumns set it.
    ''' </summary>
    Private Shared _columnAutorefresh As Boolean = False
    ''' <summary>
    ''' This getter can change _columns through RefreshColumns before returning it. Before
    ''' Initialize it returns Nothing, because the flag starts as False.
    ''' </summary>
    Public Shared ReadOnly Property Columns As List(Of Column)
        Get
            If _columnAutorefresh Then
                _columnAutorefresh = False
                RefreshColumns()
            End If

            Return _columns
        End Get
    End Property

    ''' <summary>
    ''' The property name is used as spelled. Setting it to True makes the next Columns read
    ''' reconcile the columns with the current job aliases, for example after parameters were
    ''' edited.
    ''' </summary>
    Public Shared Property ColumnsAutorefersh As Boolean
        Get
            Return _columnAutorefresh
        End Get
        Set(value As Boolean)
            _columnAutorefresh = value
        End Set
    End Property
#End Region

#Region "Members: PropertiesToColumns"
    ''' <summary>
    ''' Built by GetPropertiesToColumns with one entry per non-standard column of the files table,
    ''' in that table's column order.
    ''' </summary>
    Private Shared _propertiesToColumns As TrulyObservableCollection(Of PropertyToColumn) = Nothing
    Public Shared ReadOnly Property PropertiesToColumns As TrulyObservableCollection(Of PropertyToColumn)
        Get
            Return _propertiesToColumns
        End Get
    End Property

#End Region

#Region "Init instance: From database read settings and jobs, fill Global structures - static"
    ''' <summary>
    ''' Initializes the instance.
    ''' </summary>
    '''<returns>Returns True or False.</returns>
    Friend Shared Function Initialize() As Boolean
        'Read jobs
        Jobs.Clear()
        ' Jobs was already cleared above, so a missing data source returns False and leaves an
        ' empty job list.
        If JobListSettings.Datasource Is Nothing Then
            Return False
        End If
        ' Rows come back ordered by Name, so Jobs keeps that order, and alias spelling in
        ' GetListOfDistinctAlias follows it.
        Dim rs As DataTable = JobListSettings.Datasource.Read("SELECT * FROM [" & CJobListJobsTable & "] ORDER BY Name", True)
        If rs Is Nothing Then
            Return False
        End If
        For Each rw As DataRow In rs.Rows
            Dim job As New Job
            ' A row whose XML cannot be turned into a Job is skipped, and the remaining rows still
            ' load.
            If XmlUtils.XmlToJob(CStr(rw.Item("Data")), job) Then
                job.ParameterAutorefresh = True
                Jobs.Add(job)
            End If
        Next

        ''Create columns
        If GetColumns() = False Then
            ' The steps run in a fixed order: jobs, columns, connection types, mappings. The first
            ' failing step returns at once, and the later structures keep whatever they held
            ' before.
            Return False
        End If

        ''Create connectiontypes
        If GetConnectiontypes() = False Then
            Return False
        End If

        ''Create PropertiesToColumn
        If GetPropertiesToColumns() = False Then
            Return False
        End If

        Return True
    End Function
#End Region

#Region "Save: Columns, Connectiontypes, Job, PropertiesToColumns"
    ''' <summary>
    ''' Saves the columns to database.
    ''' </summary>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function SaveColumns() As Boolean
        ' Setting the flag first makes the Columns read on the next line run RefreshColumns. The
        ' saved XML then reflects the aliases of the current jobs.
        _columnAutorefresh = True
        Dim xmlString As String = XmlUtils.ColumnsToXml(Columns)
        ' The serializer returning an empty string counts as failure. The user gets a critical
        ' message and nothing is written.
        If xmlString = String.Empty Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateColumnsXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If
        ' Upserts under the key "Columns", which is the same key GetColumns reads back.
        Return SaveXmlToJoblistSettingsTable("Columns", xmlString)
    End Function

    ''' <summary>
    ''' Saves the connectiontypes to database.
    ''' </summary>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function SaveConnectiontypes() As Boolean
        ' Same pattern as SaveColumns: serialize, report an empty result as failure, then upsert
        ' under a fixed key.
        Dim xmlString As String = XmlUtils.ConnectiontypesToXml(Connectiontypes)
        If xmlString = String.Empty Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateConnectiontypesXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If
        ' Stored under "Connectiontypes", which GetConnectiontypes reads back.
        Return SaveXmlToJoblistSettingsTable("Connectiontypes", xmlString)
    End Function

    ''' <summary>
    ''' Saves the job to database.
    ''' </summary>
    ''' <param name="job">Job</param>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function SaveJob(job As Job) As Boolean
        ' Serializing comes first, so a job that cannot be turned into XML is neither added to
        ' Jobs nor written to the database.
        Dim xmlString As String = XmlUtils.JobToXml(job)
        If xmlString = String.Empty Then
            MsgBox(My.Resources.Language.Msg_ErrorCreateJobXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If

        'If job not exist in Global list, then add
        If Not Exists(job) Then
            ' The job joins the in-memory list before the database write, so it stays in Jobs even
            ' when the statement below affects no row.
            Jobs.Add(job)
        End If

        Dim sql As String
        ' The GUID lookup in the jobs table chooses UPDATE for a stored job and INSERT for a new
        ' one.
        If ExistsJobInDb(job) Then
            ' Name, Description and the XML go through Apo2DblApo so embedded apostrophes stay
            ' inside the quoted literals.
            sql = "UPDATE [" & CJobListJobsTable & "] " &
                   "SET Name='" & Apo2DblApo(job.Name) & "', " &
                       "Description='" & Apo2DblApo(job.Description) & "', " &
                       "Data='" & Apo2DblApo(xmlString) & "' " &
                   "WHERE GUID='" & job.Guid & "'"
        Else
            sql = "INSERT INTO [" & CJobListJobsTable & "] " &
                          "(GUID, Name, Description, Data) " &
                   "VALUES ('" & job.Guid & "'," &
                            "'" & Apo2DblApo(job.Name) & "'," &
                            "'" & Apo2DblApo(job.Description) & "'," &
                            "'" & Apo2DblApo(xmlString) & "')"
        End If
        ' Success means the statement reported at least one affected row.
        Dim count As Integer = JobListSettings.Datasource.Execute(sql, True)
        Return (count > 0)
    End Function

    ''' <summary>
    ''' Saves the properties to columns to database.
    ''' </summary>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function SavePropertiesToColumns() As Boolean
        ' PropertiesToColumns is Nothing until Initialize has run GetPropertiesToColumns.
        Dim xmlString As String = XmlUtils.PropertiesToColumnsToXml(PropertiesToColumns)
        If xmlString = String.Empty Then
            MsgBox(My.Resources.Language.Msg_ErrorCreatePropertiesToColumnsXml, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Return False
        End If

        ' Stored under "PropertiesToColumns", which GetPropertiesToColumns reads back as its
        ' lookup source.
        Return SaveXmlToJoblistSettingsTable("PropertiesToColumns", xmlString)
    End Function


#End Region

#Region "Get Columns, Connectiontypes and PropertiesToColumns from database"
    Private Shared Function GetColumns() As Boolean
        ' Looks the row up by the literal key "Columns". Only the first returned row is used.
        Dim rs As DataTable = JobListSettings.Datasource.Read("SELECT * FROM [" & JobList.CJobListSettingsTable & "] WHERE GUID='Columns'", True)
        If rs Is Nothing Then
            Return False
        End If
        ' A fresh list is created even when no row exists, so a missing settings row gives an
        ' empty list instead of Nothing.
        _columns = New List(Of Column)
        If rs.Rows.Count > 0 Then
            XmlUtils.XmlToColumns(CStr(rs.Rows(0)("Data")), _columns)
        End If

        ' Makes the next Columns read reconcile the stored columns with the aliases of the jobs
        ' Initialize has just loaded.
        _columnAutorefresh = True

        Return True
    End Function

    Private Shared Function GetConnectiontypes() As Boolean
        ' Reads the XML stored under "Connectiontypes". A missing row leaves the new list empty.
        Dim rs As DataTable = JobListSettings.Datasource.Read("SELECT * FROM [" & JobList.CJobListSettingsTable & "] WHERE GUID='Connectiontypes'", True)
        If rs Is Nothing Then
            Return False
        End If
        ' Reassigns the shared field to a new list instead of reusing the old one.
        Connectiontypes = New List(Of Connectiontype)
        If rs.Rows.Count > 0 Then
            XmlUtils.XmlToConnectiontypes(CStr(rs.Rows(0)("Data")), Connectiontypes)
        End If

        Return True
    End Function

    Private Shared Function GetPropertiesToColumns() As Boolean
        ' The stored mappings are only used as a lookup below. Entries whose column no longer
        ' exists in the files table are dropped.
        Dim rs As DataTable = JobListSettings.Datasource.Read("SELECT * FROM [" & JobList.CJobListSettingsTable & "] WHERE GUID='PropertiesToColumns'", True)
        If rs Is Nothing Then
            Return False
        End If

        ' Parsed into a temporary collection so the shared field is only replaced once the files
        ' table schema has been read.
        Dim storedPropertiesToColumns As New TrulyObservableCollection(Of PropertyToColumn)
        If rs.Rows.Count > 0 Then
            XmlUtils.XmlToPropertiesToColumns(CStr(rs.Rows(0)("Data")), storedPropertiesToColumns)
        End If

        ' WHERE 1=0 returns no rows but still returns the schema, so rs.Columns lists the current
        ' columns of the files table.
        rs = JobListSettings.Datasource.Read("SELECT * FROM [" & JobList.CJobListFilesTable & "] WHERE 1=0", True)
        If rs Is Nothing Then
            Return False
        End If

        ' Copied into a List so that Find can be used for the case-insensitive lookup.
        Dim lp As List(Of PropertyToColumn) = storedPropertiesToColumns.ToList

        _propertiesToColumns = New TrulyObservableCollection(Of PropertyToColumn)
        ' Iterates the live table columns, so the mapping order follows the table and not the
        ' stored XML.
        For Each col As DataColumn In rs.Columns
            If Not DataSourceJobList.StandardTableColumns.Contains(col.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                ' Reuses the stored mapping for a column whose name matches without regard to
                ' case. If several match, Find returns the first.
                Dim p As PropertyToColumn = lp.Find(Function(c) c.ColumnName.Equals(col.ColumnName, StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then
                    ' A column with no stored mapping gets an empty second value. For example, a
                    ' new column "Invoice" becomes PropertyToColumn("Invoice", "").
                    p = New PropertyToColumn(col.ColumnName, "")
                End If
                ' Adds through the property, which returns the collection assigned just above.
                PropertiesToColumns.Add(p)
            End If
        Next

        Return True
    End Function
#End Region

#Region "Save XML-String"
    ''' <summary>
    ''' Upserts one settings row by id: it counts the matching rows, then runs UPDATE or INSERT.
    ''' Only the XML is escaped; id is one of the fixed keys passed in by the save functions.
    ''' </summary>
    Private Shared Function SaveXmlToJoblistSettingsTable(id As String, xml As String) As Boolean
        Dim sql As String
        If JobListSettings.Datasource.Count(CJobListSettingsTable, "WHERE GUID='" & id & "'") > 0 Then
            sql = "UPDATE [" & CJobListSettingsTable & "] SET Data='" & Apo2DblApo(xml) & "' WHERE GUID='" & id & "'"
        Else
            sql = "INSERT INTO [" & CJobListSettingsTable & "] (GUID, Data) VALUES ('" & id & "','" & Apo2DblApo(xml) & "')"
        End If
        Dim count As Integer = JobListSettings.Datasource.Execute(sql, True)
        Return (count > 0)
    End Function

    ''' <summary>
    ''' Whether this GUID match ignores case depends on the database collation, whereas Exists
    ''' always compares without regard to case.
    ''' </summary>
    Private Shared Function ExistsJobInDb(job As Job) As Boolean
        Dim c As Integer = JobListSettings.Datasource.Count(CJobListJobsTable, "WHERE GUID='" & job.Guid & "'")
        Return (c > 0)
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the value can sit between single quotes in SQL. For example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function Apo2DblApo(sql As String) As String
        Return Replace(sql, "'", "''")
    End Function
#End Region

#Region "Delete jobs from database"
    ''' <summary>
    ''' Removes the job from memory first and then from the database. A job that was never stored
    ''' counts as deleted and returns True.
    ''' </summary>
    Public Shared Function DeleteFromDb(job As Job) As Boolean
        If Exists(job) Then
            Jobs.Remove(job)
        End If

        If ExistsJobInDb(job) Then
            Dim sql As String = "DELETE FROM [" & CJobListJobsTable & "] WHERE GUID='" & job.Guid & "'"
            Dim count As Integer = JobListSettings.Datasource.Execute(sql, True)
            Return (count > 0)
        End If

        Return True
    End Function
#End Region

#Region "Helpers: Exists, RefreshColumns, GetListOfDistinctAlias"
    ''' <summary>
    ''' Matches by GUID without regard to case, so a different Job instance with the same GUID
    ''' counts as existing.
    ''' </summary>
    Private Shared Function Exists(job As Job) As Boolean
        Return Jobs.Where(Function(t) t.Guid.Equals(job.Guid, StringComparison.OrdinalIgnoreCase)).Count > 0
    End Function

    ''' <summary>
    ''' Rebuilds the columns from the distinct aliases of all job parameters.
    ''' </summary>
    Private Shared Sub RefreshColumns()
        ' Aliases are collected from every job currently in Jobs. Columns whose name is not among
        ' them are removed next.
        Dim aliases As List(Of String) = GetListOfDistinctAlias()
        'Remove columns without alias
        _columns.RemoveAll(Function(col) Not aliases.Contains(col.Name, StringComparer.OrdinalIgnoreCase))

        ' Makes sure each current alias ends up with exactly one column.
        For Each [alias] As String In aliases
            Dim found As Column = _columns.Find(Function(col) col.Name.Equals([alias], StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                ' A new alias is appended as visible, with Order set to the column count before
                ' adding, so it sorts after the existing columns until renumbering.
                found = New Column
                found.Name = [alias]
                found.Visible = True
                found.Order = _columns.Count
                _columns.Add(found)
            Else
                ' A stored Order of -1 becomes 9999 plus the alias index, which puts it behind the
                ' ordered columns. For example, the alias at index 2 gets 10001 and ends up last
                ' after renumbering.
                If found.Order = -1 Then
                    found.Order = 9999 + aliases.IndexOf([alias])
                End If
                'Remove duplicates
                Dim duplicates As List(Of Column) = _columns.FindAll(Function(col) col.Name.Equals([alias], StringComparison.OrdinalIgnoreCase))
                ' Find and FindAll both scan in list order, so duplicates(0) is the same column as
                ' found, and only the later copies are removed.
                If duplicates.Count > 1 Then
                    For i As Integer = 1 To duplicates.Count - 1
                        _columns.Remove(duplicates(i))
                    Next
                End If
            End If
            ' Overwrites the stored name with the spelling from the jobs, so a change in case only
            ' follows the job alias.
            found.Name = [alias]
        Next

        'Renumber order
        Dim ordered As List(Of Column) = _columns.OrderBy(Function(c) c.Order).ToList
        ' Renumbers the columns to 0..n-1 in ascending Order. For example, orders 0, 2 and 10001
        ' become 0, 1 and 2. OrderBy is stable, so ties keep their list order.
        For Each orderedColumn As Column In ordered
            orderedColumn.Order = ordered.IndexOf(orderedColumn)
        Next
    End Sub

    ''' <summary>
    ''' Collects the non-empty aliases of every parameter of every job. Distinct keeps the first
    ''' spelling seen, so with the name-ordered Jobs the earliest job decides the alias case.
    ''' </summary>
    Private Shared Function GetListOfDistinctAlias() As List(Of String)
        Dim aliases As New List(Of String)
        For Each currentJob As Job In Jobs
            aliases.AddRange(currentJob.Parameters.Where(Function(para) Not String.IsNullOrEmpty(para.Alias)).Select(Function(para) para.Alias))
        Next
        Return aliases.Distinct(StringComparer.OrdinalIgnoreCase).ToList
    End Function
#End Region

#Region "Functions for JobList SQL-Table"
#Region "Insert or update jobs to JobList who are executed by client"
    ''' <summary>
    ''' Reads from database all jobs from given user (only jobs without JobId - not yet sent).
    ''' </summary>
    ''' <returns>Returns datatable.</returns>
    Public Shared Function ReadJobListWithColumns(user As String, Optional ByVal where As String = "") As DataTable
        ' The grid table has a "Row" column holding the source DataRow, plus one prefixed column
        ' per entry of Columns. Reading Columns here may trigger RefreshColumns.
        Dim rs As New DataTable

        'Add column
        rs.Columns.Add("Row", GetType(DataRow))
        For Each column As Column In JobList.Columns
            rs.Columns.Add(JobList.CColumnInternParameterAlias & column.Name, GetType(Object))
        Next

        'Read JobList-table
        Dim sql As String = "SELECT * FROM " & JobList.CJobListFilesTable & " "
        ' A non-empty where must already be a full clause starting with WHERE, because the user
        ' and JobId filters are appended after AND. For example, "WHERE Priority>1" yields "...
        ' WHERE Priority>1 AND [User]='x' AND JobId IS NULL".
        If where.Length = 0 Then
            sql &= " WHERE "
        Else
            sql &= where & " AND "
        End If
        ' Keeps only this user's rows that have not been sent yet, that is, rows whose JobId is
        ' still NULL.
        sql &= "[User]='" & Apo2DblApo(user) & "' AND JobId IS NULL"
        Dim rsJobList As DataTable = JobListSettings.Datasource.Read(sql, True)
        If rsJobList IsNot Nothing Then
            For Each rowJobList As DataRow In rsJobList.Rows
                Dim rowGrid As DataRow = rs.NewRow
                rowGrid.Item("Row") = rowJobList

                ' A row that has only a connection type gets the standard job GUID of the first
                ' matching connection type whose StandardjobGuid is not empty.
                If String.IsNullOrEmpty(rowJobList("JobGuid").ToString) AndAlso Not String.IsNullOrEmpty(rowJobList("Connecttype").ToString) Then
                    'JobGuid is empty, but Connecttype is filled => search for standard-job and fill guid
                    Dim connecttype As String = CStr(rowJobList("Connecttype"))
                    Dim lst = JobList.Connectiontypes.Where(Function(ct) connecttype.Equals(ct.Name, StringComparison.OrdinalIgnoreCase) AndAlso Not String.IsNullOrEmpty(ct.StandardjobGuid)).Select(Function(ct) ct.StandardjobGuid)
                    If lst.Count > 0 Then
                        ' Writes into the source row held in "Row", not into the grid row.
                        rowJobList("JobGuid") = lst.First()
                    End If
                End If

                ' Fills defaults into the source row and copies its parameter values into the
                ' grid's alias columns.
                UpdateJobListRowColumns(rowGrid)
                rs.Rows.Add(rowGrid)
            Next
        End If

        ' Only the grid rows are accepted here, so they start as Unchanged and later edits can be
        ' told apart.
        rs.AcceptChanges()
        Return rs
    End Function

    ''' <summary>
    ''' Updates a row columns with database values by jobnames.
    ''' </summary>
    ''' <param name="rowGrid">Datarow from grid (JoblistGrid) containing all columns.</param>
    Public Shared Sub UpdateJobListRowColumns(rowGrid As DataRow)
        ' The grid row's "Row" column must hold the source row, as ReadJobListWithColumns sets it.
        Dim rowJobList As DataRow = CType(rowGrid.Item("Row"), DataRow)

        Dim job As Job = Nothing
        ' Without a JobGuid no job is looked up, and every alias column below becomes DBNull.
        If Not String.IsNullOrEmpty(rowJobList("JobGuid").ToString) Then
            'Find job
            job = JobList.GetJobByGuid(rowJobList("JobGuid"))
        End If

        If job IsNot Nothing Then
            ' job is found

            'Set columns of joblist
            For Each col In rowJobList.Table.Columns.Cast(Of DataColumn)() _
                                              .Where(Function(c) Not DataSourceJobList.FixedTableColumns.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase))
                ' Each non-fixed source column is matched to the job parameter with the same name,
                ' without regard to case. Only the first match is used.
                Dim paras = job.Parameters.Where(Function(para) para.Name.Equals(col.ColumnName, StringComparison.OrdinalIgnoreCase))
                If paras.Count > 0 Then
                    ' A label parameter with a ControlTypeAddition always overwrites the value. A
                    ' DefaultValue only fills a DBNull cell, so an empty string already in the row
                    ' is kept.
                    If paras.First.ControlType = Parameter.ControlTypeEnum.Label_is_filled_with_Textboxvalue AndAlso Not String.IsNullOrEmpty(paras.First.ControlTypeAddition) Then
                        'If ControlType is Label_is_filled_with_Textboxvalue 
                        '   then overwrite value with the ControlTypeAddition
                        rowJobList(col.ColumnName) = paras.First.ControlTypeAddition
                    ElseIf IsDBNull(rowJobList(col.ColumnName)) AndAlso Not String.IsNullOrEmpty(paras.First.DefaultValue) Then
                        'If value in joblist-table is null and Paramter has an DefaultValue
                        '   then overwrite value with default value
                        rowJobList(col.ColumnName) = paras.First.DefaultValue
                    End If
                End If
            Next

            'Set paramater with ControlType JobName to jobname
            For Each paraName As String In job.Parameters.Where(Function(p) p.ControlType = Parameter.ControlTypeEnum.JobName).[Select](Function(p) p.Name)
                ' Keeps every JobName-type parameter column in step with the job's current name.
                If rowJobList(paraName).ToString() <> job.Name Then
                    rowJobList(paraName) = job.Name
                End If
            Next
        End If

        'Set grid
        For Each colName In rowGrid.Table.Columns.Cast(Of DataColumn)() _
                                                 .Where(Function(col) col.ColumnName.StartsWith(JobList.CColumnInternParameterAlias)) _
                                                 .[Select](Function(col) col.ColumnName)
            ' Strips the prefix to get the alias. For example, "JobList_Column_Parameter_Customer"
            ' gives "Customer".
            Dim [alias] As String = Right(colName, Len(colName) - JobList.CColumnInternParameterAlias.Length)
            If job IsNot Nothing Then
                ' The alias selects the job parameter, and that parameter's Name is the source
                ' column to copy. A job without that alias leaves the cell DBNull.
                Dim paras = job.Parameters.Where(Function(para) para.Alias.Equals([alias], StringComparison.OrdinalIgnoreCase))
                If paras.Count > 0 Then
                    rowGrid(colName) = rowJobList(paras.First.Name)
                Else
                    rowGrid(colName) = DBNull.Value
                End If
            Else
                rowGrid(colName) = DBNull.Value
            End If
        Next

    End Sub
#End Region

#Region "Read and write rows from QuateTor-server"
#Region "Columns from QuateTor-Server"
    ''' <summary>
    ''' Builds a new list on every read. Each entry pairs an internal key with its localized
    ''' caption, and the keys must match the aliases used in the read queries below.
    ''' </summary>
    Public Shared ReadOnly Property ColumnsQuateTorServer As List(Of ColumnQuateTorServer)
        Get
            Return New List(Of ColumnQuateTorServer) From {
                New ColumnQuateTorServer("JobLlist_Job_Id", My.Resources.Language.JobLlist_Job_Id),
                New ColumnQuateTorServer("JobLlist_Job_State", My.Resources.Language.JobLlist_Job_State),
                New ColumnQuateTorServer("JobLlist_Job_RetCode", My.Resources.Language.JobLlist_Job_RetCode),
                New ColumnQuateTorServer("JobLlist_Job_Name", My.Resources.Language.JobLlist_Job_Name),
                New ColumnQuateTorServer("JobLlist_Job_From_User", My.Resources.Language.JobLlist_Job_From_User),
                New ColumnQuateTorServer("JobLlist_Job_Date", My.Resources.Language.JobLlist_Job_Date),
                New ColumnQuateTorServer("JobLlist_Job_DateRun", My.Resources.Language.JobLlist_Job_DateRun),
                New ColumnQuateTorServer("JobLlist_Job_DateClose", My.Resources.Language.JobLlist_Job_DateClose),
                New ColumnQuateTorServer("JobLlist_Job_Priority", My.Resources.Language.JobLlist_Job_Priority)
            }
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Writes new row from grid (from client) into database (only new rows wich have no JobId.
    ''' </summary>
    ''' <param name="rs">Datatable</param>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function WriteJobList(rs As DataTable) As Boolean
        ' GUID is passed to Write as the key column list for the files table.
        JobListSettings.Datasource.Write(rs, JobList.CJobListFilesTable, {"GUID"}.ToList, True)

        Return True
    End Function
    ''' <summary>
    ''' Deletes jobs from grid (from client) in database.
    ''' </summary>
    ''' <param name="guids">List of guids</param>
    Public Shared Sub DeleteJobs(guids As List(Of String))
        ' Each GUID is escaped, quoted and comma-joined. For example, {"a","b"} becomes 'a','b'
        ' for the IN list.
        Dim strGuids As String = Join((From g In guids Select "'" & Apo2DblApo(g) & "'").ToArray, ",")
        Dim sql As String = String.Format("DELETE FROM {0} WHERE {1} IN ({2})", JobList.CJobListFilesTable, "GUID", strGuids)
        JobListSettings.Datasource.Execute(sql, True)
    End Sub

    ''' <summary>
    ''' Writes new row from database into QuateTorServer-Table
    ''' </summary>
    ''' <param name="rowDb">Datarow</param>
    ''' <returns>Returns True or False.</returns>
    Public Shared Function AddJobToQuateTorServer(rowDb As DataRow) As Boolean
        ' Collects the exported parameter values into a single delimited string.
        Dim JOB_PARAMETER As String = ""
        ' Returns False when the row's JobGuid matches no loaded job, so Jobs must be loaded
        ' before sending.
        Dim job As Job = JobList.GetJobByGuid(rowDb("JobGuid"))
        If job Is Nothing Then
            Return False
        End If

        ' Only parameters with ExportOrder above 0 are exported, in ascending order. Each value is
        ' wrapped in "<:" and ":>", and an empty value becomes "<::>". For example, A, DBNull, B
        ' gives "<:A:><::><:B:>".
        For Each para As Parameter In job.Parameters.Where(Function(p) p.ExportOrder > 0).OrderBy(Function(p) p.ExportOrder)
            Dim P_Value As Object = rowDb(para.Name)
            If (P_Value Is Nothing OrElse IsDBNull(P_Value)) Or String.IsNullOrEmpty(P_Value.ToString) Then
                JOB_PARAMETER &= "<::>"
            Else
                JOB_PARAMETER &= "<:" & P_Value.ToString & ":>"
            End If
        Next

        Dim JOB_PRIORITY As String = "0"
        ' "NULL" goes into the statement unquoted as SQL NULL, while a real value is escaped and
        ' quoted.
        Dim JOB_FROMMACHINE As String = "NULL"
        ' Both the QuateTorServer and Priority columns are optional in the source row, and the
        ' defaults above apply when they are missing.
        If rowDb.Table.Columns.Contains("QuateTorServer") Then
            JOB_FROMMACHINE = IIf(rowDb("QuateTorServer").ToString().Length = 0, "NULL", "'" & Apo2DblApo(rowDb("QuateTorServer").ToString()) & "'")
        End If
        If rowDb.Table.Columns.Contains("Priority") Then
            ' Val reads the leading number of the text. For example, "3" gives 3 and "abc" gives
            ' 0, which is stored as the text of that number.
            JOB_PRIORITY = Val(rowDb("Priority").ToString) 'Quick and dirty
        End If


        Dim sql As String = String.Format("INSERT INTO {0} ", JobList.CQuateTorServerTable)
        sql &= "(JOB_TYP, JOB_NAME, JOB_PARAMETER, JOB_GETDATE, JOB_GETTIME, JOB_FROMUSER, JOB_FROMMACHINE, JOB_STATE, JOB_PRIORITY) "
        sql &= " VALUES "
        ' JOB_NAME is the file name of job.dt without folder or extension. The date and time are
        ' written as local dd.MM.yyyy and HH:mm text, JOB_TYP is fixed to 'CUST' and JOB_STATE
        ' starts at 0.
        sql &= String.Format("(N'CUST', N'{0}', N'{1}', N'{2}', N'{3}', N'{4}', {5}, 0, {6})", Apo2DblApo(Path.GetFileNameWithoutExtension(job.dt)), Apo2DblApo(JOB_PARAMETER), Format(Now.ToString("dd.MM.yyyy"), ""), Format(Now.ToString("HH:mm"), ""), Apo2DblApo(rowDb("User").ToString()), JOB_FROMMACHINE, JOB_PRIORITY)
        ' SCOPE_IDENTITY in the same batch returns the identity of the row just inserted, which
        ' Read returns as a one-row table.
        sql &= String.Format("; {0} SELECT SCOPE_IDENTITY() AS [SCOPE_IDENTITY];", vbNewLine)
        'Write QuateTorServer and return ID
        Dim rsIdentity As DataTable = JobListSettings.Datasource.Read(sql, True)
        If rsIdentity IsNot Nothing AndAlso rsIdentity.Rows.Count > 0 Then
            ' The new identity is written into the source row's JobId. That removes the row from
            ' ReadJobListWithColumns and makes it joinable in the outstanding and completed reads.
            Dim id = rsIdentity.Rows(0)(0)
            'Write ID from QuateTorServer-Table to JobList-Table
            sql = String.Format("UPDATE {0} SET {1}={2} WHERE {3}='{4}'", JobList.CJobListFilesTable, "JobId", id.ToString(), "GUID", rowDb("GUID"))
            ' Success requires both the insert and this JobId update to affect a row.
            Return JobListSettings.Datasource.Execute(sql, True) > 0
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first job whose GUID matches without regard to case, or Nothing for an empty or
    ''' unknown GUID.
    ''' </summary>
    Public Shared Function GetJobByGuid(guid As String) As Job
        If Not String.IsNullOrEmpty(guid) Then
            Dim found = JobList.Jobs.Where(Function(job) guid.Equals(job.Guid, StringComparison.OrdinalIgnoreCase))
            If found.Count > 0 Then
                Return found.First
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Outstanding jobs are the server rows in state 0 or 1 for all users, each paired with its
    ''' files-table row when one exists.
    ''' </summary>
    Public Shared Function ReadOutstandingJobListWithColumns() As DataTable
        Dim rs As New DataTable

        'Add column
        rs.Columns.Add("Row", GetType(DataRow))
        ' These keys are the aliases in the SELECT below. RetCode and DateClose are left out for
        ' jobs that are still running.
        Dim columnsQuateTorServer As List(Of String) = {"JobLlist_Job_Id", "JobLlist_Job_State", "JobLlist_Job_Name", "JobLlist_Job_From_User", "JobLlist_Job_Date", "JobLlist_Job_DateRun", "JobLlist_Job_Priority"}.ToList
        For Each c In columnsQuateTorServer
            rs.Columns.Add(c, GetType(Object))
        Next
        For Each column As Column In JobList.Columns
            rs.Columns.Add(JobList.CColumnInternParameterAlias & column.Name, GetType(Object))
        Next

        'Read QuateTorServer Table
        Dim sql As String = "SELECT {1}.JOB_ID AS JobLlist_Job_Id, {1}.JOB_STATE AS JobLlist_Job_State, {1}.JOB_NAME AS JobLlist_Job_Name, {1}.JOB_FROMUSER AS JobLlist_Job_From_User, JobLlist_Job_Date = {1}.JOB_GETDATE + ' ' + {1}.JOB_GETTIME, JobLlist_Job_DateRun = {1}.JOB_RUNDATE + ' ' + {1}.JOB_RUNTIME, {1}.JOB_PRIORITY AS JobLlist_Job_Priority,"
        ' {0}.* adds every files-table column after the server aliases, so JobGuid and the
        ' parameter columns reach UPDATEQuateTorServerRowColumns. Each date column joins date text
        ' and time text with a space.
        sql &= "       {0}.*"
        sql &= " FROM {1} "
        ' The LEFT JOIN keeps server rows that have no files row. Their JobGuid is DBNull, so
        ' their alias columns stay DBNull.
        sql &= " LEFT JOIN {0} ON ({1}.JOB_ID={0}.JobId) "
        ' States below 2 count as outstanding, which is the complement of the completed read
        ' (state above 1).
        sql &= " WHERE {1}.JOB_STATE < 2 "
        ' {0} is the files table and {1} is the JOBLIST table.
        sql = String.Format(sql, JobList.CJobListFilesTable, JobList.CQuateTorServerTable)

        Dim rsQuateTorServer As DataTable = JobListSettings.Datasource.Read(sql, True)
        If rsQuateTorServer IsNot Nothing Then
            For Each rowQuateTorServer As DataRow In rsQuateTorServer.Rows
                Dim rowGrid As DataRow = rs.NewRow
                rowGrid("Row") = rowQuateTorServer

                ' Copies the server fields and the alias values into the grid row.
                UpdateQuateTorServerRowColumns(rowGrid, columnsQuateTorServer)

                rs.Rows.Add(rowGrid)
            Next
        End If

        ' Grid rows start as Unchanged once the table is accepted.
        rs.AcceptChanges()
        Return rs
    End Function

    ''' <summary>
    ''' Completed jobs are only this user's server rows in a state above 1. The inner JOIN drops
    ''' server rows that have no files row.
    ''' </summary>
    Public Shared Function ReadCompletedJobListWithColumns(user As String) As DataTable
        Dim rs As New DataTable

        'Add column
        rs.Columns.Add("Row", GetType(DataRow))
        Dim columnsQuateTorServer As List(Of String) = {"JobLlist_Job_Id", "JobLlist_Job_RetCode", "JobLlist_Job_Name", "JobLlist_Job_From_User", "JobLlist_Job_Date", "JobLlist_Job_DateRun", "JobLlist_Job_DateClose", "JobLlist_Job_Priority"}.ToList
        For Each c In columnsQuateTorServer
            rs.Columns.Add(c, GetType(Object))
        Next
        For Each column As Column In JobList.Columns
            rs.Columns.Add(JobList.CColumnInternParameterAlias & column.Name, GetType(Object))
        Next

        'Read QuateTorServer Table
        Dim sql As String = "SELECT {1}.JOB_ID AS JobLlist_Job_Id, {1}.JOB_RETCODE AS JobLlist_Job_RetCode, {1}.JOB_NAME AS JobLlist_Job_Name, {1}.JOB_FROMUSER AS JobLlist_Job_From_User, JobLlist_Job_Date = {1}.JOB_GETDATE + ' ' + {1}.JOB_GETTIME, JobLlist_Job_DateRun = {1}.JOB_RUNDATE + ' ' + {1}.JOB_RUNTIME, JobLlist_Job_DateClose = {1}.JOB_CLOSEDATE + ' ' + {1}.JOB_CLOSETIME, {1}.JOB_PRIORITY AS JobLlist_Job_Priority,"
        sql &= "       {0}.*"
        sql &= " FROM {1} "
        sql &= " JOIN {0} ON ({1}.JOB_ID={0}.JobId) "
        ' Filters on JOB_FROMUSER, which AddJobToQuateTorServer filled from the source row's User
        ' column.
        sql &= " WHERE {1}.JOB_STATE > 1 AND {1}.JOB_FROMUSER='{2}'"
        ' {2} is the escaped user name, placed inside the quoted literal.
        sql = String.Format(sql, JobList.CJobListFilesTable, JobList.CQuateTorServerTable, Apo2DblApo(user))

        Dim rsQuateTorServer As DataTable = JobListSettings.Datasource.Read(sql, True)
        If rsQuateTorServer IsNot Nothing Then
            For Each rowQuateTorServer As DataRow In rsQuateTorServer.Rows
                Dim rowGrid As DataRow = rs.NewRow
                rowGrid("Row") = rowQuateTorServer

                UpdateQuateTorServerRowColumns(rowGrid, columnsQuateTorServer)

                rs.Rows.Add(rowGrid)
            Next
        End If

        rs.AcceptChanges()
        Return rs
    End Function

    ''' <summary>
    ''' Serves both read functions, and quateTorServerColumns decides which server fields are
    ''' copied. Columns in neither group, such as "Row", are left untouched.
    ''' </summary>
    Private Shared Sub UpdateQuateTorServerRowColumns(rowGrid As DataRow, quateTorServerColumns As List(Of String))
        Dim rowQuateTorServer As DataRow = CType(rowGrid("Row"), DataRow)

        Dim job As Job = Nothing
        ' A LEFT JOIN row without a files row has a DBNull JobGuid, whose text is empty, so no job
        ' is looked up.
        If Not String.IsNullOrEmpty(rowQuateTorServer("JobGuid").ToString) Then
            'Find job
            job = JobList.GetJobByGuid(rowQuateTorServer("JobGuid"))
        End If

        'Set columns
        For Each colName In rowGrid.Table.Columns.Cast(Of DataColumn)() _
                                                 .[Select](Function(col) col.ColumnName)
            If colName.StartsWith(JobList.CColumnInternParameterAlias) Then
                Dim [alias] As String = Right(colName, Len(colName) - JobList.CColumnInternParameterAlias.Length)
                If job IsNot Nothing Then
                    Dim paras = job.Parameters.Where(Function(para) para.Alias.Equals([alias], StringComparison.OrdinalIgnoreCase))
                    If paras.Count > 0 Then
                        ' The parameter name must exist as a column of the joined row, which {0}.*
                        ' provides under the files-table column names.
                        rowGrid(colName) = rowQuateTorServer(paras.First.Name)
                    Else
                        rowGrid(colName) = DBNull.Value
                    End If
                Else
                    rowGrid(colName) = DBNull.Value
                End If
            ElseIf quateTorServerColumns.Contains(colName, StringComparer.OrdinalIgnoreCase) Then
                ' Copied by the same name, which depends on the query aliases matching these keys.
                rowGrid(colName) = rowQuateTorServer(colName)
            End If
        Next

    End Sub
#End Region
#End Region

End Class
