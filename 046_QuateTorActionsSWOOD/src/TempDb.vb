Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Ein Objekt, über das min. MetaData- und Parent-Child-Daten in die temporäre
''' Datenbank zur Aufzeichung der importierten Datensätze eingesetzt werden
''' können.
''' </summary>
Public Class TempDbImport
    Implements ITempDbImport

    ''' <summary>
    ''' Holds the in-memory MetaData and ParentChild tables of one import. Rows collect here,
    ''' detached from the server, until TempDb.ExecuteImport writes them.
    ''' </summary>
    Private ReadOnly _tempDb As TempDb
    Private _MetaDataTableTag As DataTable
    Private _ParentChildTableTag As DataTable
    Private _Id As String

    ''' <summary>
    ''' Erzeugt eine neue Instanz von TempDbImport.
    ''' </summary>
    ''' <param name="id">Id des Imports.</param>
    ''' <param name="tempDb">Temporäre Datenbank auf deren Datentabllen dem Datenimport
    ''' der Zeiger auf die MetaData- und Parent-Child-Tabelle gehalten wird.</param>
    Friend Sub New(ByVal id As String, ByVal tempDb As TempDb)
        ' The id becomes the GUID column of every row in this import, so it must not be empty.
        If String.IsNullOrEmpty(id) Then Throw New ArgumentException("id")
        If tempDb Is Nothing Then Throw New ArgumentNullException("tempDb")

        _Id = id
        _tempDb = tempDb
    End Sub

    ''' <summary>
    ''' Zeiger auf die temporäre MetaData-Tabelle.
    ''' </summary>
    Friend Property MetaDataTableTag As DataTable
        Get
            Return _MetaDataTableTag
        End Get
        Set(ByVal value As DataTable)
            _MetaDataTableTag = value
        End Set
    End Property

    ''' <summary>
    ''' Zeiger auf die temporäre ParentChild-Tabelle.
    ''' </summary>
    Friend Property ParentChildTableTag As DataTable
        Get
            Return _ParentChildTableTag
        End Get
        Set(ByVal value As DataTable)
            _ParentChildTableTag = value
        End Set
    End Property

    ''' <summary>
    ''' Die Id dieses Imports.
    ''' </summary>
    Public ReadOnly Property Id As String Implements ITempDbImport.Id
        Get
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' Die Namen der MetaData-Tabellen-Spalten.
    ''' </summary>
    Public ReadOnly Property MetaDataPropertyNames As System.Collections.Generic.ICollection(Of String) Implements ITempDbImport.MetaDataPropertyNames
        Get
            Return _tempDb.GetMetaDataPropertyNames
        End Get
    End Property

    ''' <summary>
    ''' Die Namen der ParentChild-Tabellen-Spalten.
    ''' </summary>
    Public ReadOnly Property ParentChildPropertyNames As System.Collections.Generic.ICollection(Of String) Implements ITempDbImport.ParentChildPropertyNames
        Get
            Return _tempDb.GetParentChildPropertyNames
        End Get
    End Property

    ''' <summary>
    ''' Erzeugt eine neue MetaDataRow, welche in diesen Import eingesetzt werden kann.
    ''' </summary>
    ''' <returns>Neue MetaDataRow in diesem Import.</returns>
    Public Function CreateMetaDataRow() As IMetaDataRow Implements ITempDbImport.CreateMetaDataRow
        ' The row is built with NewRow on MetaDataTableTag, so the tag must be set before the
        ' first row is created. CreateImport does this.
        Return _tempDb.CreateMetaDataRow(Me)
    End Function

    ''' <summary>
    ''' Fügt die bearbeitete MetaDataRow in diesen Import ein. Hierbei ist zu beachten,
    ''' dass nur MetaDataRows, welche vorher über CreateMetaDataRow erzeugt wurden, 
    ''' gültig sind.
    ''' </summary>
    ''' <param name="row">Einzufügende MetaDataRow.</param>
    Public Sub AddMetaDataRow(ByVal row As IMetaDataRow) Implements ITempDbImport.AddMetaDataRow
        _tempDb.AddMetaDataRow(Me, row)
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue ParentChildRow, welche in diesen Import eingesetzt werden kann.
    ''' </summary>
    ''' <param name="parent">Parent des Child.</param>
    ''' <returns>Neue ParentChildRow in diesem Import.</returns>
    Public Function CreateChildRow(ByVal parent As IMetaDataRow) As IParentChildRow Implements ITempDbImport.CreateChildRow
        ' The child row also wraps a new MetaData row of its own, so adding it writes one row
        ' to each table.
        Return _tempDb.CreateChildRow(Me, parent)
    End Function

    ''' <summary>
    ''' Fügt die bearbeitete ParentChildRow in diesen Import ein. Hierbei ist zu beachten,
    ''' dass nur ParentChildRows, welche vorher über CreateChildRow erzeugt wurden, 
    ''' gültig sind.
    ''' </summary>
    ''' <param name="row">Einzufügende ParentChildRow.</param>
    Public Sub AddParentChildRow(ByVal row As IParentChildRow) Implements ITempDbImport.AddParentChildRow
        _tempDb.AddParentChildRow(Me, row)
    End Sub

End Class

''' <summary>
''' Temporäre Datenbank zur Vermarbeitung der SOLROTIA-Daten.
''' </summary>
Public Class TempDb
    Implements ITempDb

    Private ReadOnly _parameter As TempDbParameter

    ''' <summary>
    ''' Erzeugt eine neue Instanz von TempDb unter Verwendung der angegebenen
    ''' Parameter.
    ''' </summary>
    ''' <param name="parameter">Einstellungen zum Zugriff auf die temporäre Datenbank.</param>
    Public Sub New(ByVal parameter As TempDbParameter)
        If parameter Is Nothing Then Throw New ArgumentNullException("parameter")

        _parameter = parameter
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Verbindung auf die temporäre Datenbank gemäß
    ''' den angegebenen Parametern.
    ''' </summary>
    ''' <returns>Verbindung auf die temporäre Datenbank.</returns>
    Private Shared Function CreateConnection(ByVal parameter As TempDbParameter) As SqlConnection
        ' The connection is not opened here. SqlDataAdapter.Fill and Update open a closed
        ' connection themselves and close it again afterwards.
        Dim connectionBuilder As New SqlConnectionStringBuilder With {
            .DataSource = parameter.SqlServer,
            .InitialCatalog = parameter.SqlDatabase,
            .IntegratedSecurity = parameter.IntegratedSecurity
        }
        ' User and password are set only for SQL authentication. With integrated security the
        ' Windows identity is used.
        If Not parameter.IntegratedSecurity Then
            connectionBuilder.UserID = parameter.SqlUser
            connectionBuilder.Password = parameter.SqlPassword
        End If
        Return New SqlConnection(connectionBuilder.ConnectionString)
    End Function

    ''' <summary>
    ''' Erzeugt eine neue DataTable mit dem angegebenen Namen und fügt ihr
    ''' den UpdateStatement als ExtendedProperty mit Name "SELECT" hinzu.
    ''' </summary>
    ''' <param name="tableName">Name der zu erzeugenden Tabelle.</param>
    ''' <returns>Neue DataTable.</returns>
    Private Shared Function CreateEmptyDataTable(ByVal connection As SqlConnection, ByVal tableName As String) As DataTable
        ' WHERE 1=0 returns no rows, so Fill only creates the columns of the server table. The
        ' brackets allow table names with special characters.
        Dim select_statement As String = String.Concat("SELECT * FROM [", tableName, "] WHERE 1=0")
        Dim table As New DataTable(tableName)
        ' The statement is stored so that UpdateDataTable can give the command builder the
        ' same SELECT the columns came from.
        table.ExtendedProperties.Add("SELECT", select_statement)

        Using command As New SqlCommand, da As New SqlDataAdapter
            command.Connection = connection
            command.CommandType = CommandType.Text
            command.CommandText = select_statement
            da.SelectCommand = command
            da.Fill(table)
        End Using

        Return table
    End Function

    ''' <summary>
    ''' Updatet die DB der angegeben verbindung mit der angegeben DataTable.
    ''' </summary>
    ''' <param name="connection">Verbindung auf DB.</param>
    ''' <param name="table">DataTable des Updates.</param>
    Private Shared Sub UpdateDataTable(ByVal connection As SqlConnection, ByVal table As DataTable)
        ' SqlCommandBuilder derives the INSERT from the schema of the SelectCommand. The
        ' SelectCommand therefore has to be set before GetInsertCommand is called.
        Using command As New SqlCommand, da As New SqlDataAdapter, cb As New SqlCommandBuilder(da)
            command.Connection = connection
            command.CommandType = CommandType.Text
            command.CommandText = CStr(table.ExtendedProperties("SELECT"))
            da.SelectCommand = command
            ' Only an INSERT is assigned. Rows reach these tables only through Rows.Add, so
            ' they are all in the Added state.
            da.InsertCommand = cb.GetInsertCommand
            ' After a successful Update the rows are marked unchanged, so calling
            ' ExecuteImport again does not insert them a second time. There is no transaction:
            ' rows already written stay if a later row fails.
            da.Update(table)
        End Using
    End Sub

    ''' <summary>
    ''' Validates that the column structur of the underlying SqlServer table for the
    ''' MetaData information meets the requirements of the SOLROTIA MetaData information,
    ''' that means having at least imported the MetaData of a XML.
    ''' </summary>
    ''' <param name="dataTable">DataTable.</param>
    ''' <param name="requiredAttributeFieldsCount">Required attribute fields count for
    ''' the bom element name attributes.</param>
    Private Shared Sub ValidateRequiredMetaDataTableColumns(ByVal dataTable As DataTable, ByVal requiredAttributeFieldsCount As Integer)
        ' GUID and DPSGUID are written by AddMetaDataRow, so the table must have both columns.
        If Not dataTable.Columns.Contains("GUID") Then Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn, dataTable.TableName, "GUID"))
        If Not dataTable.Columns.Contains("DPSGUID") Then Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn, dataTable.TableName, "DPSGUID"))
        ' Only the highest number after the "Attribute" prefix (9 characters) counts. For
        ' example, Attribute1 to Attribute40 with 45 alias names throws, while a name that Val
        ' cannot read, such as "AttributeX", counts as 0. Gaps are not checked. With no
        ' Attribute column at all, the highest number counts as 0.
        If requiredAttributeFieldsCount > (From c As DataColumn In dataTable.Columns
                                           Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase)
                                           Select Val(c.ColumnName.Substring(9))).DefaultIfEmpty(0.0).Max Then
            ' The message gets the highest number found, the table name and the required
            ' count, in that order.
            Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredCountOfAttributeColumns, (From c As DataColumn In dataTable.Columns
                                                                                                                                                                         Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase)
                                                                                                                                                                         Select Val(c.ColumnName.Substring(9))).DefaultIfEmpty(0.0).Max.ToString, dataTable.TableName, requiredAttributeFieldsCount.ToString))
        End If
    End Sub

    ''' <summary>
    ''' Validates that the column structur of the underlying SqlServer table for the
    ''' ParentChild information meets the requirements of the SOLROTIA ParentChild information,
    ''' that means having at least imported the MetaData of a XML.
    ''' </summary>
    ''' <param name="dataTable">DataTable.</param>
    ''' <param name="requiredAttributeFieldsCount">Required attribute fields count for
    ''' the bom element name attributes.</param>
    Private Shared Sub ValidateRequiredParentChildTableColumns(ByVal dataTable As DataTable, ByVal requiredAttributeFieldsCount As Integer)
        ' AddParentChildRow writes GUID, DPSGUIDParent and DPSGUIDChild, so all three columns
        ' are required.
        If Not dataTable.Columns.Contains("GUID") Then Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn, dataTable.TableName, "GUID"))
        If Not dataTable.Columns.Contains("DPSGUIDParent") Then Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn, dataTable.TableName, "DPSGUIDParent"))
        If Not dataTable.Columns.Contains("DPSGUIDChild") Then Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredColumn, dataTable.TableName, "DPSGUIDChild"))
        ' Same rule as for MetaData: only the highest Attribute number is compared with the
        ' number of alias names.
        If requiredAttributeFieldsCount > (From c As DataColumn In dataTable.Columns
                                           Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase)
                                           Select Val(c.ColumnName.Substring(9))).DefaultIfEmpty(0.0).Max Then
            Throw New MissingRequiredColumnException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_TableDoesNotContainRequiredCountOfAttributeColumns, (From c As DataColumn In dataTable.Columns
                                                                                                                                                                         Where c.ColumnName.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase)
                                                                                                                                                                         Select Val(c.ColumnName.Substring(9))).DefaultIfEmpty(0.0).Max.ToString, dataTable.TableName, requiredAttributeFieldsCount.ToString))
        End If
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Id, welche z.b. für einen MetaDataRow verwendet wird.
    ''' </summary>
    ''' <returns>Neu erzeugte Id.</returns>
    Private Shared Function CreateId() As String
        ' Standard hyphenated form with 36 characters. It is used both as the import id and as
        ' the id of each row.
        Return Guid.NewGuid.ToString
    End Function

    ''' <summary>
    ''' Erzeugt der Parent Id eimer ParentChildRow.
    ''' </summary>
    ''' <param name="parentChildRow">ParentChildRow.</param>
    ''' <returns>ParentChildRow.Parent?.Id</returns>
    Private Shared Function CreateParentId(ByVal parentChildRow As ParentChildRow) As String
        ' Returns Nothing for a row without a parent, that is, for a top-level element.
        Return parentChildRow.Parent?.Id
    End Function

    ''' <summary>
    ''' Die Namen der MetaData-Tabellen-Spalten.
    ''' </summary>
    Friend Function GetMetaDataPropertyNames() As System.Collections.Generic.ICollection(Of String)
        ' A read-only view, so callers cannot change the alias names that the column
        ' validation counts.
        Return _parameter.MetaDataAlias.Names.AsReadOnly
    End Function

    ''' <summary>
    ''' Erzeugt eine neue MetaDataRow, welche in diesen Import eingesetzt werden kann.
    ''' </summary>
    ''' <param name="import">Datenimport, in den die MetaDataRow eingesetzt werden soll.</param>
    ''' <returns>Neu erzeugte MetaDataRow.</returns>
    Friend Function CreateMetaDataRow(ByVal import As TempDbImport) As IMetaDataRow
        ' NewRow gives a detached row with the table's columns. It only joins the table in
        ' AddMetaDataRow.
        Return New MetaDataRow(CreateId, import.MetaDataTableTag.NewRow, _parameter.MetaDataAlias)
    End Function

    ''' <summary>
    ''' Fügt die bearbeitete MetaDataRow in diesen Import ein. Hierbei ist zu beachten,
    ''' dass nur MetaDataRows, welche vorher über CreateMetaDataRow erzeugt wurden, 
    ''' gültig sind.
    ''' </summary>
    ''' <param name="row">Einzufügende MetaDataRow.</param>
    Friend Sub AddMetaDataRow(ByVal import As TempDbImport, ByVal row As IMetaDataRow)
        ' The cast fails with InvalidCastException for rows not made by CreateMetaDataRow.
        ' Rows.Add throws if the row belongs to another import's table or has already been
        ' added.
        Dim typedRow As MetaDataRow = CType(row, MetaDataRow)
        Dim dataRow As DataRow = typedRow.DataRow
        ' GUID groups all rows of one import. DPSGUID is the row's own id.
        dataRow("GUID") = import.Id
        dataRow("DPSGUID") = typedRow.Id
        import.MetaDataTableTag.Rows.Add(dataRow)
    End Sub

    ''' <summary>
    ''' Die Namen der ParentChild-Tabellen-Spalten.
    ''' </summary>
    Friend Function GetParentChildPropertyNames() As System.Collections.Generic.ICollection(Of String)
        Return _parameter.ParentChildAlias.Names.AsReadOnly
    End Function

    ''' <summary>
    ''' Erzeugt eine neue ParentChildRow, welche in diesen Import eingesetzt werden kann.
    ''' </summary>
    ''' <param name="import">Datenimport, in den die ParentChildRow eingesetzt werden soll.</param>
    ''' <returns>Neu erzeugte ParentChildRow.</returns>
    Friend Function CreateChildRow(ByVal import As TempDbImport, ByVal parent As IMetaDataRow) As ParentChildRow
        Return New ParentChildRow(CType(CreateMetaDataRow(import), MetaDataRow), import.ParentChildTableTag.NewRow, parent, _parameter.ParentChildAlias)
    End Function

    ''' <summary>
    ''' Fügt die bearbeitete ParentChildRow in diesen Import ein. Hierbei ist zu beachten,
    ''' dass nur ParentChildRows, welche vorher über CreateChildRow erzeugt wurden, 
    ''' gültig sind.
    ''' </summary>
    ''' <param name="row">Einzufügende ParentChildRow.</param>
    Friend Sub AddParentChildRow(ByVal import As TempDbImport, ByVal row As IParentChildRow)
        Dim typedRow As ParentChildRow = CType(row, ParentChildRow)
        Dim dataRow As DataRow = typedRow.ParentChildDataRow
        ' The child's MetaData row is added first, so every ParentChild row has a MetaData row
        ' in the same import. Adding the same child twice fails here, before the ParentChild
        ' table is touched.
        AddMetaDataRow(import, typedRow.MetaData)
        dataRow("GUID") = import.Id
        dataRow("DPSGUIDChild") = typedRow.Id
        dataRow("DPSGUIDParent") = CreateParentId(typedRow)
        import.ParentChildTableTag.Rows.Add(dataRow)
    End Sub

    ''' <summary>
    ''' Erzeugt einen neuen Datenimport in die temporäre Datenbank. Anhand des
    ''' zurückgelieferten Objekts können Datensätze der XML/MDB-Datei vermerkt
    ''' werden, um sie später komplett zu übernehmen oder rückgängig zu machen.
    ''' </summary>
    ''' <returns>Objekt zur Aufzeichnung der ermittelten Datensätze.</returns>
    Public Function CreateImport() As ITempDbImport Implements ITempDb.CreateImport
        Dim metaData_table As DataTable
        Dim parentChildTable As DataTable
        ' The connection is only needed to read both schemas. It is disposed before
        ' validation, and rows are then built offline.
        Using connection As SqlConnection = CreateConnection(_parameter)
            metaData_table = CreateEmptyDataTable(connection, "MetaData")
            parentChildTable = CreateEmptyDataTable(connection, "ParentChild")
        End Using
        ' The tables need at least as many numbered Attribute columns as there are alias
        ' names.
        ValidateRequiredMetaDataTableColumns(metaData_table, _parameter.MetaDataAlias.Names.Count)
        ValidateRequiredParentChildTableColumns(parentChildTable, _parameter.ParentChildAlias.Names.Count)
        ' The tags are set in the initializer before the import is returned, because
        ' CreateMetaDataRow calls NewRow on them.
        Return New TempDbImport(CreateId, Me) With {.MetaDataTableTag = metaData_table, .ParentChildTableTag = parentChildTable}
    End Function

    ''' <summary>
    ''' Übernimmt einen kompletten Datenimport aus der temporären Datenbank
    ''' in die Parent- und MetaData-Tabelle der SOLROTIA-DB.
    ''' </summary>
    ''' <param name="import">Zu übernehmender Datenimport.</param>
    Public Sub ExecuteImport(ByVal import As ITempDbImport) Implements ITempDb.ExecuteImport
        If import Is Nothing Then Throw New ArgumentNullException("import")

        ' Only imports created by CreateImport pass this cast.
        Dim typedImport As TempDbImport = CType(import, TempDbImport)
        Using connection As SqlConnection = CreateConnection(_parameter)
            ' MetaData is written before ParentChild, so the rows that the ParentChild ids
            ' point to are already present.
            UpdateDataTable(connection, typedImport.MetaDataTableTag)
            UpdateDataTable(connection, typedImport.ParentChildTableTag)
        End Using
    End Sub

End Class
