Imports System.IO

Namespace PROCNASA.BusinessLayer
    ''' <summary>
    ''' Corporate configuration: "&lt;name&gt;.xml" in the program's folder, naming the corporate database.
    ''' </summary>
    Public Class CLS_ConfigCorp
        Private ReadOnly m_Name As String

        ''' <summary>
        ''' Stays "" unless Read finds the file, a first table with a row, and this column.
        ''' </summary>
        Public Property DbMinetraDataBase As String = ""

        Public Sub New(ByVal name As String)
            m_Name = name
        End Sub

        Public Sub Read()
            ' Looks in the working directory at the time of the call. A missing file leaves the
            ' current value unchanged.
            Dim fileName As String = Path.Combine(Environment.CurrentDirectory, m_Name & ".xml")
            If Not File.Exists(fileName) Then Return
            Dim data As New DataSet(m_Name)
            data.ReadXml(fileName)
            ' Only the first row of the first table is used, and a DBNull value becomes "" through
            ' ToString.
            If data.Tables.Count > 0 AndAlso data.Tables(0).Rows.Count > 0 AndAlso data.Tables(0).Columns.Contains("DbMinetraDataBase") Then
                DbMinetraDataBase = data.Tables(0).Rows(0)("DbMinetraDataBase").ToString
            End If
        End Sub
    End Class
End Namespace
