' Stand-in for SpreadsheetGear.Data.GetDataFlags: how IRange.GetDataTable builds its table.
Namespace SpreadsheetGear.Data

    <Flags>
    Public Enum GetDataFlags
        None = 0
        NoColumnHeaders = 1
        FormattedText = 2
        NoColumnTypes = 4
    End Enum

End Namespace
