Imports QuateTor.Interfaces
Imports System.ComponentModel

<ActionAttribute("{74C183B3-1AC0-48C0-BE0B-66CBAFDB9367}",
                 Name:="CleanTempTable Datasource",
                 Title:="CleanTempTable_Title",
                 Description:="CleanTempTable_Description",
                 Category:="Update_Category",
                 Position:=1,
                 AllowSubAction:=False,
                 UseTimeout:=False)>
Public Class CleanTempTableDatasource
    Implements IAction

#Region "Input"
    'Taask GUID
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolrotiaTaskId_DisplayName")>
    <Description("CleanTempTable_SolrotiaTaskId_Description")>
    <PropertyOrder(1), Variable(False), Required()>
    Public Property SolrotiaTaskId As String = ""

#End Region

    'Datasource
    <CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1), Variable(True), Required()>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Deletes the staged rows of one task from MetaData and ParentChild, or every row when
    ''' SolrotiaTaskId is "*". The table names are fixed here, while the export reads them from its
    ''' properties.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Variables
        Dim solrotiaTaskIdValue As String = context.Variable.Resolve(SolrotiaTaskId)

        'If no solrotia task id defined throw error
        If String.IsNullOrEmpty(solrotiaTaskIdValue) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoSolrotiaTaskId)
        End If

        'get datasource from variable
        Dim datasourceValues As Dictionary(Of String, Object) = CType(context.Variable.Get(Me.Datasource), Dictionary(Of String, Object))

        ' check if datasource is defined correctly
        If datasourceValues Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceValues) Then
            ' Reached when the named variable is unset or SqlUtil.CheckDatasource rejects its
            ' values; the message names the variable.
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
        End If

        Try
            Dim sql As New SqlUtil(datasourceValues)
            ' Same filter as the export: "*" means no WHERE clause, and single quotes are doubled
            ' so the GUID stays one literal.
            Dim criteria As String = If(solrotiaTaskIdValue.Equals("*"), "", String.Format(" WHERE GUID='{0}'", solrotiaTaskIdValue.Replace("'", "''")))

            Dim sqlTxt As String = String.Empty
            ' Delete MetaData Table
            sqlTxt = "DELETE FROM MetaData" & criteria
            sql.Execute(sqlTxt)
            sqlTxt = "DELETE FROM ParentChild" & criteria
            sql.Execute(sqlTxt)

        Catch ex As Exception
            ' Every failure leaves as ApplicationException carrying only the message text.
            Throw New ApplicationException(ex.Message)
        End Try


    End Sub
End Class
