' Stand-in for SpreadsheetGear.IRange (a class here): a block of cells of one sheet, zero-based,
' whose values and formulas are read, written and calculated through NPOI.
Imports NPOI.SS.UserModel

Namespace SpreadsheetGear

    Partial Public Class IRange

        Friend ReadOnly Worksheet As IWorksheet
        Friend ReadOnly Row1, Column1, Row2, Column2 As Integer

        Friend Sub New(worksheet As IWorksheet, row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer)
            Me.Worksheet = worksheet
            Me.Row1 = row1
            Me.Column1 = column1
            Me.Row2 = row2
            Me.Column2 = column2
        End Sub

        ''' <summary>One cell, counted from the top left cell of this range.</summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(Worksheet, Row1 + row, Column1 + column, Row1 + row, Column1 + column)
            End Get
        End Property

        ''' <summary>A block of cells, counted from the top left cell of this range.</summary>
        Default Public ReadOnly Property Item(row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer) As IRange
            Get
                Return New IRange(Worksheet, Me.Row1 + row1, Me.Column1 + column1, Me.Row1 + row2, Me.Column1 + column2)
            End Get
        End Property

        ''' <summary>The top left cell, or Nothing where it was never written and create is False.</summary>
        Friend Function GetCell(row As Integer, column As Integer, create As Boolean) As ICell
            Dim r As IRow = Worksheet.Sheet.GetRow(row)
            If r Is Nothing Then
                If Not create Then Return Nothing
                r = Worksheet.Sheet.CreateRow(row)
            End If
            Dim c As ICell = r.GetCell(column)
            If c Is Nothing AndAlso create Then c = r.CreateCell(column)
            Return c
        End Function

        ''' <summary>
        ''' Text starting with "=" becomes a formula (a parse error throws); other text is a number
        ''' where the workbook's culture reads it as one, else text.
        ''' </summary>
        Public Property Formula As String
            Get
                Return ReadFormula()
            End Get
            Set(value As String)
                Dim c As ICell = GetCell(Row1, Column1, True)
                If value IsNot Nothing AndAlso value.StartsWith("=") Then
                    c.SetCellFormula(value.Substring(1))
                Else
                    Dim number As Double
                    If Double.TryParse(value, Globalization.NumberStyles.Float, Worksheet.Workbook.Culture, number) Then
                        c.SetCellValue(number)
                    Else
                        c.SetCellValue(value)
                    End If
                End If
                Worksheet.Workbook.Evaluator.ClearAllCachedResultValues()
            End Set
        End Property

        Private Function Evaluate() As CellValue
            Dim c As ICell = GetCell(Row1, Column1, False)
            If c Is Nothing Then Return Nothing
            Return Worksheet.Workbook.Evaluator.Evaluate(c)
        End Function

        ''' <summary>The calculated value: Double, String, Boolean, a ValueError, or Nothing when empty.</summary>
        Public Property Value As Object
            Get
                Dim v As CellValue = Evaluate()
                If v Is Nothing Then Return Nothing
                Select Case v.CellType
                    Case CellType.Numeric : Return v.NumberValue
                    Case CellType.String : Return If(v.StringValue = "", Nothing, v.StringValue)
                    Case CellType.Boolean : Return v.BooleanValue
                    Case CellType.Error : Return ToValueError(v.ErrorValue)
                    Case Else : Return Nothing
                End Select
            End Get
            Set(value As Object)
                SetValue(value)
            End Set
        End Property

        Public ReadOnly Property ValueType As ValueType
            Get
                Dim v As Object = Value
                If v Is Nothing Then Return ValueType.Empty
                If TypeOf v Is Double Then Return ValueType.Number
                If TypeOf v Is Boolean Then Return ValueType.Logical
                If TypeOf v Is ValueError Then Return ValueType.Error
                Return ValueType.Text
            End Get
        End Property

        Private Shared Function ToValueError(code As Byte) As ValueError
            Select Case FormulaError.ForInt(code).String
                Case "#NULL!" : Return ValueError.Null
                Case "#DIV/0!" : Return ValueError.Div0
                Case "#REF!" : Return ValueError.Ref
                Case "#NAME?" : Return ValueError.Name
                Case "#NUM!" : Return ValueError.Num
                Case "#N/A" : Return ValueError.NA
                Case Else : Return ValueError.Value
            End Select
        End Function

        ''' <summary>
        ''' The cells of this range as a table: the first row gives the column names unless
        ''' NoColumnHeaders is set (then Column1, Column2, ...); FormattedText gives each cell as
        ''' shown in the workbook's culture, else its value.
        ''' </summary>
        Public Function GetDataTable(flags As Data.GetDataFlags) As DataTable
            Dim formatted As Boolean = (flags And Data.GetDataFlags.FormattedText) <> 0
            Dim headers As Boolean = (flags And Data.GetDataFlags.NoColumnHeaders) = 0
            Dim formatter As New DataFormatter(Worksheet.Workbook.Culture)
            Dim table As New DataTable()
            For col As Integer = Column1 To Column2
                Dim name As String = Nothing
                If headers Then name = TryCast(Me(0, col - Column1).Value, Object)?.ToString()
                If String.IsNullOrEmpty(name) OrElse table.Columns.Contains(name) Then name = "Column" & (col - Column1 + 1).ToString()
                table.Columns.Add(name, If(formatted, GetType(String), GetType(Object)))
            Next
            For row As Integer = Row1 + If(headers, 1, 0) To Row2
                Dim values(Column2 - Column1) As Object
                For col As Integer = Column1 To Column2
                    If formatted Then
                        Dim c As ICell = GetCell(row, col, False)
                        values(col - Column1) = If(c Is Nothing, "", formatter.FormatCellValue(c, Worksheet.Workbook.Evaluator))
                    Else
                        values(col - Column1) = If(Me(row - Row1, col - Column1).Value, DBNull.Value)
                    End If
                Next
                table.Rows.Add(values)
            Next
            Return table
        End Function

    End Class

End Namespace
