' Records one processing run in the journal database as a job row with entry rows beneath it, and
' exports journal data as report files. Open_Journal must run first, since the job number it
' stores in JournalNr links every entry from Insert_Journal. Close_Journal and Delete_Entry use
' the same number to reload the job and then finish or remove it. Each database call opens
' conn_journale and closes it again right after. Print_Log and Print_Log_Batch fetch rows from the
' import_journal stored procedure and pass them to Export, which writes the file.
Option Strict Off
Option Explicit On 
Imports BELNEDEX.edokadb
Public Class clsJournal
	' Eigenständiges Journal
    Dim m_Journalnr As Integer
	
    ''' <summary>
    ''' One job object serves Open_Journal, Close_Journal and Delete_Entry; the latter two reload it
    ''' by JournalNr with SelectOne before changing it.
    ''' </summary>
    Dim Journal As New clsImport_Job ' IE-Journal-Satz
    Dim Journaleintrag As New clsImport_Eintrag
	

	Public Property JournalNr() As Integer
		Get
			JournalNr = m_Journalnr
		End Get
		Set(ByVal Value As Integer)
			m_Journalnr = Value
		End Set
	End Property

	
	''' <summary>
	''' Inserts a job row with the start time and both flags at 0, then stores the generated number
	''' in JournalNr for every later entry and returns True. A failure goes to the event log after
	''' one more close attempt, sets JournalNr to 0 and returns False.
	''' </summary>
	Function Open_Journal() As Boolean
		' Neuen JournalSatz erzeugen
		' Setzen der Felder
		' DB-Aufruf Insert
		' Resultierende JobNr in Verbindung stellen
		
       Try
           Journal.cpMainConnectionProvider = conn_journale
           Journal.daStart_TS = Now
           Journal.iFeherhaft = 0
           Journal.iJournal_Ausgeliefert = 0
           ' A failed open is ignored here; if the connection is unusable, Insert throws and the
           ' outer Catch handles it.
           Try
               conn_journale.OpenConnection()
           Catch

           End Try

           Journal.Insert()
           Try
               conn_journale.CloseConnection(True)
           Catch

           End Try

           JournalNr = Journal.iImport_JobNr.Value
           Journal.Dispose()
           Return True
       Catch ex As Exception
           Try
               conn_journale.CloseConnection(True)
           Catch

           End Try
           PrintOut("clsJournal.Open_Journal()" & ex.Message, EventLogEntryType.Error)
           JournalNr = 0
           Return False
       End Try

	End Function
	
	Function Close_Journal() As Boolean
		' Job auf ITO stellen
		' DB-Aufruf Update
		Journal.cpMainConnectionProvider = conn_journale
		Journal.iImport_JobNr = JournalNr
		Journal.SelectOne()

       ' Any nonzero Fehler marks the job faulty. This method and Delete_Entry have no Try, so
       ' database errors reach the caller.
       If Fehler <> 0 Then
           Journal.iFeherhaft = 1

       End If
       Journal.daEnde_TS = Now
       conn_journale.OpenConnection()
       Journal.Update()
       conn_journale.CloseConnection(True)
		
	End Function
	
	Sub Delete_Entry()
		Journal.cpMainConnectionProvider = conn_journale
		Journal.iImport_JobNr = JournalNr
		Journal.SelectOne()

       Journal.daEnde_TS = Now

       conn_journale.OpenConnection()
       Journal.Delete()
       conn_journale.CloseConnection(True)
	End Sub
	Sub Insert_Journal(ByVal RecNo As String, ByVal Partnernr As String, ByVal dateityp As String, ByVal dateiname As String, ByVal Status As String, ByVal Statustext As String, ByVal EDOKA_Dokumentid As String, ByVal Applikationnr As String)
		' Eintrag in das EDKB08-Journal
		' Neuen ImportEintragssatz erzeugen
		' Setzen der Felder
		' DB-Aufruf Insert
		' Resultierende JobNr in Verbindung stellen
		
		If Status <> "" And Status <> "0" Then
			If Fehlermeldung <> "" Then
               Fehlermeldung = Fehlermeldung & vbNewLine
           End If
			Fehlermeldung = Fehlermeldung & Statustext
		End If
		
		Journaleintrag.cpMainConnectionProvider = conn_journale
       Journaleintrag.sRecordNo = RecNo
       Journaleintrag.sPartnernr = Partnernr
       Journaleintrag.sDateityp = dateityp
       Journaleintrag.sDateiname = dateiname
       Journaleintrag.sStatus = Status
       Journaleintrag.sStatustext = Statustext
       Journaleintrag.sEDOKA_Dokumentid = EDOKA_Dokumentid
       Try

           ' An empty Herkunftsapplikation table or an unreadable value stores application number
           ' 0.
           If Herkunftsapplikation.Rows.Count = 0 Then
               Journaleintrag.sApplikationsnr = 0
           Else
               Journaleintrag.sApplikationsnr = CStr(Herkunftsapplikation.Rows(0)(0))
           End If
       Catch
           Journaleintrag.sApplikationsnr = 0
       End Try
       Journaleintrag.daTS = Now

       Journaleintrag.iImport_JobNr = JournalNr
       Journaleintrag.sEDOKA_Dokumenttyp = ""
		
		' ACHTUNG
       If RecNo <> "" Then
           ' RecNo is a row index into temp_indexdaten; CInt throws on non-numeric text, and
           ' nothing here catches it.
           Journaleintrag.sIndexdaten = get_indexdata(CInt(RecNo))
       Else
           Journaleintrag.sIndexdaten = ""
       End If
       conn_journale.OpenConnection()
       Journaleintrag.Insert()
       conn_journale.CloseConnection(True)
		' Failure statuses are logged as errors with the new entry number, successes as
		' information.
		If Status <> "0" And Status <> "" Then
			PrintLog(Str(Journaleintrag.iImport_Eintragnr.Value) & " " & Status & " " & Statustext, EventLogEntryType.Error)
		Else
			PrintLog(Str(Journaleintrag.iImport_Eintragnr.Value) & " " & Status & " " & Statustext, EventLogEntryType.Information)
		End If
		
	End Sub

    Private Function get_indexdata(ByVal Recno As Integer) As String
        Try

            Dim tmpstr As String = ""
            Dim i As Integer
            For i = 0 To temp_indexdaten.Columns.Count - 1
                ' Example: a row with "A " and " B" gives "1: A 2: B " including the trailing
                ' space. Any failure, such as a missing row or a null value, returns an empty
                ' string for the whole row.
                tmpstr = tmpstr & LTrim(Str(i + 1)) & ": " & Trim(CStr(temp_indexdaten.Rows(Recno).Item(i))) & Chr(32)
            Next i
            get_indexdata = tmpstr

        Catch
            get_indexdata = ""
        End Try
    End Function
    Sub Update_Journal()
        ' Applikations-Id des Partners für im Journal erzeugte Datensätze setzen
        Try
            ' This local object hides the class field, and the job number comes from
            ' Globals.Journal, so the global journal's current job receives the application
            ' number.
            Dim Journal As New clsImport_Job()

            Journal.iImport_JobNr = Globals.Journal.JournalNr
            Journal.cpMainConnectionProvider = conn_journale
            Journal.SelectOne()
            Journal.iApplikationNr = CInt(Herkunftsapplikation.Rows(0)(0))
            conn_journale.OpenConnection()
            Journal.Update()
            conn_journale.CloseConnection(True)
        Catch ex As Exception
            PrintOut("clsJournal:Update_Journal:" & ex.Message & ex.StackTrace, EventLogEntryType.Error)
        End Try
    End Sub

    Function Print_Log(ByVal Applid As Integer, ByVal Applname As String, ByVal type As String) As String
        ' The file name takes the application name from column 1 of Herkunftsapplikation row 0;
        ' Print_Log_Batch uses its Applname argument instead.
        Dim tmptab As DataTable = Get_Journaldata(Applid)
        Dim tmpds As DataSet = New DataSet
        ' Because the table now belongs to tmpds, Export adds a copy of it to its own DataSet for
        ' XML output.
        tmpds.Tables.Add(tmptab)

        Dim exp As New Export
        Return exp.Create_Report(tmptab, UCase(type), Herkunftsapplikation.Rows(0).Item(1))
    End Function
    Function Print_Log_Batch(ByVal Applid As Integer, ByVal Applname As String, ByVal type As String) As String

        Dim tmptab As DataTable = Get_Journaldata(Applid)
        Dim tmpds As DataSet = New DataSet
        tmpds.Tables.Add(tmptab)

        Dim exp As New Export
        Return exp.Create_Report(tmptab, UCase(type), Applname)

    End Function
    Private Function Get_Journaldata(ByVal applid As Integer) As DataTable
        ' erzeugt einen Ausdruck des E-Dokument-Journals
        Dim ora_comm As New Data.SqlClient.SqlCommand
        Dim ora_da As Data.SqlClient.SqlDataAdapter
        Dim ora_dt As New Data.DataTable


        ' import_journal is called with @applid; Fill opens and closes the connection itself when
        ' it is closed.
        ora_comm.CommandText = "import_journal"
        ora_comm.CommandType = CommandType.StoredProcedure
        ora_da = New Data.SqlClient.SqlDataAdapter(ora_comm)

        Try
            ora_comm.Connection = conn_journale.scoDBConnection
            ' Parameter anhängen
            ora_comm.Parameters.Add(New Data.SqlClient.SqlParameter("@applid", Data.SqlDbType.Int, 4, ParameterDirection.Input, _
                                  True, 10, 0, "", DataRowVersion.Proposed, applid))


            ' ausführen
            ora_da.Fill(ora_dt)
            Get_Journaldata = ora_dt
        Catch ex As Exception
            ' Print_Log has no handler, so this wrapped exception reaches its caller, such as
            ' Logdatei_Erstellen, which logs it.
            Throw New Exception("Dokumenterstellung::Generic_Select::" & ora_comm.CommandText & "::Error occured." & ex.Message, ex)
        Finally

            ora_comm.Dispose()
            ora_da.Dispose()
        End Try

    End Function


End Class
