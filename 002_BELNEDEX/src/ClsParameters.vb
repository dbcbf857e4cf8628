Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' Die Parameter von EDKB08 (Globals.Params), eine Zeile der Tabelle edkb08_parameter in der
''' EDOKA-Datenbank. Loadparameters läuft vor DB_Connection und liest den Connection-String darum
''' selbst aus edokaconn.cfg neben der exe.
''' </summary>
Public Class ClsParameters

    Public Property Meldung As String = ""
    Public Property Inputverzeichnis As String = ""
    Public Property TempPfad As String = ""
    Public Property sikind As String = ""
    Public Property MailAdresseOK As String = ""
    Public Property MailAdresseNOK As String = ""
    Public Property DeleteOriginalfiles As Integer = 0
    Public Property AvaloqAdresse As String = ""

    ''' <summary>
    ''' False mit dem Grund in Meldung, wenn die Parameter nicht gelesen werden können.
    ''' </summary>
    Public Function Loadparameters() As Boolean
        Dim conn As New SqlConnection
        Dim cmd As New SqlCommand("select Inputverzeichnis, TempPfad, sikind, MailAdresseOK, MailAdresseNOK, DeleteOriginalfiles, AvaloqAdresse from edkb08_parameter where Programm = @programm", conn)
        Dim da As New SqlDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            Dim cfg As StreamReader = File.OpenText(DivFnkt.ApplicationPath() & "edokaconn.cfg")
            conn.ConnectionString = cfg.ReadLine()
            cfg.Close()

            cmd.Parameters.Add(New SqlParameter("@programm", SqlDbType.VarChar, 20)).Value = "EDKB08"
            da.Fill(dt)
            If dt.Rows.Count = 0 Then
                Meldung = "Keine Parameter für EDKB08 in der Tabelle edkb08_parameter gefunden"
                Return False
            End If

            Dim r As DataRow = dt.Rows(0)
            Inputverzeichnis = r("Inputverzeichnis").ToString
            TempPfad = r("TempPfad").ToString
            sikind = r("sikind").ToString
            MailAdresseOK = r("MailAdresseOK").ToString
            MailAdresseNOK = r("MailAdresseNOK").ToString
            DeleteOriginalfiles = CInt(r("DeleteOriginalfiles"))
            AvaloqAdresse = r("AvaloqAdresse").ToString
            Meldung = "Parameter aus der Datenbank geladen"
            Return True
        Catch ex As Exception
            Meldung = "Parameter konnten nicht geladen werden: " & ex.Message
            Return False
        Finally
            cmd.Dispose()
            da.Dispose()
            conn.Close()
        End Try
    End Function

End Class
