Imports EDKB02_DMS

''' <summary>
''' clsdb through the SQL Server stand-in over MariaDB (issue 3).
''' </summary>
<Collection("Dienst")>
Public Class DatenbankTests

    ''' <summary>
    ''' Reads a known row through Get_Dokument, then writes fresh bytes straight into doks and
    ''' fetches them back into a file through Get_From_DB.
    ''' </summary>
    <Fact>
    Public Sub Get_Dokument_liefert_die_Zeile_und_Get_From_DB_die_Bytes()
        Dim db As clsdb = OnBaseProbe.Db()
        Dim dt As DataTable = db.Get_Dokument(ArchivTests.Id(2))
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("archiv_brief.docx", CStr(dt.Rows(0)("dokumentname")))

        ' Time of day to the millisecond, e.g. 14:03:22.517 giving DBTEST140322517, keeps the
        ' inserted dokumentid apart from earlier runs.
        Dim id As String = "DBTEST" & Now.ToString("HHmmssfff")
        ' Bound 200000 means 200001 bytes, and seed 7 fills them the same way on every run.
        Dim inhalt(200000) As Byte
        Call New Random(7).NextBytes(inhalt)
        OnBaseProbe.SqlAusfuehren("insert into doks (dokumentid, dokument) values (@p0, @p1)", id, inhalt)
        Dim datei As String = Path.GetTempFileName()
        ' New Byte(300000) is 300001 zero bytes, longer than the content, so the equality below
        ' holds only if Get_From_DB leaves none of the old bytes at the end of the file.
        File.WriteAllBytes(datei, New Byte(300000) {})   ' an older, longer file at the same path
        Assert.True(db.Get_From_DB(id, datei))
        Assert.Equal(inhalt, File.ReadAllBytes(datei))
    End Sub

    <Fact>
    Public Sub Update_EDOKA_IL_Status_speichert_3000_Zeichen()
        Dim id As String = "DBTEST" & Now.ToString("HHmmssfff")
        ' 2990 x and ten digits make 3000 characters, so a value cut short loses the digits and
        ' fails the comparison.
        Dim antwort As String = New String("x"c, 2990) & "0123456789"
        OnBaseProbe.Db().Update_EDOKA_IL_Status(id, antwort, "0")
        Assert.Equal(antwort, CStr(OnBaseProbe.Journal(id).Rows(0)("response")))
    End Sub

    <Fact>
    Public Sub Fehler_der_Prozedur_kommt_als_Exception_von_Get_Status()
        Dim db As clsdb = OnBaseProbe.Db()
        ' the journal database has no such procedure: the server's error reaches Get_Status's Catch
        db.Connectionstring = TestDienst.My_Settings.Connectionstring_Journale
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() db.Get_Status("X"))
        Assert.StartsWith("Dokumenterstellung::Generic_Select::dbo.SP_Dokumentstatus_statushandling_Select::Error occured.", ex.Message)
        Assert.IsType(Of SqlClient.SqlException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub Fehler_beim_Status_nachfuehren_wird_geloggt()
        Dim db As clsdb = OnBaseProbe.Db()
        ' This uses the same wrong database as above, but update_dokument must not throw, since an
        ' exception fails this test. Instead the error line is expected in a fresh log file.
        db.Connectionstring = TestDienst.My_Settings.Connectionstring_Journale
        db.Debug = True
        db.Logfile = Path.GetTempFileName()
        db.update_dokument(403, "X")
        Assert.Contains("Fehler:update_dokument: ", File.ReadAllText(db.Logfile))
    End Sub
End Class
