Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

''' <summary>
''' Reads the values of a form document (Excel workbook) from the cells that the CSV file names and
''' stores them for the document in the archive database (table onbase_attribut), where
''' Get_OnBase_Datastream returns them as attributes (table 1). The CSV file holds one line per
''' field, "Feldname;Zelle", for example "Kundenname;B2", read from the first worksheet.
''' </summary>
Public Class clsexcel
    Private mConnectionstring As String
    Private mdokumenttypnr As String
    Private mCSVPath As String
    Private mExcelfile As String

    Public Sub New(ByVal csvpath As String)
        mCSVPath = csvpath
    End Sub

    Public Property Connectionstring() As String
        Get
            Connectionstring = mConnectionstring
        End Get
        Set(ByVal value As String)
            mConnectionstring = value
        End Set
    End Property

    Public Property dokumenttypnr() As String
        Get
            dokumenttypnr = mdokumenttypnr
        End Get
        Set(ByVal value As String)
            mdokumenttypnr = value
        End Set
    End Property

    Public Property CSVPath() As String
        Get
            CSVPath = mCSVPath
        End Get
        Set(ByVal value As String)
            mCSVPath = value
        End Set
    End Property

    Public Property Excelfile() As String
        Get
            Excelfile = mExcelfile
        End Get
        Set(ByVal value As String)
            mExcelfile = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the stored values of the document with those read now. Errors are rethrown with
    ''' the method name, so the caller's Catch reports them.
    ''' </summary>
    Public Sub Get_Excel_Values(ByVal dokumentid As String)
        Dim x As New Excel.Application
        Dim connection As New SqlConnection(Connectionstring)
        Try
            x.DisplayAlerts = False
            Dim wb As Excel.Workbook = x.Workbooks.Open(Excelfile)
            Dim ws As Excel.Worksheet = wb.Worksheets(1)

            connection.Open()
            Dim cmd As New SqlCommand("delete from onbase_attribut where dokumentid=@dokumentid", connection)
            cmd.Parameters.AddWithValue("@dokumentid", dokumentid)
            cmd.ExecuteNonQuery()

            For Each line As String In File.ReadAllLines(CSVPath)
                Dim feld() As String = Split(line, ";")
                If UBound(feld) >= 1 Then
                    cmd = New SqlCommand("insert into onbase_attribut (dokumentid, fieldname, fieldvalue) values (@dokumentid, @fieldname, @fieldvalue)", connection)
                    cmd.Parameters.AddWithValue("@dokumentid", dokumentid)
                    cmd.Parameters.AddWithValue("@fieldname", feld(0))
                    cmd.Parameters.AddWithValue("@fieldvalue", CStr(ws.Range(feld(1)).Value & ""))
                    cmd.ExecuteNonQuery()
                End If
            Next
            wb.Close(False)
        Catch ex As Exception
            Throw New Exception("clsexcel::Get_Excel_Values::" & Excelfile & "::" & ex.Message, ex)
        Finally
            connection.Close()
            x.Quit()
        End Try
    End Sub
End Class
