' SpreadsheetGear stand-in, not the real library: the flags IWorkbook.GetDataSet takes.
Namespace SpreadsheetGear.Data
    ''' <summary>How IWorkbook.GetDataSet turns the cells of each sheet into a DataTable.</summary>
    <Flags>
    Public Enum GetDataFlags
        ''' <summary>First row gives the column names; columns are typed from their values; cells keep their values.</summary>
        None = 0
        ''' <summary>The first row is data; columns are named Column1, Column2, ...</summary>
        NoColumnHeaders = 1
        ''' <summary>Every column is of type Object.</summary>
        NoColumnTypes = 2
        ''' <summary>Every cell is the text the sheet displays (its number format applied).</summary>
        FormattedText = 4
    End Enum
End Namespace
