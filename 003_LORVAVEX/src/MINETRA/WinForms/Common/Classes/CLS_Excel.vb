Namespace MINETRA.WinForms.Common.Classes
    ''' <summary>Excel export of the program's grids.</summary>
    Public Class CLS_Excel

        ''' <summary>Writes the grid's rows to an Excel file and opens it.</summary>
        Public Shared Sub ExportAndOpenExcelFile(ByVal grid As DevExpress.XtraGrid.GridControl)
            Throw New NotImplementedException("issue 7: exportar a Excel (CLS_Excel.ExportAndOpenExcelFile)")
        End Sub
    End Class
End Namespace
