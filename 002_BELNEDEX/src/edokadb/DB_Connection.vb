' Loads three connection strings once per process, each from the first line of a .cfg file in the
' application path, and hands them to the edoka, journale and journale_Mail connection objects.
Imports System.Data.OracleClient

Namespace edokadb
Public Class DB_Connection

    ''' <summary>
    ''' Runs automatically before the class is first used; a missing file makes OpenText throw,
    ''' which surfaces as a TypeInitializationException and leaves the class unusable for the rest
    ''' of the process.
    ''' </summary>
    Shared Sub New()

        'Öffnen von edokaconn.cfg für EDV
        oread = System.IO.File.OpenText(DivFnkt.ApplicationPath() & "edokaconn.cfg")
        sConnectionString_edoka = oread.ReadLine()
        sConnectionString_edoka = sConnectionString_edoka

        oread.Close()

        'Öffnen von journaleconn.cfg für EDV
        oread = System.IO.File.OpenText(DivFnkt.ApplicationPath() & "journaleconn.cfg")
        sConnectionString_journale = oread.ReadLine()
        sConnectionString_journale = sConnectionString_journale

        oread.Close()

        'Öffnen von journaleconn_Mail.cfg für EDV
        oread = System.IO.File.OpenText(DivFnkt.ApplicationPath() & "journaleconn_Mail.cfg")
        sConnectionString_journale_Mail = oread.ReadLine()
        sConnectionString_journale_Mail = sConnectionString_journale_Mail

        oread.Close()

        conn_edoka.sConnectionString = sConnectionString_edoka
        conn_journale.sConnectionString = sConnectionString_journale
        conn_journale_Mail.sConnectionString = sConnectionString_journale_Mail

    End Sub

End Class

End Namespace
