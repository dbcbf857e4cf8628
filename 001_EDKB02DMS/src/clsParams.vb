''' <summary>
''' Holds the program's runtime settings as properties, filled in one pass by get_params from
''' My.Settings. Until get_params runs, every string property is Nothing, the integers are 0 and
''' DeleteTempFiles is False. Most values are kept as the raw setting strings. Only the two timer
''' intervals and the log level are converted to integers, and DeleteTempFiles to a Boolean. Callers
''' read the properties afterwards, such as the three connection strings and the directories.
''' </summary>
Public Class clsParams
    Private mConnectionstring_EDOKA As String
    Private mConnectionstring_DokTypMapping As String
    Private mconnectionstring_Journale As String
    Private mEntryPoint_IL As String
    Private mBCK_TimerInterval As Integer
    Private mDocument_TimerInterval As Integer
    Private mWatchDir As String
    Private mTempDir As String
    Private mTempDirOffice As String
    Private mAsOffice As String
    ''' <summary>
    ''' Kept as a String, unlike the Boolean Debug in clsdb; this class does not convert it.
    ''' </summary>
    Private mdebug As String
    Private msendtoonbase As String
    Private mupdateedoka As String
    Private mlogfilename As String
    Private mexcelcsv As String
    Private mexceldoktyp As String
    ''' <summary>
    ''' Explicitly False, so temp files are kept unless get_params reads the setting as "1".
    ''' </summary>
    Private mdeletetempfiles As Boolean = False
    Private mloglevel As Integer
    Private mkillcmd As String

    Public Property Connectionstring_EDOKA() As String
        Get
            Return mConnectionstring_EDOKA
        End Get
        Set(ByVal value As String)
            mConnectionstring_EDOKA = value
        End Set
    End Property
    Public Property Connectionstring_DokTypMapping() As String
        Get
            Return mConnectionstring_DokTypMapping
        End Get
        Set(ByVal value As String)
            mConnectionstring_DokTypMapping = value
        End Set
    End Property

    Public Property Connectionstring_Journale() As String
        Get
            Return mconnectionstring_Journale
        End Get
        Set(ByVal value As String)
            mconnectionstring_Journale = value
        End Set
    End Property
    Public Property EntryPoint_IL() As String
        Get
            EntryPoint_IL = mEntryPoint_IL
        End Get
        Set(ByVal value As String)
            mEntryPoint_IL = value
        End Set
    End Property
    Public Property BCK_TimerInterval() As Integer
        Get
            Return mBCK_TimerInterval
        End Get
        Set(ByVal value As Integer)
            mBCK_TimerInterval = value
        End Set
    End Property

    Public Property Document_Timerinterval() As Integer
        Get
            Return mDocument_TimerInterval
        End Get
        Set(ByVal value As Integer)
            mDocument_TimerInterval = value
        End Set
    End Property

    Public Property WatchDir() As String
        Get
            WatchDir = mWatchDir
        End Get
        Set(ByVal value As String)
            mWatchDir = value
        End Set
    End Property

    Public Property TempDir() As String
        Get
            TempDir = mTempDir
        End Get
        Set(ByVal value As String)
            mTempDir = value
        End Set
    End Property


    ' Temp Verzeichnis für den Server
    Public Property TempDirOffice() As String
        Get
            TempDirOffice = mTempDirOffice
        End Get
        Set(ByVal value As String)
            mTempDirOffice = value
        End Set
    End Property

    Public Property AsOffice() As String
        Get
            ' Formate: docx,xlsx,pptx
            AsOffice = mAsOffice
        End Get
        Set(ByVal value As String)
            mAsOffice = value
        End Set
    End Property

    Public Property Debug() As String
        Get
            Debug = mdebug
        End Get
        Set(ByVal value As String)
            mdebug = value
        End Set
    End Property

    Public Property SendToOnBase() As String
        Get
            SendToOnBase = msendtoonbase
        End Get
        Set(ByVal value As String)
            msendtoonbase = value
        End Set
    End Property

    Public Property updateedoka() As String
        Get
            updateedoka = mupdateedoka
        End Get
        Set(ByVal value As String)
            mupdateedoka = value
        End Set
    End Property

    Public Property LogFilename() As String
        Get
            LogFilename = mlogfilename
        End Get
        Set(ByVal value As String)
            mlogfilename = value
        End Set
    End Property

    Public Property ExcelCSV() As String
        Get
            ExcelCSV = mexcelcsv
        End Get
        Set(ByVal value As String)
            mexcelcsv = value
        End Set
    End Property

    Public Property ExcelDokTyp() As String
        Get
            ExcelDokTyp = mexceldoktyp
        End Get
        Set(ByVal value As String)
            mexceldoktyp = value
        End Set
    End Property

    Public Property DeleteTempFiles() As Boolean
        Get
            DeleteTempFiles = mdeletetempfiles
        End Get
        Set(ByVal value As Boolean)
            mdeletetempfiles = value
        End Set
    End Property

    Public Property Loglevel() As Integer
        Get
            Loglevel = mloglevel
        End Get
        Set(ByVal value As Integer)
            mloglevel = value
        End Set
    End Property

    Public Property KillCmd() As String
        Get
            KillCmd = mkillcmd
        End Get
        Set(ByVal value As String)
            mkillcmd = value
        End Set
    End Property

    ''' <summary>
    ''' Copies each setting into its property in a fixed order, with no error handling. If CInt
    ''' cannot convert a setting, the exception leaves this method, and the properties later in the
    ''' list keep their earlier values.
    ''' </summary>
    Public Sub get_params()
        Connectionstring_EDOKA = My.Settings.Connectionstring_EDOKA
        Connectionstring_Journale = My.Settings.Connectionstring_Journale
        EntryPoint_IL = My.Settings.Entrypoint_IL
        ' CInt accepts numeric text such as "30000" and rounds fractional text to the nearest even
        ' integer, so "2.5" gives 2. Empty or non-numeric text throws InvalidCastException.
        BCK_TimerInterval = CInt(My.Settings.BCK_Intervall)
        Document_Timerinterval = CInt(My.Settings.Dokument_Intervall)
        WatchDir = My.Settings.Watch_Dir
        TempDir = My.Settings.TempDir
        TempDirOffice = My.Settings.TempDirOffice
        AsOffice = My.Settings.OfficeFormat
        Debug = My.Settings.Debug
        SendToOnBase = My.Settings.SendOnBase
        updateedoka = My.Settings.UpdateEDOKA
        LogFilename = My.Settings.Logfile
        ExcelCSV = My.Settings.ExcelCSV
        ExcelDokTyp = My.Settings.ExcelDokType
        ' The first = assigns and the second compares. Only the exact text "1" gives True; "0",
        ' "true" or an empty setting give False.
        DeleteTempFiles = My.Settings.DeleteTempFiles = "1"
        Connectionstring_DokTypMapping = My.Settings.ConnectionString_DokTypMapping
        ' Same CInt conversion as the intervals. A non-numeric LogLevel stops get_params here and
        ' leaves KillCmd unset.
        Loglevel = CInt(My.Settings.LogLevel)
        KillCmd = My.Settings.Killcmd
    End Sub
End Class
