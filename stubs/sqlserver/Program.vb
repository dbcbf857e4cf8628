' Stand-in for Microsoft SQL Server (the archive, journal and type-mapping databases of EDKB02DMS and BELNEDEX):
' listens on 127.0.0.1 for TDS 7.4 clients (Mono's System.Data.SqlClient) and hands every call on to MariaDB.
' Start: mono sqlserver.exe [port, default 14330] [MariaDB connection string, default from app.config]
Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    ''' <summary>MariaDB connection string without database; the database comes from each TDS login.</summary>
    Public MariaDbBasis As String

    Sub Main(ByVal args() As String)
        Dim port As Integer = 14330
        If args.Length > 0 Then port = CInt(args(0))
        MariaDbBasis = If(args.Length > 1, args(1), ConfigurationManager.AppSettings("MariaDB"))
        If String.IsNullOrEmpty(MariaDbBasis) Then MariaDbBasis = "Server=127.0.0.1;Port=33306;User ID=edoka;Password=edoka"

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL-Server-Stand-in hoert auf 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New TdsSession(client).Run())
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module
