Namespace My.Resources

    ''' <summary>
    ''' The texts of the database actions (resources "QuateTor.Actions.Database.Language").
    ''' </summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("QuateTor.Actions.Database.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        ''' <summary>Datasource</summary>
        Friend Shared ReadOnly Property Datasource_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Datasource_Datasource_DefaultValue", Culture)
            End Get
        End Property

        ''' <summary>No variable is set for the datasource.</summary>
        Friend Shared ReadOnly Property Datasource_Run_NoDatasourceVariable() As String
            Get
                Return ResourceManager.GetString("Datasource_Run_NoDatasourceVariable", Culture)
            End Get
        End Property

        ''' <summary>Datasource</summary>
        Friend Shared ReadOnly Property Global_Datasource_DefaultValue() As String
            Get
                Return ResourceManager.GetString("Global_Datasource_DefaultValue", Culture)
            End Get
        End Property

        ''' <summary>The property "{0}" has no contents.</summary>
        Friend Shared ReadOnly Property Global_Msg_NoContentsInProperty() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoContentsInProperty", Culture)
            End Get
        End Property

        ''' <summary>The variable "{0}" holds no datasource.</summary>
        Friend Shared ReadOnly Property Global_Msg_NoDatasourceInVariable() As String
            Get
                Return ResourceManager.GetString("Global_Msg_NoDatasourceInVariable", Culture)
            End Get
        End Property

        ''' <summary>"{0}" gives no contents for the property "{1}".</summary>
        Friend Shared ReadOnly Property Global_Msg_VariableHasNoContents() As String
            Get
                Return ResourceManager.GetString("Global_Msg_VariableHasNoContents", Culture)
            End Get
        End Property

        ''' <summary>Job name</summary>
        Friend Shared ReadOnly Property QuateTorServerJobCreate_JobName_DisplayName() As String
            Get
                Return ResourceManager.GetString("QuateTorServerJobCreate_JobName_DisplayName", Culture)
            End Get
        End Property

        ''' <summary>Column name</summary>
        Friend Shared ReadOnly Property Resultlist_Row_List1() As String
            Get
                Return ResourceManager.GetString("Resultlist_Row_List1", Culture)
            End Get
        End Property

        ''' <summary>The column must be greater than zero ({0}).</summary>
        Friend Shared ReadOnly Property Resultlist_Run_ColumnNotGreaterZero() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_ColumnNotGreaterZero", Culture)
            End Get
        End Property

        ''' <summary>The column must be a number or a name in quotes.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_ColumnWrongFormat() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_ColumnWrongFormat", Culture)
            End Get
        End Property

        ''' <summary>The column index {0} is not below the column count {1}.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_GreaterColumnThanColumnCount() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_GreaterColumnThanColumnCount", Culture)
            End Get
        End Property

        ''' <summary>The row index {0} is not below the row count {1}.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_GreaterRowThanRowCount() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_GreaterRowThanRowCount", Culture)
            End Get
        End Property

        ''' <summary>No column is set.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_NoColumnSpecified() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_NoColumnSpecified", Culture)
            End Get
        End Property

        ''' <summary>The variable "{0}" holds no result list.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_NoResultlistInVariable() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_NoResultlistInVariable", Culture)
            End Get
        End Property

        ''' <summary>No row is set.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_NoRowSpecified() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_NoRowSpecified", Culture)
            End Get
        End Property

        ''' <summary>No output variable is set.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_NoVariableSpecified() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_NoVariableSpecified", Culture)
            End Get
        End Property

        ''' <summary>The row must be greater than zero ({0}).</summary>
        Friend Shared ReadOnly Property Resultlist_Run_RowNotGreaterZero() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_RowNotGreaterZero", Culture)
            End Get
        End Property

        ''' <summary>The row must be a whole number.</summary>
        Friend Shared ReadOnly Property Resultlist_Run_RowNotInteger() As String
            Get
                Return ResourceManager.GetString("Resultlist_Run_RowNotInteger", Culture)
            End Get
        End Property

        ''' <summary>Read result list</summary>
        Friend Shared ReadOnly Property Resultlist_Title() As String
            Get
                Return ResourceManager.GetString("Resultlist_Title", Culture)
            End Get
        End Property

        ''' <summary>Result list information</summary>
        Friend Shared ReadOnly Property ResultlistInfo_Title() As String
            Get
                Return ResourceManager.GetString("ResultlistInfo_Title", Culture)
            End Get
        End Property

        ''' <summary>Count</summary>
        Friend Shared ReadOnly Property ResultlistInfo_Variable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("ResultlistInfo_Variable_DefaultValue", Culture)
            End Get
        End Property

        ''' <summary>Resultlist</summary>
        Friend Shared ReadOnly Property SqlCommand_Datatable_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Datatable_DefaultValue", Culture)
            End Get
        End Property

        ''' <summary>The connection to the database could not be opened.</summary>
        Friend Shared ReadOnly Property SqlCommand_Run_ConnectionError() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Run_ConnectionError", Culture)
            End Get
        End Property

        ''' <summary>No variable is set for the result list.</summary>
        Friend Shared ReadOnly Property SqlCommand_Run_NoResultListVariable() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Run_NoResultListVariable", Culture)
            End Get
        End Property

        ''' <summary>No SQL statement is set.</summary>
        Friend Shared ReadOnly Property SqlCommand_Run_NoSqlStatement() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Run_NoSqlStatement", Culture)
            End Get
        End Property

        ''' <summary>Error running the SQL statement: {0}</summary>
        Friend Shared ReadOnly Property SqlCommand_Run_SqlError() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Run_SqlError", Culture)
            End Get
        End Property

        ''' <summary>The SQL file "{0}" was not found.</summary>
        Friend Shared ReadOnly Property SqlCommand_Run_SqlFileNotFound() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Run_SqlFileNotFound", Culture)
            End Get
        End Property

        ''' <summary>SQL command</summary>
        Friend Shared ReadOnly Property SqlCommand_Title() As String
            Get
                Return ResourceManager.GetString("SqlCommand_Title", Culture)
            End Get
        End Property

        ''' <summary>SQL command (datasource)</summary>
        Friend Shared ReadOnly Property SqlCommandDatasource_Title() As String
            Get
                Return ResourceManager.GetString("SqlCommandDatasource_Title", Culture)
            End Get
        End Property

    End Class

End Namespace
