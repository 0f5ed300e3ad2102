' Stores either the row count or the column count of a DataTable, taken from a run-context
' variable, into an output variable and logs it. Run first checks that the table variable is named
' and readable. It then checks that an output variable is named. Only after that does it count,
' according to Type.
Imports System.Data
Imports System.ComponentModel
Imports QuateTor.Interfaces

Imports TupleResultlist = System.Tuple(Of System.Data.DataTable, System.Object)

<Action("{F23D121E-CE1C-4AB9-AD9D-34D446BAA9F6}",
  Name:="Resultlist information",
  Title:="ResultlistInfo_Title",
  Description:="ResultlistInfo_Description",
  Category:="SqlCommand_Category",
  Position:=4,
  AllowSubAction:=False)>
Public Class ResultlistInfo
    Implements IAction

#Region "Properties"

    ''' <summary>
    ''' Selects which count Run writes; RowCount, the first member, is also the initial value of
    ''' Type.
    ''' </summary>
    Public Enum InfoType
        <Description("ResultlistInfo_InfoType_Enum_RowCount")> RowCount
        <Description("ResultlistInfo_InfoType_Enum_ColumnCount")> ColumnCount
    End Enum

    Private _datatable As String = My.Resources.Language.SqlCommand_Datatable_DefaultValue
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("SqlCommand_Datatable_DisplayName")>
    <Description("Resultlist_Datatable_Description")>
    <DefaultValue("SqlCommand_Datatable_DefaultValue")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Datatable As String
        Get
            ' An unset or cleared value falls back to the resource default, so the getter never
            ' returns Nothing.
            If _datatable Is Nothing Then _datatable = My.Resources.Language.SqlCommand_Datatable_DefaultValue
            Return _datatable
        End Get
        Set(ByVal Value As String)
            _datatable = Value
        End Set
    End Property

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("ResultlistInfo_InfoType_DisplayName")>
    <Description("ResultlistInfo_InfoType_Description")>
    <DefaultValue(0)>
    <PropertyOrder(2)>
    <Required()>
    Public Property Type As InfoType = InfoType.RowCount

    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("ResultlistInfo_Variable_DisplayName")>
    <Description("ResultlistInfo_Variable_Description")>
    <DefaultValue("ResultlistInfo_Variable_DefaultValue")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Variable() As String = My.Resources.Language.ResultlistInfo_Variable_DefaultValue

#End Region

    ''' <summary>
    ''' Reads the table, counts, then writes the count as an Integer to Variable; nothing is written
    ''' if any check before the count fails.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Resultlist variable on which to operate
        If Datatable Is Nothing OrElse Datatable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoResultListVariable)
        End If
        Dim resultlist As DataTable
        Try
            ' Any exception while reading the variable is replaced by a message that names the
            ' table variable.
            resultlist = context.Variable.Get(Datatable)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_NoResultlistInVariable, Datatable))
        End Try

        'Variable für Rückgabe
        If Variable Is Nothing OrElse Variable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Resultlist_Run_NoVariableSpecified)
        End If

        'set result null
        Dim result As Object = Nothing
        ' For a table with 10 rows and 4 columns, RowCount stores 10 and ColumnCount stores 4.
        Select Case Type
            Case InfoType.ColumnCount
                result = resultlist.Columns.Count
            Case InfoType.RowCount
                result = resultlist.Rows.Count
        End Select

        'Result
        context.Variable.Set(Variable, result)
        'Log
        Dim resultString As String = "Nothing"
        If Not result Is Nothing Then
            resultString = result.ToString
        End If
        ' The log line shows the title, the output variable name and the count, for example Count
        ' = 10 after the title.
        context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", My.Resources.Language.ResultlistInfo_Title, Variable, resultString))
    End Sub

End Class
