' Reads one value from a DataTable held in a run-context variable and stores it in another
' variable. Run checks its inputs in a fixed order: the table variable, the row, the column, then
' the output variable, so each missing or invalid setting stops with its own message before any
' lookup happens. Row and column are one-based and may contain variable references, which are
' resolved first. A row equal to the Resultlist_Row_List1 text switches from reading a cell to
' reading a column name. IsInteger decides whether a resolved row or column is a position, and a
' column that is not an integer is used as a name.
Imports System.Data
Imports System.ComponentModel
Imports QuateTor.Interfaces

Imports TupleResultlist = System.Tuple(Of System.Data.DataTable, System.Object)

<Action("{BA203DB4-0B94-4925-A78D-B6FA4DDF0237}",
      Name:="read resultlist",
      Title:="Resultlist_Title",
      Description:="Resultlist_Description",
      Category:="SqlCommand_Category",
      Position:=3,
      AllowSubAction:=False)>
Public Class Resultlist
    Implements IAction

    #Region "Properties"

    ''' <summary>
    ''' Name of the variable that holds the source DataTable; the default comes from the language
    ''' resources.
    ''' </summary>
    Private _Datatable As String = My.Resources.Language.SqlCommand_Datatable_DefaultValue
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayNameAttribute("Resultlist_Datatable_DisplayName")>
    <DescriptionAttribute("Resultlist_Datatable_Description")>
    <DefaultValueAttribute("Resultlist_Datatable_DefaultValue")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Datatable() As String
        Get
            Return _Datatable
        End Get
        Set(ByVal Value As String)
            _Datatable = Value
        End Set
    End Property

    ''' <summary>
    ''' Either the Resultlist_Row_List1 text, compared case-insensitively, which makes Run return
    ''' the column name, or a one-based row number that may be given through a variable.
    ''' </summary>
    Private _Row As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Resultlist_Row_DisplayName")>
    <Description("Resultlist_Row_Description")>
    <DefaultValue("1")>
    <PropertyOrder(2)>
    <Required>
    <List(True, True, "Resultlist_Row_List1")>
    Public Property Row() As String
        Get
            Return _Row
        End Get
        Set(ByVal Value As String)
            _Row = Value
        End Set
    End Property

    ''' <summary>
    ''' One-based column number or a column name; a name may be wrapped in a single pair of double
    ''' quotes, which Run strips.
    ''' </summary>
    Private _Column As String = String.Empty
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Resultlist_Column_DisplayName")>
    <Description("Resultlist_Column_Description")>
    <DefaultValue("1")>
    <PropertyOrder(3)>
    <Required()>
    <Variable(False)>
    Public Property Column() As String
        Get
            Return _Column
        End Get
        Set(ByVal Value As String)
            _Column = Value
        End Set
    End Property

    ''' <summary>
    ''' Variable that receives the read value; it is written only after the lookup has succeeded.
    ''' </summary>
    Private _Variable As String = String.Empty
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("Resultlist_Variable_DisplayName")>
    <Description("Resultlist_Variable_Description")>
    <PropertyOrder(1)>
    <Required()>
    <Variable(True)>
    Public Property Variable() As String
        Get
            Return _Variable
        End Get
        Set(ByVal Value As String)
            _Variable = Value
        End Set
    End Property

    #End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        'Resultlist variable on which to operate
        If Datatable Is Nothing OrElse Datatable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.SqlCommand_Run_NoResultListVariable)
        End If
        Dim resultTable As DataTable
        Try
            ' Any failure here, including the Nothing check on the next line, is caught and
            ' replaced by the same message naming the variable.
            resultTable = context.Variable.Get(Datatable)
            If resultTable Is Nothing Then Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_NoResultlistInVariable, Datatable))
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_NoResultlistInVariable, Datatable))
        End Try

        'Row
        If Row Is Nothing OrElse Row.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Resultlist_Run_NoRowSpecified)
        End If
        Dim rowNumber As Integer = 0
        ' In header mode rowNumber stays 0 and no row range check is made, so a table with no rows
        ' still yields its column names.
        If Not Row.ToLower = My.Resources.Language.Resultlist_Row_List1.ToLower Then
            Dim rowString As String = context.Variable.Resolve(Row)
            ' For example "3" passes, while "2.5" or "abc" is rejected here.
            If Not IsInteger(rowString) Then
                Throw New ApplicationException(My.Resources.Language.Resultlist_Run_RowNotInteger)
            End If
            ' Row "1" maps to index 0. The error messages below report the one-based row as
            ' entered, so Row "0" reports 0.
            rowNumber = CInt(rowString) - 1
            If rowNumber < 0 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_RowNotGreaterZero, (rowNumber + 1).ToString))
            End If
            ' With 5 rows, Row "6" gives index 5 and fails with a message reporting 6 and 5.
            If rowNumber >= resultTable.Rows.Count Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_GreaterRowThanRowCount, (rowNumber + 1).ToString, resultTable.Rows.Count.ToString))
            End If
        End If

        'Column
        If Column Is Nothing OrElse Column.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Resultlist_Run_NoColumnSpecified)
        End If
        Dim colString As String = context.Variable.Resolve(Column)
        Dim colItem As Object
        ' A value with quotes must start and end with one and split into at most three parts:
        ' "Amount" splits into an empty part, Amount and an empty part and passes, whereas "a"b"
        ' gives four parts and is rejected.
        If InStr(colString, """") > 0 Then
            If Not colString.StartsWith("""") Then
                Throw New ApplicationException(My.Resources.Language.Resultlist_Run_ColumnWrongFormat)
            End If
            If Not colString.EndsWith("""") Then
                Throw New ApplicationException(My.Resources.Language.Resultlist_Run_ColumnWrongFormat)
            End If
            If Split(colString, """").GetUpperBound(0) > 2 Then
                Throw New ApplicationException(My.Resources.Language.Resultlist_Run_ColumnWrongFormat)
            End If
        End If
        ' An integer selects the column by position; any other text, once its quotes are removed,
        ' is kept as a name, so colItem holds either an Integer or a String.
        If IsInteger(colString) Then
            colItem = CInt(colString) - 1
            If colItem < 0 Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_ColumnNotGreaterZero, (colItem + 1).ToString))
            End If
            If colItem >= resultTable.Columns.Count Then
                Throw New ApplicationException(String.Format(My.Resources.Language.Resultlist_Run_GreaterColumnThanColumnCount, (colItem + 1).ToString, resultTable.Columns.Count.ToString))
            End If
        Else
            'colum string
            colItem = Replace(colString, """", "")
        End If

        'Variable für Rückgabe
        If Variable Is Nothing OrElse Variable.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Resultlist_Run_NoVariableSpecified)
        End If

        'set result null
        Dim result As Object = Nothing
        ' Any lookup failure, such as an unknown column name, is passed on to the caller and
        ' nothing is stored in Variable.
        Try
            ' Because colItem is typed Object, the Item overload that takes an index or the one
            ' that takes a name is chosen at run time from the value it holds.
            If Row.ToLower = My.Resources.Language.Resultlist_Row_List1.ToLower Then
                result = resultTable.Columns.Item(colItem).ColumnName
            Else
                result = resultTable.Rows(rowNumber).Item(colItem)
            End If
        Catch ex As Exception
            Throw
        End Try
        'Result
        context.Variable.Set(Variable, result)
        'Log
        Dim resultString As String = "Nothing"
        ' A database null is not Nothing, so it is stored as DBNull and logged through its
        ' ToString, which is empty.
        If Not result Is Nothing Then
            resultString = result.ToString
        End If
        context.Log(IRunContext.LogLevel.Info, String.Format("{0}: {1} = {2}", My.Resources.Language.Resultlist_Title, Variable, resultString))
    End Sub

    ''' <summary>
    ''' Returns True when the value is numeric and equal to its integer part, so "7" is True and
    ''' "7.5" is False because Int gives 7; any conversion error, such as an overflow in CDec,
    ''' yields False instead of throwing.
    ''' </summary>
    Private Function IsInteger(num As Object) As Boolean
        Try
            If num Is Nothing Then Return False
            If IsNumeric(num) Then
                Return CDec(Microsoft.VisualBasic.Int(num)) = CDec(num)
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
