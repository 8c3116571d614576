Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

''' <summary>
''' The T-SQL batch shapes the eBOOK forms send through SqlHelper to the System database, run on small book
''' tables: EP150010's totals cursor, frmUpdateBookFromBook's UPDATE ... FROM ... JOIN, frmUpdateExcel's TOP.
''' </summary>
<Collection("SqlServer")>
Public Class BookBatchTests
    Private ReadOnly db As SqlServerFixture
    Private ReadOnly cs As String

    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
    End Sub

    Private Sub MakeBook(name As String)
        ' The ENC table holds three documents A, B and C. The DET table holds two details for
        ' document 1, one for document 2, and one with NUM_DOC 0 that the totals filter leaves
        ' out. The test expects 0 back from SqlHelper for this whole batch.
        Assert.Equal(0, SqlHelper.ExecuteNonQuery(
            "CREATE TABLE dbENC" & name & " (NUM_DOC int, CLAVE varchar(20), IMPORTE money, TOT_IMPORTE money);" &
            "CREATE TABLE dbDET" & name & " (NUM_DOC int, IMPORTE money);" &
            "INSERT INTO dbENC" & name & " (NUM_DOC, CLAVE, IMPORTE) VALUES (1, 'A', 10);" &
            "INSERT INTO dbENC" & name & " (NUM_DOC, CLAVE, IMPORTE) VALUES (2, 'B', 20);" &
            "INSERT INTO dbENC" & name & " (NUM_DOC, CLAVE, IMPORTE) VALUES (3, 'C', 30);" &
            "INSERT INTO dbDET" & name & " (NUM_DOC, IMPORTE) VALUES (1, 1.5);" &
            "INSERT INTO dbDET" & name & " (NUM_DOC, IMPORTE) VALUES (1, 2.25);" &
            "INSERT INTO dbDET" & name & " (NUM_DOC, IMPORTE) VALUES (2, 4);" &
            "INSERT INTO dbDET" & name & " (NUM_DOC, IMPORTE) VALUES (0, 100);", cs))
    End Sub

    <Fact>
    Public Sub TotalsCursorBatchWritesTheDetailSumsIntoTheHeader()
        MakeBook("901")
        ' The cursor walks the per-document sums: document 1 gets 1.5 + 2.25 = 3.75 and document 2
        ' gets 4. Document 0 is filtered out, and document 3 has no details.
        Dim sql As String = "BEGIN TRAN;declare @key01 int, @value01 money" & vbNewLine &
            "declare c cursor forward_only for " &
            "select num_doc, sum(IMPORTE) as sum01 from dbDET901 where num_doc>0 group by num_doc" & vbNewLine &
            "open c" & vbNewLine & " fetch c into @key01, @value01" & vbNewLine &
            "while (@@FETCH_STATUS=0) begin " & vbNewLine &
            "  update dbENC901 set TOT_IMPORTE=@value01 where num_doc=@key01" & vbNewLine &
            "  fetch c into @key01, @value01 end" & vbNewLine & "COMMIT TRAN;"
        Assert.Equal(0, SqlHelper.ExecuteNonQuery(sql, cs))

        Dim totals As DataTable = SqlHelper.ExecuteDatatable("select NUM_DOC, TOT_IMPORTE from dbENC901 order by NUM_DOC", cs)
        Assert.Equal(3.75D, CDec(totals.Rows(0)("TOT_IMPORTE")))
        Assert.Equal(4D, CDec(totals.Rows(1)("TOT_IMPORTE")))
        ' Document 3 has no detail row, so the cursor never reaches it and its total stays NULL.
        Assert.True(IsDBNull(totals.Rows(2)("TOT_IMPORTE")))
    End Sub

    <Fact>
    Public Sub UpdateFromJoinCopiesMatchingKeysOnlyAndBadSqlFails()
        MakeBook("902")
        MakeBook("903")
        ' In book 903, A becomes 70 and B becomes 140, while C is renamed Z with 30, so only A and
        ' B have a matching key in 902.
        SqlHelper.ExecuteNonQuery("UPDATE dbENC903 SET IMPORTE = IMPORTE * 7 WHERE CLAVE <> 'C'; UPDATE dbENC903 SET CLAVE='Z' WHERE CLAVE='C'", cs)

        ' The join on CLAVE copies 70 into A and 140 into B of book 902.
        Assert.Equal(0, SqlHelper.ExecuteNonQuery("begin tran; update a set a.IMPORTE=b.IMPORTE from dbENC902 a JOIN dbENC903 b ON (a.CLAVE=b.CLAVE); commit tran;", cs))

        ' Ordered by amount descending, B (140) comes before A (70).
        Dim rows As DataTable = SqlHelper.ExecuteDatatable("select top 2 CLAVE, IMPORTE from dbENC902 order by IMPORTE desc", cs)
        Assert.Equal({"B", "A"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("CLAVE").ToString).ToArray())
        Assert.Equal(140D, CDec(rows.Rows(0)("IMPORTE")))
        ' C found no partner in 903, so it keeps its own 30.
        Assert.Equal(30D, CDec(SqlHelper.ExecuteScalar("select IMPORTE from dbENC902 where CLAVE='C'", cs)))
        ' The unknown column makes the batch fail. The test expects SqlHelper to return -1 rather
        ' than throw.
        Assert.Equal(-1, SqlHelper.ExecuteNonQuery("update a set a.NOEXISTE=1 from dbENC902 a JOIN dbENC903 b ON (a.CLAVE=b.CLAVE)", cs))
    End Sub
End Class
