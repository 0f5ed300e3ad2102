' Stand-in for SpreadsheetGear.Data.SetDataFlags: how IRange.CopyFromDataTable writes a table.
Namespace SpreadsheetGear.Data

    <Flags>
    Public Enum SetDataFlags
        None = 0
        NoColumnHeaders = 1
    End Enum

End Namespace
