Namespace MINETRA.CoreFoundation.Estuder.EntityObjects
    ''' <summary>An entry of the audit log (dbBITACORA).</summary>
    Public Class CLS_BitacoraInfo
        ''' <summary>Kind of entry, stored in dbBITACORA.TIPO.</summary>
        Public Enum eType
            Entrada = 1
            Salida = 2
            ''' <summary>The same event as Salida (the training area writes it under this name).</summary>
            LOG_OUT = 2
            Opcion = 3
            Operacion = 4
            Licencia = 5
        End Enum

        ''' <summary>The name of the kind of entry shown to the user.</summary>
        Public Shared Function Description(ByVal type As Integer) As String
            Select Case type
                Case eType.Entrada : Return "Entrada"
                Case eType.Salida : Return "Salida"
                Case eType.Opcion : Return "Opción"
                Case eType.Operacion : Return "Operación"
                Case eType.Licencia : Return "Licencia"
                Case Else : Return type.ToString
            End Select
        End Function
    End Class
End Namespace
