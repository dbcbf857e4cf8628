' Wraps the program's database access for documents. Most methods call the stored procedure
' dbo.sp_edoka_onbase, choosing the operation through the integer @fnkt (values 1 to 8). They pass
' the document id and optional @value parameters, then read the result with SqlDataAdapter.Fill.
' The connection strings, Debug and Logfile must be set through the properties before any call,
' and PDebug uses the last two for error output. Get_DokTyp_Mapping chains Get_DokType on the main
' database with a lookup on the second connection string. Most methods catch their own errors and
' return Nothing or False; Get_Status is the one that rethrows.
Imports System.IO
Imports System.Data.SqlClient

Public Class clsdb
    ''' <summary>
    ''' Starts False, so PDebug writes nothing until a caller sets Debug.
    ''' </summary>
    Private mdebug As Boolean = False
    ''' <summary>
    ''' Empty by default, which keeps PDebug output on the console only.
    ''' </summary>
    Private mlogfile As String = ""
    ''' <summary>
    ''' Used by every query except the mapping lookup in Get_DokTyp_Mapping.
    ''' </summary>
    Private m_connectionstring As String
    ''' <summary>
    ''' Read only by Get_DokTyp_Mapping for its lookup table query.
    ''' </summary>
    Private m_connectionstring_DokTypMapping As String
    Public Property Debug() As Boolean
        Get
            Debug = mdebug
        End Get
        Set(ByVal value As Boolean)
            mdebug = value
        End Set
    End Property

    Public Property Logfile() As String
        Get
            Logfile = mlogfile
        End Get
        Set(ByVal value As String)
            mlogfile = value
        End Set
    End Property
    Public Property Connectionstring() As String
        Get
            Connectionstring = m_connectionstring
        End Get
        Set(ByVal value As String)
            m_connectionstring = value
        End Set
    End Property


    Public Property Connectionstring_DokTypMapping() As String
        Get
            Connectionstring_DokTypMapping = m_connectionstring_DokTypMapping
        End Get
        Set(ByVal value As String)
            m_connectionstring_DokTypMapping = value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the message with the current time in the sortable "u" pattern (yyyy-MM-dd
    ''' HH:mm:ssZ). When Debug is False the message is dropped entirely. Otherwise it goes to the
    ''' console and, if Logfile is non-empty, is also appended to that file.
    ''' </summary>
    Public Sub PDebug(ByVal istring As String)
        istring = Now.ToString("u") + " - " + istring
        If Debug = True Then
            Console.WriteLine(istring)
            If Logfile <> "" Then
                Try
                    ' File number 1 is fixed, so the file is opened and closed on every call, also
                    ' after a failed write. VB WriteLine writes the string enclosed in double quotes.
                    ' Any file error is swallowed and the line then appears only on the console.
                    FileOpen(1, Logfile, OpenMode.Append)
                    WriteLine(1, istring)
                Catch
                    ' Pruefen ob zB. Netzwerk nicht da ist
                Finally
                    FileClose(1)
                End Try
            End If
        End If
    End Sub
    Public Function Get_Pendente_BCK() As DataTable
        Dim connection As SqlConnection = New SqlConnection(Connectionstring)
        Dim cmd As New SqlCommand
        Dim ds As New DataSet
        Dim da As New SqlDataAdapter(cmd)

        cmd.CommandText = "dbo.sp_edoka_onbase"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 1))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = connection
        Try
            ' The connection is still closed here, so Fill opens it and closes it again by itself.
            da.Fill(ds)
            ' ds hat 2 Tabellen
            '   Tabelle 0: Dokument
            '   Tabelle 1: Attribute
            Get_Pendente_BCK = ds.Tables(0)
            Exit Function
        Catch ex As Exception
            PDebug(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns the first column of the first row as text, or "" when there is no row. Any
    ''' exception, including CStr on a DBNull value, goes to PDebug and makes it return Nothing.
    ''' </summary>
    Public Function Get_DokType(ByVal dokumentid As String) As String
        Dim connection As SqlConnection = New SqlConnection(Connectionstring)
        Dim cmd As New SqlCommand
        Dim ds As New DataSet
        Dim da As New SqlDataAdapter(cmd)

        cmd.CommandText = "dbo.sp_edoka_onbase"
        ' @fnkt = 8 selects the document type lookup, with the id passed as VarChar(255).
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 8))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, dokumentid))
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = connection
        Try
            da.Fill(ds)
            If ds.Tables(0).Rows.Count > 0 Then
                Get_DokType = CStr(ds.Tables(0).Rows(0).Item(0))
                Exit Function
            Else
                Get_DokType = ""
                Exit Function
            End If
        Catch ex As Exception
            PDebug("Fehler:Get_DokType: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Two-step lookup: Get_DokType resolves the type number from the main database. Then all
    ''' columns of the matching rows in havi_lookup_Dokumenttyp_Mapping are read through
    ''' Connectionstring_DokTypMapping. The result is the whole DataSet, one table that may have
    ''' zero rows, or Nothing when the type is missing or the query fails.
    ''' </summary>
    Public Function Get_DokTyp_Mapping(ByVal Dokumentid As String) As DataSet
        Dim dokumenttypnr As String
        dokumenttypnr = Get_DokType(Dokumentid)
        ' VB string = treats Nothing as equal to "". So the Nothing that Get_DokType returns after
        ' an error also lands in this branch, which logs and returns Nothing without querying.
        If dokumenttypnr = "" Then
            PDebug("Dokumenttyp zu Dokumentid: " & Dokumentid & " nicht vorhanden")
        Else
            Dim connection As SqlConnection = New SqlConnection(Connectionstring_DokTypMapping)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "select * from havi_lookup_Dokumenttyp_Mapping where edoka_dokumenttypnr=@dokumenttypnr"
            ' AddWithValue infers NVarChar from the String, and the value is bound as a parameter
            ' rather than placed in the SQL text.
            cmd.Parameters.AddWithValue("@dokumenttypnr", dokumenttypnr)
            cmd.CommandType = CommandType.Text
            cmd.Connection = connection
            Try
                da.Fill(ds)
                Get_DokTyp_Mapping = ds
            Catch ex As Exception
                PDebug("Fehler:Get_OnBase_Datastream: " + ex.Message)
            End Try
        End If
    End Function

    Public Function Get_OnBase_Datastream(ByVal dokumentid As String) As DataSet
        Dim connection As SqlConnection = New SqlConnection(Connectionstring)
        Dim cmd As New SqlCommand
        Dim ds As New DataSet
        Dim da As New SqlDataAdapter(cmd)

        cmd.CommandText = "dbo.sp_edoka_onbase"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 2))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, dokumentid))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value3", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value4", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value5", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@value6", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = connection
        Try
            da.Fill(ds)
            ' ds hat 2 Tabellen
            '   Tabelle 0: Dokument
            '   Tabelle 1: Attribute
            Get_OnBase_Datastream = ds
            Exit Function
        Catch ex As Exception
            PDebug("Fehler:Get_OnBase_Datastream: " + ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Reads the status rows for one document from a separate procedure. With no declared return
    ''' type, the DataTable comes back typed as Object. Unlike the other readers, it lets errors
    ''' reach the caller, wrapped with the procedure name and keeping the original as
    ''' InnerException. Finally disposes the command on both paths.
    ''' </summary>
    Public Function Get_Status(ByVal Dokumentid As String)

        Dim cn As SqlConnection
        Dim dbCmd As New SqlCommand
        Dim dt As DataTable
        Dim da As SqlDataAdapter

        dbCmd.CommandText = "dbo.SP_Dokumentstatus_statushandling_Select"
        Try
            dbCmd.CommandType = CommandType.StoredProcedure
            dt = New DataTable
            da = New SqlDataAdapter(dbCmd)
            cn = New SqlConnection(Connectionstring)
            ' The id is declared VarChar(22), while the sp_edoka_onbase calls use 255, and
            ' SqlClient truncates a longer input value to the declared size.
            dbCmd.Parameters.Add(New SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Dokumentid))

            dbCmd.Connection = cn
            da.Fill(dt)
            Get_Status = dt
            Exit Function

        Catch ex As Exception
            Throw New Exception("Dokumenterstellung::Generic_Select::" & dbCmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            dbCmd.Dispose()
        End Try
    End Function
    ' Insert Status 
    Public Sub insert_history_status(ByVal statusnr As Integer, ByVal dokumentid As String)
        Try
            Dim connection As SqlConnection = New SqlConnection(Connectionstring)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "dbo.sp_edoka_onbase"
            cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 3))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, dokumentid))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@value1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, statusnr.ToString))
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = connection
            Try
                da.Fill(ds)
            Catch ex As Exception
                PDebug("Fehler:insert_history_status: " + ex.Message)
            End Try
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
        End Try
    End Sub

    ' Updated das Dokument
    Public Sub update_dokument(ByVal statusnr As Integer, ByVal dokumentid As String)
        Try
            Dim connection As SqlConnection = New SqlConnection(Connectionstring)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "dbo.sp_edoka_onbase"
            cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 4))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, dokumentid))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@value1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, statusnr.ToString))
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = connection
            Try
                da.Fill(ds)
            Catch ex As Exception
                PDebug("Fehler:update_dokument: " + ex.Message)
            End Try
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
        End Try
    End Sub
    Public Function Get_Archivdokumente() As DataTable
        Try
            Dim connection As SqlConnection = New SqlConnection(Connectionstring)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "dbo.sp_edoka_onbase"
            cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 5))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, ""))
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = connection
            Try
                da.Fill(ds)
                Get_Archivdokumente = ds.Tables(0)
                Exit Function
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached only for errors outside the inner Try; the function then also returns
            ' Nothing.
            Threading.Thread.Sleep(1000)
        End Try
    End Function
    Public Function Get_Dokument(ByVal dokumentid As String) As DataTable
        Try
            Dim connection As SqlConnection = New SqlConnection(Connectionstring)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "dbo.sp_edoka_onbase"
            cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 6))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, dokumentid))
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = connection
            Try
                da.Fill(ds)
                Get_Dokument = ds.Tables(0)
                Exit Function
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
        End Try
    End Function
    ''' <summary>
    ''' Copies the binary content of one row of table doks into the file sDokumentName, which
    ''' FileMode.Create creates or overwrites. Column index 1 is read as the data, so the column
    ''' order of doks matters. It returns True only after the write. No matching row, a DBNull or
    ''' non-binary value, or any file error gives False, and Finally still closes the stream and the
    ''' connection.
    ''' </summary>
    Public Function Get_From_DB(ByVal sDokumentID As String, ByVal sDokumentName As String) As Boolean
        Dim DBConn As SqlConnection = New SqlConnection
        Dim DataCmd As SqlDataAdapter = New SqlDataAdapter("Select * From doks where DokumentID=@DokumentID", DBConn)
        DataCmd.SelectCommand.Parameters.AddWithValue("@DokumentID", sDokumentID)
        Dim CmdBuild As SqlCommandBuilder = New SqlCommandBuilder(DataCmd)
        Dim DocsDataSet As DataSet = New DataSet()
        Dim BinaryFileData As Byte()
        Dim OutFile As System.IO.FileStream = Nothing

        Try
            ' Setting the connection string inside Try means an invalid string makes the function
            ' return False instead of throwing.
            DBConn.ConnectionString = Connectionstring
            ' Fill would open the connection itself. Opening it here keeps it open until Close
            ' in Finally.
            DBConn.Open()
            DataCmd.Fill(DocsDataSet, "docs")
            BinaryFileData = CType(DocsDataSet.Tables(0).Rows(0).Item(1), Byte())
            OutFile = New System.IO.FileStream(sDokumentName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            OutFile.Write(BinaryFileData, 0, BinaryFileData.Length)
        Catch ex As Exception
            Return False
        Finally
            If OutFile IsNot Nothing Then OutFile.Close()
            DBConn.Close()
        End Try
        DocsDataSet = Nothing
        DataCmd = Nothing
        DBConn = Nothing
        Get_From_DB = True
    End Function

    Public Function Update_EDOKA_IL_Status(ByVal Dokumentid As String, ByVal response As String, ByVal status As String)
        ' update Status
        Try
            Dim connection As SqlConnection = New SqlConnection(Connectionstring)
            Dim cmd As New SqlCommand
            Dim ds As New DataSet
            Dim da As New SqlDataAdapter(cmd)

            cmd.CommandText = "dbo.sp_edoka_onbase"
            cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, 7))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, Dokumentid))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@value1", SqlDbType.VarChar, 4096, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, response))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@value2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, status))

            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = connection
            Try
                da.Fill(ds)
                Update_EDOKA_IL_Status = ds.Tables(0)
                Exit Function
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Threading.Thread.Sleep(1000)
        End Try
    End Function

End Class
