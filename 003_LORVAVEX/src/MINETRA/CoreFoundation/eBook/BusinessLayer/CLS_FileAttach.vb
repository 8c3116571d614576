Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer
    ''' <summary>Files kept with records of the program (dbFILEATTACH, System database).</summary>
    Public Class CLS_FileAttach

        ''' <summary>Stores the file; returns the rows added (1).</summary>
        Public Function Save(ByVal info As CLS_FileAttachInfo) As Integer
            ' FileData is sent as varbinary(max) (size -1), so a file of any length goes in whole,
            ' and a Nothing FileData is stored as NULL. CObj gives the If operator a common Object
            ' type for Byte() and DBNull. The other values pass through Param_ unchanged.
            Return CLS_QUERY.Execute_(
                "INSERT INTO dbFILEATTACH (PROGRAMSEC, IDSEC, FILENAME, CONTENTTYPE, ATTACHDATE, FILEDATA) " &
                "VALUES (@Program, @Id, @File, @Type, @Date, @Data)",
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                CLS_QUERY.Param_("@Program", info.ProgramSec), CLS_QUERY.Param_("@Id", info.IdSec),
                CLS_QUERY.Param_("@File", info.FileName), CLS_QUERY.Param_("@Type", info.ContentType),
                CLS_QUERY.Param_("@Date", info.AttachDate),
                New System.Data.SqlClient.SqlParameter("@Data", SqlDbType.VarBinary, -1) With {.Value = If(info.FileData, CObj(DBNull.Value))})
        End Function
    End Class
End Namespace
