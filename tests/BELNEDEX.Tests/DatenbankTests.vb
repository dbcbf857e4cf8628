Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports BELNEDEX.edokadb

''' <summary>
''' BELNEDEX's own data access through the SQL Server stand-in (issue 3): SqlCommandBuilder on doks, output
''' parameters of a generated class.
''' </summary>
Public Class DatenbankTests

    Private Shared Function Verbindung(cfg As String) As String
        ' The connection string is the first line of a config file next to the test assembly. A
        ' missing or empty file throws.
        Return File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, cfg))(0)
    End Function

    <Fact>
    Public Sub Save_To_DB_fuegt_ein_und_ueberschreibt()
        ' Save_To_DB reads this global connection string, so it must be set first.
        BELNEDEX.Globals.sConnectionString_edoka = Verbindung("edokaconn.cfg")
        ' The ID is built from the time down to milliseconds, so each run gets a new ID.
        Dim id As String = "DBTEST" & Now.ToString("HHmmssfff")
        Dim datei As String = Path.GetTempFileName()
        ' Index 150000 gives 150001 bytes.
        Dim inhalt(150000) As Byte
        ' The first pass inserts and the second overwrites the same ID with different bytes. For
        ' example, byte 200 is 200 in pass 1 and (400 Mod 251) = 149 in pass 2.
        For Each fassung As Byte In New Byte() {1, 2}
            For i As Integer = 0 To inhalt.Length - 1
                inhalt(i) = CByte((i * fassung) Mod 251)
            Next
            File.WriteAllBytes(datei, inhalt)
            Assert.True(New BELNEDEX.clsDivFnkt().Save_To_DB(id, datei, False))

            Using cn As New SqlConnection(Verbindung("edokaconn.cfg"))
                Dim dt As New DataTable
                Dim da As New SqlDataAdapter("select dokument from doks where dokumentid=@id", cn)
                da.SelectCommand.Parameters.AddWithValue("@id", id)
                da.Fill(dt)
                ' Exactly one row after the second pass shows that the row was overwritten rather
                ' than added.
                Assert.Equal(1, dt.Rows.Count)
                Assert.Equal(inhalt, CType(dt.Rows(0)(0), Byte()))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Insert_liefert_Schluessel_und_Fehlercode_aus_Ausgabeparametern()
        Dim cp As New clsConnectionProvider
        cp.sConnectionString = Verbindung("journaleconn.cfg")
        cp.OpenConnection()
        Dim job As New clsImport_Job
        job.cpMainConnectionProvider = cp
        job.daStart_TS = New SqlDateTime(Now)
        job.iApplikationNr = New SqlInt32(0)
        Assert.True(job.Insert())
        ' Insert fills iImport_JobNr from an output parameter. The second insert is expected to
        ' get the next number, which assumes no other insert runs in between.
        Dim erster As Integer = job.iImport_JobNr.Value
        Assert.True(job.Insert())
        Assert.Equal(erster + 1, job.iImport_JobNr.Value)
        cp.CloseConnection(False)
    End Sub

    <Fact>
    Public Sub Save_Indexdata_speichert_die_Indexdatei_unveraendert()
        ' The job row is inserted directly. Its number is taken as the maximum, which also assumes
        ' no concurrent insert.
        Dim job As Integer = CInt(Sql("EDOKA_Journale", "insert into import_job (ApplikationNr) values (0); select max(Import_JobNr) from import_job").Rows(0)(0))
        BELNEDEX.Globals.sConnectionString_journale = Verbindung("journaleconn.cfg")
        Dim datei As String = Path.GetTempFileName()
        File.WriteAllText(datei, "ADD,100001,,,,,,,,,,KONTOAUSZUG,a.pdf,PDF" & vbLf)
        Assert.True(New BELNEDEX.clsDivFnkt().Save_Indexdata(job, datei))
        Assert.Equal(File.ReadAllBytes(datei), CType(Sql("EDOKA_Journale", "select Indexdatei from import_job where Import_JobNr = @p0", job).Rows(0)(0), Byte()))
    End Sub
End Class
