' Holds process-wide state shared by all code in the program: the command-line arguments, flags,
' connection strings with one connection provider each for the edoka, journale and journale mail
' databases, working data tables, counters, and the journal and parameter objects, all created
' when the module loads. It also tests whether an application code belongs to the Canon group, and
' writes timestamped messages to the Windows event log.
Imports BELNEDEX.edokadb
Imports System.IO
Imports EDKB08_GSF

Module Globals

    'Konfigurationsdatei aus Argumentsübergabe lesen
    Public args() As String = System.Environment.GetCommandLineArgs
    Public BLScan As Boolean = False
    Public NoIndexdata As Boolean = False
    Public ImportPraefix As String = "EDKIMP"
    Public ImportPraefix_Canon_Nr As Int32 = 0
    Public Fehlermeldung As String = ""
    Public sConnectionString_edoka As String
    Public sConnectionString_journale As String
    Public sConnectionString_journale_Mail As String
    Public DokumentID As String
    Public ColdDokumentID As String             '2018118 - Inet
    Public CurrentTS As String
    Public conn_edoka As New clsConnectionProvider
    Public conn_journale As New clsConnectionProvider
    Public conn_journale_Mail As New clsConnectionProvider
    Public DivFnkt As New clsDivFnkt
    Public Herkunftsapplikation As DataTable
    Public temp_indexdaten As DataTable
    Public Applikationsdaten As DataTable
    Public AppldataRow As Integer
    Public ApplData As New DataTable
    Public KeyNr As Long
    Public xFehler As Integer = 0  'Canon
    Public Warning As Integer = 0  'Canon
    Public oread As StreamReader
    Public Params As New ClsParameters      '20171009 - eingeführt

    ''' <summary>
    ''' Exact, case-sensitive match against five fixed codes, so a lower-case or space-padded code
    ''' returns False.
    ''' </summary>
    Public Function Canon_Herkunft(ByVal Input As String) As Boolean  'Canon
        ' Ist das Applikationskürzel eine Canon-Applikation, dann TRUE zurückgeben
        If Input = "IRIS_FORMS" Then Return True
        If Input = "IRIS_FORMS_DMS" Then Return True
        If Input = "IRIS_FORMS_EDK" Then Return True
        If Input = "IRIS_FORMS_LSV" Then Return True
        If Input = "IRIS_FORMS_UVM" Then Return True

        Return False
    End Function

    ' EventLog für normales Logging
    Private EVLog As New System.Diagnostics.EventLog("Log_EDKB08")
    Public Journal As New clsJournal
    Public Fehler As Integer = 0
    Public Mitarbeiternr As Integer = 0
    ''' <summary>
    ''' Prefixes a 14-digit local timestamp (year to second) and ": ", then logs at Information
    ''' level; the overload below passes its own entry type instead.
    ''' </summary>
    Public Sub PrintOut(ByVal s As String)
        PrintLog(Format(Now, "yyyyMMddHHmmss") & ": " & s)
    End Sub
    Public Sub PrintOut(ByVal s As String, ByVal LogEntryType As System.Diagnostics.EventLogEntryType)
        PrintLog(Format(Now, "yyyyMMddHHmmss") & ": " & s, LogEntryType)
    End Sub

    Public Sub PrintLog(ByVal message As String, Optional ByVal LogEntryType As System.Diagnostics.EventLogEntryType = System.Diagnostics.EventLogEntryType.Information)
        'evtl. Log Quelle hinzufügen und Meldung in Log schreiben
        If Not System.Diagnostics.EventLog.SourceExists("EDKB08") Then
            System.Diagnostics.EventLog.CreateEventSource("EDKB08", "EDKB08 Log")
        End If
        EVLog.Source = "EDKB08 Log"
        System.Diagnostics.EventLog.WriteEntry(EVLog.Source, message, LogEntryType)
    End Sub


End Module
