' Runs a SQL query against a ViewBox datasource and puts the returned DataTable into a run
' variable. SqlStatement is resolved against the run's variables and may yield either query text
' or a path to a .sql file, whose content is then read and resolved again. The Datasource option
' sends the query either to the global ViewBox datasource or to the datasource of one class chosen
' by Guid.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports System.IO

<Action("{1560DC99-C18C-44CA-BA81-2CC575E18932}",
        Name:="ViewBox SQL Command", Title:="ViewBoxSql_Title", Description:="ViewBoxSql_Description", Category:="ViewBox_Category",
        Position:=2, AllowSubAction:=False)>
Public Class ViewBoxSql : Implements IAction

    ''' <summary>
    ''' Numbering starts at 1, so no member has the value 0. A value other than ViewBox or Class
    ''' matches no branch in Run and leaves the output variable unset.
    ''' </summary>
    Public Enum DatasourceOriginEnum
        <Description("ViewBoxSql_DatasourceOriginEnum_ViewBox")>
        ViewBox = 1
        <Description("ViewBoxSql_DatasourceOriginEnum_Class")>
        [Class]
    End Enum

    ''' <summary>
    ''' Action Datasource Origin
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ViewBoxSql_Datasource_DisplayName")>
    <Description("ViewBoxSql_Datasource_Description")>
    <DefaultValue(DatasourceOriginEnum.ViewBox)>
    <PropertyOrder(1)>
    Public Property Datasource As DatasourceOriginEnum = DatasourceOriginEnum.ViewBox

    ''' <summary>
    ''' Class Guid for the sql query
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ViewBoxSql_ClassGuid_DisplayName")>
    <Description("ViewBoxSql_ClassGuid_Description")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property ClassGuid As String = ""

    ''' <summary>
    ''' Sql Statement
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ViewBoxSql_SqlStatement_DisplayName")>
    <Description("ViewBoxSql_SqlStatement_Description")>
    <PropertyOrder(3)>
    <File(FileAttribute.FileDialog.Open,
          "ViewBoxSql_SqlStatement_DialogTitle", "ViewBoxSql_SqlStatement_DialogFilter")>
    <SyntaxEditor(SyntaxEditorAttribute.SyntaxType.Sql, SyntaxEditorAttribute.IoType.Input, False,
                  "ViewBoxSql_SqlStatement_DisplayName", "ViewBoxSql_SqlStatement_DialogTitle", "ViewBoxSql_SqlStatement_DialogFilter")>
    <Required>
    <Variable(False)>
    Public Property SqlStatement As String = ""

    ''' <summary>
    ''' Datatable for Sql Statement
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("ViewBoxSql_Datatable_DisplayName")>
    <Description("ViewBoxSql_Datatable_Description")>
    <DefaultValue("ViewBoxSql_Datatable_DefaultValue")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property Datatable As String = My.Resources.Language.ViewBoxSql_Datatable_DefaultValue

#Region "IAction Interface"

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements IAction.Run
        ' Check all parameters
        If String.IsNullOrEmpty(SqlStatement) Then Throw New ApplicationException(My.Resources.Language.ViewBoxSql_Run_NoSqlStatement)
        If String.IsNullOrEmpty(Datatable) Then Throw New ApplicationException(My.Resources.Language.ViewBoxSql_Run_NoResultListVariable)
        ' ClassGuid is required only for the Class origin, and this check tests its unresolved
        ' text.
        If Datasource = DatasourceOriginEnum.Class AndAlso String.IsNullOrEmpty(ClassGuid) Then Throw New ApplicationException(My.Resources.Language.ViewBoxSql_Run_NoClassGuidVariable)

        ' Initialize ViewBox
        If Not Global.ViewBox.ViewBoxSettings.Initialized Then Global.ViewBox.ViewBoxSettings.Initialize()

        ' Resolve
        Dim sqlQuery = context.Variable.Resolve(SqlStatement)
        ' Stays Nothing unless a branch below returns a table.
        Dim dt As DataTable = Nothing

        ' Check if a file must be read
        If sqlQuery.EndsWith(".sql", StringComparison.OrdinalIgnoreCase) Then
            ' A resolved value ending in .sql, in any letter case, is treated as a file path. The
            ' file is read with the system default encoding and resolved again, so variables
            ' written inside the file are replaced, and the log shows the query after that step.
            Dim filePath = sqlQuery
            ' Create absolute path
            If Path.GetPathRoot(filePath).Length <= 1 Then
                ' A root of at most one character means the path is relative: "queries\x.sql" has
                ' root "" and "\queries\x.sql" has root "\". Leading backslashes are trimmed so
                ' Path.Combine does not treat the path as rooted. With a job at C:\Jobs\a.job,
                ' both become C:\Jobs\queries\x.sql, while "C:\q\x.sql" (root "C:\") is used as
                ' is.
                filePath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(context.RunInfo(IRunContext.RunInfoType.JobPath)), sqlQuery.TrimStart("\"c)))
            End If
            ' Check if the file exists
            If Not File.Exists(filePath) Then Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxSql_Run_SqlFileNotFound, sqlQuery))
            ' open file
            sqlQuery = File.ReadAllText(filePath, System.Text.Encoding.Default)
            ' resolve the file to get the variable content
            sqlQuery = context.Variable.Resolve(sqlQuery)

            ' Log message
            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.ViewBoxSql_Title} ({filePath}): {sqlQuery}")
        Else
            ' Log message
            context.Log(IRunContext.LogLevel.Info, $"{My.Resources.Language.ViewBoxSql_Title}: {sqlQuery}")
        End If

        ' Initialize ViewBox
        If Not Global.ViewBox.ViewBoxSettings.Initialized Then Global.ViewBox.ViewBoxSettings.Initialize()
        ' Check Datasource
        Select Case Datasource
            ' CType requires the global datasource to be a DatabaseSql; any other type throws
            ' InvalidCastException before the query runs.
            Case DatasourceOriginEnum.ViewBox
                ' get sql from viewbox
                dt = CType(Global.ViewBox.ViewBoxSettings.Datasource, Global.ViewBox.DatabaseSql).Read(sqlQuery, False)
            Case DatasourceOriginEnum.Class
                ' get classguid
                Dim guid = context.Variable.Resolve(ClassGuid)
                ' Checked again after resolution, because ClassGuid may name a variable whose
                ' value is empty.
                If String.IsNullOrEmpty(guid) Then Throw New ApplicationException(My.Resources.Language.ViewBoxSql_Run_NoClassGuid)
                ' get class
                Dim cls = Global.ViewBox.ClassList.GetClassByGuid(guid)
                ' An unknown Guid fails, with the resolved Guid in the message, instead of falling
                ' back to the global datasource.
                If cls Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.ViewBoxSql_Run_NoClassFound, guid))

                ' get sql from class
                dt = cls.Datasource.Read(sqlQuery, False)
        End Select

        ' set the variable if something is send back
        If dt IsNot Nothing Then context.Variable.Set(Datatable, dt)
    End Sub

#End Region

End Class
