' Stand-in for SpreadsheetGear.ValueType and SpreadsheetGear.ValueError: the kind of a cell's value
' and the error a formula gave.
Namespace SpreadsheetGear

    Public Enum ValueType
        Empty
        Number
        Text
        Logical
        [Error]
    End Enum

    Public Enum ValueError
        Null
        Div0
        Value
        Ref
        Name
        Num
        NA
    End Enum

End Namespace
