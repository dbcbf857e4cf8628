' Maps one row of the edex_sb_serienbrief table onto typed fields and moves it to and from the
' database through five stored procedures: insert, update, delete, select-one and select-all.
' Callers set fields through the properties, then call Insert, Update, Delete or SelectOne. Insert
' writes the new key back into m_iSerienbriefnr, SelectOne copies the first returned row into the
' fields, and Update, Delete and SelectOne all send the key taken from m_iSerienbriefnr. Each
' method runs the same steps: build a stored-procedure command on the inherited connection, either
' open that connection or join the provider's pending transaction, execute, then read the
' @iErrorCode output and throw if it is not 0. Only a locally created connection is opened and
' closed here; a provider's connection is left to its owner.
Option Explicit On 
Option Strict On

Imports EDKB08_GSF
Imports EDKB08_GSF.clsConstantsAndFunctions
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.SqlTypes

Namespace edokadb
   ''' <summary>
   ''' Values are held as SqlTypes structures, so a database NULL is carried in a field as the
   ''' type's Null value rather than as Nothing. Insert and Update hand these values to their
   ''' parameters unchanged.
   ''' </summary>
   Public Class clsEdex_sb_serienbrief
      Inherits clsDBInteractionBase

      ''' <summary>
      ''' Nothing is set up beyond the base constructor. Each field starts as the default of its
      ''' SqlTypes structure, which for SqlInt32, SqlString, SqlDateTime and SqlBoolean is Null. Any
      ''' property never assigned therefore goes to Insert and Update as NULL.
      ''' </summary>
      Public Sub New()
         MyBase.New()
      End Sub


      'Get/Set for iSerienbriefnr
      Public Property iSerienbriefnr As SqlTypes.SqlInt32
         Get
            ' Holds Null until it is set in one of three ways: by the caller, by Insert from the
            ' procedure's output parameter, or by SelectOne from the returned row.
            Return m_iSerienbriefnr
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            If Value.IsNull Then   ' PK must be not null.
               Throw New ArgumentOutOfRangeException("iSerienbriefnr", "iSerienbriefnr can't be NULL")
            End If
            ' Only this setter validates its value. Insert and SelectOne write m_iSerienbriefnr
            ' directly and bypass this check.
            m_iSerienbriefnr = Value
         End Set
      End Property

      'Get/Set for sBezeichnung
      Public Property sBezeichnung As SqlTypes.SqlString
         Get
            Return m_sBezeichnung
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            ' Unlike iSerienbriefnr, there is no check here: SqlString.Null is stored as is and
            ' reaches the procedures as NULL. Length is not checked either; the Insert and Update
            ' parameters for this value are sized 255, so a 300-character text is cut to 255 when
            ' sent.
            m_sBezeichnung = Value
         End Set
      End Property

      'Get/Set for iVerantwortlich
      Public Property iVerantwortlich As SqlTypes.SqlInt32
         Get
            Return m_iVerantwortlich
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iVerantwortlich = Value
         End Set
      End Property

      'Get/Set for iPostzustellung
      Public Property iPostzustellung As SqlTypes.SqlInt32
         Get
            Return m_iPostzustellung
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iPostzustellung = Value
         End Set
      End Property

      'Get/Set for daDokumentdatum
      Public Property daDokumentdatum As SqlTypes.SqlDateTime
         Get
            Return m_daDokumentdatum
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            ' SqlDateTime covers only 1 January 1753 to 31 December 9999. Converting an earlier
            ' Date, such as 1 January 1700, to SqlDateTime throws before any value reaches this
            ' setter.
            m_daDokumentdatum = Value
         End Set
      End Property

      'Get/Set for iZustaendig
      Public Property iZustaendig As SqlTypes.SqlInt32
         Get
            Return m_iZustaendig
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iZustaendig = Value
         End Set
      End Property

      'Get/Set for iUnterschriftlinks
      Public Property iUnterschriftlinks As SqlTypes.SqlInt32
         Get
            Return m_iUnterschriftlinks
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iUnterschriftlinks = Value
         End Set
      End Property

      'Get/Set for iUnterschriftrechts
      Public Property iUnterschriftrechts As SqlTypes.SqlInt32
         Get
            Return m_iUnterschriftrechts
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iUnterschriftrechts = Value
         End Set
      End Property

      'Get/Set for iTeam
      Public Property iTeam As SqlTypes.SqlInt32
         Get
            Return m_iTeam
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iTeam = Value
         End Set
      End Property

      'Get/Set for daArchivdatum
      Public Property daArchivdatum As SqlTypes.SqlDateTime
         Get
            Return m_daArchivdatum
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daArchivdatum = Value
         End Set
      End Property

      'Get/Set for daTermin
      Public Property daTermin As SqlTypes.SqlDateTime
         Get
            Return m_daTermin
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daTermin = Value
         End Set
      End Property

      'Get/Set for sBemerkung
      Public Property sBemerkung As SqlTypes.SqlString
         Get
            Return m_sBemerkung
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            ' Sent as a VarChar of size 1024 by Insert and Update, so a longer text is cut to 1024
            ' characters by the parameter rather than rejected.
            m_sBemerkung = Value
         End Set
      End Property

      'Get/Set for daErstellt_am
      Public Property daErstellt_am As SqlTypes.SqlDateTime
         Get
            Return m_daErstellt_am
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daErstellt_am = Value
         End Set
      End Property

      'Get/Set for daMutiert_am
      Public Property daMutiert_am As SqlTypes.SqlDateTime
         Get
            Return m_daMutiert_am
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daMutiert_am = Value
         End Set
      End Property

      'Get/Set for iMutierer
      Public Property iMutierer As SqlTypes.SqlInt32
         Get
            Return m_iMutierer
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMutierer = Value
         End Set
      End Property

      'Get/Set for bAktiv
      Public Property bAktiv As SqlTypes.SqlBoolean
         Get
            Return m_bAktiv
         End Get
         Set(ByVal Value As SqlTypes.SqlBoolean)
            ' SqlBoolean has three states: True, False and Null. SelectOne sets Null when the
            ' aktiv column is DBNull, and Insert and Update send the value as a bit parameter.
            m_bAktiv = Value
         End Set
      End Property

      'Get/Set for iStatus
      Public Property iStatus As SqlTypes.SqlInt32
         Get
            Return m_iStatus
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iStatus = Value
         End Set
      End Property

      'Get/Set for iDokumenttypnr
      Public Property iDokumenttypnr As SqlTypes.SqlInt32
         Get
            Return m_iDokumenttypnr
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iDokumenttypnr = Value
         End Set
      End Property

      'Get/Set for iWindowwidth
      Public Property iWindowwidth As SqlTypes.SqlInt32
         Get
            Return m_iWindowwidth
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iWindowwidth = Value
         End Set
      End Property

      'Get/Set for iWindowheight
      Public Property iWindowheight As SqlTypes.SqlInt32
         Get
            Return m_iWindowheight
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iWindowheight = Value
         End Set
      End Property

      'Get/Set for iTreewidth
      Public Property iTreewidth As SqlTypes.SqlInt32
         Get
            Return m_iTreewidth
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iTreewidth = Value
         End Set
      End Property

      'Get/Set for iFehlerhaft
      Public Property iFehlerhaft As SqlTypes.SqlInt32
         Get
            Return m_iFehlerhaft
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iFehlerhaft = Value
         End Set
      End Property

      'Get/Set for iInBearbeitung
      Public Property iInBearbeitung As SqlTypes.SqlInt32
         Get
            Return m_iInBearbeitung
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iInBearbeitung = Value
         End Set
      End Property

      'Get/Set for iErstellt
      Public Property iErstellt As SqlTypes.SqlInt32
         Get
            Return m_iErstellt
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iErstellt = Value
         End Set
      End Property

      'Get/Set for iGedruckt
      Public Property iGedruckt As SqlTypes.SqlInt32
         Get
            Return m_iGedruckt
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iGedruckt = Value
         End Set
      End Property

      'Get/Set for iBestaetigt
      Public Property iBestaetigt As SqlTypes.SqlInt32
         Get
            Return m_iBestaetigt
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBestaetigt = Value
         End Set
      End Property

      'Get/Set for iAusgeloest
      Public Property iAusgeloest As SqlTypes.SqlInt32
         Get
            Return m_iAusgeloest
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            m_iAusgeloest = Value
         End Set
      End Property

      'Get/Set for iBldossier
      Public Property iBldossier As SqlTypes.SqlInt32
         Get
            Return m_iBldossier
         End Get
         Set(ByVal Value As SqlTypes.SqlInt32)
            ' As with every property except iSerienbriefnr, the setter only stores the value. A
            ' change reaches the database only when Insert or Update is called afterwards.
            m_iBldossier = Value
         End Set
      End Property

      ''' <summary>
      ''' Returns True on success and otherwise throws; no path through it returns False. The
      ''' procedure creates the row and reports the new key through an output parameter, and that
      ''' key replaces m_iSerienbriefnr.
      ''' </summary>
      Public Overloads Overrides Function Insert() As Boolean

         ' A new command is built on each call and disposed in Finally, so no parameters carry
         ' over from one call to the next.
         Dim cmdToExecute As SqlCommand = New SqlCommand

         cmdToExecute.CommandText = "dbo.[pr_edex_sb_serienbrief_Insert]"

         cmdToExecute.CommandType = CommandType.StoredProcedure

         ' Use base class' connection object
         cmdToExecute.Connection = m_scoMainConnection

         Try

            ' The SqlParameter arguments are, in order: name, type, size, direction, isNullable,
            ' precision, scale, source column, source version and value. The source column and
            ' version matter only to a data adapter and play no part in ExecuteNonQuery. The
            ' values are the SqlTypes fields, so a Null field is sent as NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBezeichnung))
            ' Precision 10 on Int parameters matches the ten digits of Int32's largest value,
            ' 2147483647; scale is 0.
            cmdToExecute.Parameters.Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVerantwortlich))
            cmdToExecute.Parameters.Add(New SqlParameter("@ipostzustellung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iPostzustellung))
            cmdToExecute.Parameters.Add(New SqlParameter("@dadokumentdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daDokumentdatum))
            cmdToExecute.Parameters.Add(New SqlParameter("@izustaendig", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iZustaendig))
            cmdToExecute.Parameters.Add(New SqlParameter("@iunterschriftlinks", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iUnterschriftlinks))
            cmdToExecute.Parameters.Add(New SqlParameter("@iunterschriftrechts", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iUnterschriftrechts))
            cmdToExecute.Parameters.Add(New SqlParameter("@iteam", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iTeam))
            cmdToExecute.Parameters.Add(New SqlParameter("@daarchivdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daArchivdatum))
            cmdToExecute.Parameters.Add(New SqlParameter("@datermin", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daTermin))
            cmdToExecute.Parameters.Add(New SqlParameter("@sbemerkung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBemerkung))
            cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
            cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
            cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
            ' SqlBoolean maps to bit: True becomes 1, False becomes 0, and Null becomes NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
            cmdToExecute.Parameters.Add(New SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iStatus))
            cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@iwindowwidth", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iWindowwidth))
            cmdToExecute.Parameters.Add(New SqlParameter("@iwindowheight", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iWindowheight))
            cmdToExecute.Parameters.Add(New SqlParameter("@itreewidth", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iTreewidth))
            cmdToExecute.Parameters.Add(New SqlParameter("@ifehlerhaft", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFehlerhaft))
            cmdToExecute.Parameters.Add(New SqlParameter("@iinBearbeitung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iInBearbeitung))
            cmdToExecute.Parameters.Add(New SqlParameter("@ierstellt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErstellt))
            cmdToExecute.Parameters.Add(New SqlParameter("@igedruckt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iGedruckt))
            cmdToExecute.Parameters.Add(New SqlParameter("@ibestaetigt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iBestaetigt))
            cmdToExecute.Parameters.Add(New SqlParameter("@iausgeloest", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iAusgeloest))
            cmdToExecute.Parameters.Add(New SqlParameter("@ibldossier", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iBldossier))
            ' The key goes out as an Output parameter, so its current field value is not the
            ' result. The field is overwritten from this parameter after execution.
            cmdToExecute.Parameters.Add(New SqlParameter("@iserienbriefnr", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSerienbriefnr))

            ' Every procedure in this class reports its status through @iErrorCode. A value of 0
            ' means success; any other value makes the method throw after execution.
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

            ' When the base class created the connection itself, this method opens it and the
            ' Finally block closes it. Otherwise the connection provider owns the connection and
            ' it is not opened here, so it must already be open when ExecuteNonQuery runs.
            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Open()
            Else
               ' SqlClient will not execute a command on a connection that has an open transaction
               ' unless the command is given that transaction. The provider's pending transaction
               ' is therefore attached, and the insert commits or rolls back together with it.
               If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                  cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
               End If
            End If

            ' Output parameters are filled only once the procedure has finished, so they are read
            ' after this call and not before.
            cmdToExecute.ExecuteNonQuery()

            ' The cast to SqlInt32 relies on the output value coming back in SqlTypes form,
            ' because the parameter was created with a SqlInt32 value. The further cast to Int32
            ' throws if the procedure left the key NULL, and the Catch below wraps that error. For
            ' example, an output of 42 ends as m_iSerienbriefnr = 42.
            m_iSerienbriefnr = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iserienbriefnr").Value, SqlTypes.SqlInt32), Int32))

            m_iErrorCode = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32), Int32))

            ' For example, a reported code of 3 fails this test and throws with a message ending
            ' in "ErrorCode: 3". The new key read above has already been written to the field by
            ' then.
            If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
               Throw New Exception("Stored Procedure 'pr_edex_sb_serienbrief_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            Insert = True

         Catch ex As Exception

            ' Every failure is rethrown wrapped in this exception, including connection errors and
            ' the error-code exception above. The original exception stays available as
            ' InnerException, and callers must look there for the SQL error or the error code.
            Throw New Exception("clsEdex_sb_serienbrief::Insert::Error occured.", ex)

         Finally

            ' Runs on success and on failure alike. Closing a SqlConnection that never opened does
            ' not throw, so a failed Open still reaches the Dispose below. A provider-owned
            ' connection is left open for its owner.
            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()

         End Try

      End Function

      ''' <summary>
      ''' Writes the fields to the row identified by m_iSerienbriefnr. There is no change tracking:
      ''' all 27 non-key values go to the procedure on every call, with Null ones sent as NULL.
      ''' Loading the row with SelectOne first puts the stored values into the fields, so only the
      ''' values changed afterwards differ from the database.
      ''' </summary>
      Public Overloads Overrides Function Update() As Boolean

         Dim cmdToExecute As SqlCommand = New SqlCommand

         cmdToExecute.CommandText = "dbo.[pr_edex_sb_serienbrief_Update]"

         cmdToExecute.CommandType = CommandType.StoredProcedure

         ' Use base class' connection object
         cmdToExecute.Connection = m_scoMainConnection

         Try

            ' Here the key is an Input parameter marked as not nullable, whereas in Insert the
            ' procedure supplies it. The value comes from the field, so it must have been set
            ' through iSerienbriefnr or by an earlier Insert or SelectOne.
            cmdToExecute.Parameters.Add(New SqlParameter("@iserienbriefnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSerienbriefnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBezeichnung))
            cmdToExecute.Parameters.Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVerantwortlich))
            cmdToExecute.Parameters.Add(New SqlParameter("@ipostzustellung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iPostzustellung))
            cmdToExecute.Parameters.Add(New SqlParameter("@dadokumentdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daDokumentdatum))
            cmdToExecute.Parameters.Add(New SqlParameter("@izustaendig", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iZustaendig))
            cmdToExecute.Parameters.Add(New SqlParameter("@iunterschriftlinks", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iUnterschriftlinks))
            cmdToExecute.Parameters.Add(New SqlParameter("@iunterschriftrechts", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iUnterschriftrechts))
            cmdToExecute.Parameters.Add(New SqlParameter("@iteam", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iTeam))
            cmdToExecute.Parameters.Add(New SqlParameter("@daarchivdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daArchivdatum))
            cmdToExecute.Parameters.Add(New SqlParameter("@datermin", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daTermin))
            cmdToExecute.Parameters.Add(New SqlParameter("@sbemerkung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBemerkung))
            cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
            cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
            cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
            cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
            cmdToExecute.Parameters.Add(New SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iStatus))
            cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@iwindowwidth", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iWindowwidth))
            cmdToExecute.Parameters.Add(New SqlParameter("@iwindowheight", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iWindowheight))
            cmdToExecute.Parameters.Add(New SqlParameter("@itreewidth", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iTreewidth))
            cmdToExecute.Parameters.Add(New SqlParameter("@ifehlerhaft", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFehlerhaft))
            cmdToExecute.Parameters.Add(New SqlParameter("@iinBearbeitung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iInBearbeitung))
            cmdToExecute.Parameters.Add(New SqlParameter("@ierstellt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErstellt))
            cmdToExecute.Parameters.Add(New SqlParameter("@igedruckt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iGedruckt))
            cmdToExecute.Parameters.Add(New SqlParameter("@ibestaetigt", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iBestaetigt))
            cmdToExecute.Parameters.Add(New SqlParameter("@iausgeloest", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iAusgeloest))
            cmdToExecute.Parameters.Add(New SqlParameter("@ibldossier", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iBldossier))

            ' Only the error code comes back. No field other than m_iErrorCode is refreshed after
            ' the call.
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Open()
            Else
               ' Same ownership rule as in Insert: a provider-owned connection is used as it is
               ' and only joined to its pending transaction.
               If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                  cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
               End If
            End If

            cmdToExecute.ExecuteNonQuery()

            ' Same conversion as in Insert. A NULL error code makes the Int32 cast throw, and that
            ' error also ends in the wrapped exception.
            m_iErrorCode = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32), Int32))

            If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
               Throw New Exception("Stored Procedure 'pr_edex_sb_serienbrief_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            Update = True

         Catch ex As Exception

            ' The error-code exception thrown above also passes through here, so its message is
            ' found in InnerException.
            Throw New Exception("clsEdex_sb_serienbrief::Update::Error occured.", ex)

         Finally

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()

         End Try

      End Function


      ''' <summary>
      ''' Removes the row whose key is in m_iSerienbriefnr. The other fields are neither sent nor
      ''' cleared, so the object still holds the deleted row's values afterwards.
      ''' </summary>
      Public Overloads Overrides Function Delete() As Boolean

         Dim cmdToExecute As SqlCommand = New SqlCommand

         cmdToExecute.CommandText = "dbo.[pr_edex_sb_serienbrief_Delete]"

         cmdToExecute.CommandType = CommandType.StoredProcedure

         ' Use base class' connection object
         cmdToExecute.Connection = m_scoMainConnection

         Try

            ' Only the key and the error code are passed to this procedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@iserienbriefnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSerienbriefnr))

            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Open()
            Else
               If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                  cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
               End If
            End If

            ' The return value of ExecuteNonQuery is ignored. Whether a key with no matching row
            ' counts as an error is decided only by the @iErrorCode the procedure sets.
            cmdToExecute.ExecuteNonQuery()

            m_iErrorCode = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32), Int32))

            If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
               Throw New Exception("Stored Procedure 'pr_edex_sb_serienbrief_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            Delete = True

         Catch ex As Exception

            Throw New Exception("clsEdex_sb_serienbrief::Delete::Error occured.", ex)

         Finally

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()

         End Try

      End Function

      ''' <summary>
      ''' Loads one row by m_iSerienbriefnr, returns it as a DataTable and also copies it into the
      ''' fields. If no row matches, the table is empty, no exception is raised, and the fields keep
      ''' their previous values.
      ''' </summary>
      Public Overrides Function SelectOne() As DataTable

         Dim cmdToExecute As SqlCommand = New SqlCommand
         Dim toReturn As DataTable = New DataTable("edex_sb_serienbrief")
         ' The adapter wraps this same command object, so the parameters and transaction set on
         ' cmdToExecute below are the ones Fill uses.
         Dim adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

         cmdToExecute.CommandText = "dbo.[pr_edex_sb_serienbrief_SelectOne]"

         cmdToExecute.CommandType = CommandType.StoredProcedure

         ' Use base class' connection object
         cmdToExecute.Connection = m_scoMainConnection

         Try

            cmdToExecute.Parameters.Add(New SqlParameter("@iserienbriefnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSerienbriefnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Open()
            Else
               If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                  cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
               End If
            End If

            ' Fill opens a closed connection itself and closes it again afterwards, and it leaves
            ' an already open connection open. In the local case the connection was opened above,
            ' so it stays open until the Finally block.
            adpToExecute.Fill(toReturn)

            ' The error code is read after Fill, once the result set has been consumed and the
            ' output parameters hold their values.
            m_iErrorCode = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32), Int32))

            If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
               Throw New Exception("Stored Procedure 'pr_edex_sb_serienbrief_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' If several rows come back, only row 0 is copied into the fields; the other rows
            ' appear only in the returned table.
            If toReturn.Rows.Count > 0 Then

               ' The key column is converted without a DBNull check, so a NULL serienbriefnr would
               ' throw here and be wrapped by the Catch. The Int32 result widens implicitly to
               ' SqlInt32.
               m_iSerienbriefnr = CType(toReturn.Rows(0)("serienbriefnr"), Int32)

               ' Each nullable column follows the same pattern: DBNull becomes the type's Null
               ' value, and anything else is converted. For example, a DBNull bemerkung gives
               ' m_sBemerkung.IsNull = True, while the text "abc" gives SqlString "abc". The
               ' column names drop the type prefix that the fields and parameters use.
               If toReturn.Rows(0)("bezeichnung") Is DBNull.Value Then
                  m_sBezeichnung = SqlTypes.SqlString.Null
               Else
                  m_sBezeichnung = CType(toReturn.Rows(0)("bezeichnung"), String)
               End If

               If toReturn.Rows(0)("verantwortlich") Is DBNull.Value Then
                  m_iVerantwortlich = SqlTypes.SqlInt32.Null
               Else
                  m_iVerantwortlich = CType(toReturn.Rows(0)("verantwortlich"), Int32)
               End If

               If toReturn.Rows(0)("postzustellung") Is DBNull.Value Then
                  m_iPostzustellung = SqlTypes.SqlInt32.Null
               Else
                  m_iPostzustellung = CType(toReturn.Rows(0)("postzustellung"), Int32)
               End If

               If toReturn.Rows(0)("dokumentdatum") Is DBNull.Value Then
                  m_daDokumentdatum = SqlTypes.SqlDateTime.Null
               Else
                  ' The Date result widens implicitly to SqlDateTime, and that conversion throws
                  ' for a value outside SqlDateTime's range.
                  m_daDokumentdatum = CType(toReturn.Rows(0)("dokumentdatum"), Date)
               End If

               If toReturn.Rows(0)("zustaendig") Is DBNull.Value Then
                  m_iZustaendig = SqlTypes.SqlInt32.Null
               Else
                  m_iZustaendig = CType(toReturn.Rows(0)("zustaendig"), Int32)
               End If

               If toReturn.Rows(0)("unterschriftlinks") Is DBNull.Value Then
                  m_iUnterschriftlinks = SqlTypes.SqlInt32.Null
               Else
                  m_iUnterschriftlinks = CType(toReturn.Rows(0)("unterschriftlinks"), Int32)
               End If

               If toReturn.Rows(0)("unterschriftrechts") Is DBNull.Value Then
                  m_iUnterschriftrechts = SqlTypes.SqlInt32.Null
               Else
                  m_iUnterschriftrechts = CType(toReturn.Rows(0)("unterschriftrechts"), Int32)
               End If

               If toReturn.Rows(0)("team") Is DBNull.Value Then
                  m_iTeam = SqlTypes.SqlInt32.Null
               Else
                  m_iTeam = CType(toReturn.Rows(0)("team"), Int32)
               End If

               If toReturn.Rows(0)("archivdatum") Is DBNull.Value Then
                  m_daArchivdatum = SqlTypes.SqlDateTime.Null
               Else
                  m_daArchivdatum = CType(toReturn.Rows(0)("archivdatum"), Date)
               End If

               If toReturn.Rows(0)("termin") Is DBNull.Value Then
                  m_daTermin = SqlTypes.SqlDateTime.Null
               Else
                  m_daTermin = CType(toReturn.Rows(0)("termin"), Date)
               End If

               If toReturn.Rows(0)("bemerkung") Is DBNull.Value Then
                  m_sBemerkung = SqlTypes.SqlString.Null
               Else
                  m_sBemerkung = CType(toReturn.Rows(0)("bemerkung"), String)
               End If

               If toReturn.Rows(0)("erstellt_am") Is DBNull.Value Then
                  m_daErstellt_am = SqlTypes.SqlDateTime.Null
               Else
                  m_daErstellt_am = CType(toReturn.Rows(0)("erstellt_am"), Date)
               End If

               If toReturn.Rows(0)("mutiert_am") Is DBNull.Value Then
                  m_daMutiert_am = SqlTypes.SqlDateTime.Null
               Else
                  m_daMutiert_am = CType(toReturn.Rows(0)("mutiert_am"), Date)
               End If

               If toReturn.Rows(0)("mutierer") Is DBNull.Value Then
                  m_iMutierer = SqlTypes.SqlInt32.Null
               Else
                  m_iMutierer = CType(toReturn.Rows(0)("mutierer"), Int32)
               End If

               If toReturn.Rows(0)("aktiv") Is DBNull.Value Then
                  m_bAktiv = SqlTypes.SqlBoolean.Null
               Else
                  ' The Boolean converts implicitly to SqlBoolean, so True and False keep their
                  ' meaning; only DBNull gives SqlBoolean.Null.
                  m_bAktiv = CType(toReturn.Rows(0)("aktiv"), Boolean)
               End If

               If toReturn.Rows(0)("status") Is DBNull.Value Then
                  m_iStatus = SqlTypes.SqlInt32.Null
               Else
                  m_iStatus = CType(toReturn.Rows(0)("status"), Int32)
               End If

               If toReturn.Rows(0)("dokumenttypnr") Is DBNull.Value Then
                  m_iDokumenttypnr = SqlTypes.SqlInt32.Null
               Else
                  m_iDokumenttypnr = CType(toReturn.Rows(0)("dokumenttypnr"), Int32)
               End If

               If toReturn.Rows(0)("windowwidth") Is DBNull.Value Then
                  m_iWindowwidth = SqlTypes.SqlInt32.Null
               Else
                  m_iWindowwidth = CType(toReturn.Rows(0)("windowwidth"), Int32)
               End If

               If toReturn.Rows(0)("windowheight") Is DBNull.Value Then
                  m_iWindowheight = SqlTypes.SqlInt32.Null
               Else
                  m_iWindowheight = CType(toReturn.Rows(0)("windowheight"), Int32)
               End If

               If toReturn.Rows(0)("treewidth") Is DBNull.Value Then
                  m_iTreewidth = SqlTypes.SqlInt32.Null
               Else
                  m_iTreewidth = CType(toReturn.Rows(0)("treewidth"), Int32)
               End If

               If toReturn.Rows(0)("fehlerhaft") Is DBNull.Value Then
                  m_iFehlerhaft = SqlTypes.SqlInt32.Null
               Else
                  m_iFehlerhaft = CType(toReturn.Rows(0)("fehlerhaft"), Int32)
               End If

               ' The column name keeps the inner capital of inBearbeitung. DataTable column lookup
               ' falls back to a case-insensitive match when there is no exact match.
               If toReturn.Rows(0)("inBearbeitung") Is DBNull.Value Then
                  m_iInBearbeitung = SqlTypes.SqlInt32.Null
               Else
                  m_iInBearbeitung = CType(toReturn.Rows(0)("inBearbeitung"), Int32)
               End If

               If toReturn.Rows(0)("erstellt") Is DBNull.Value Then
                  m_iErstellt = SqlTypes.SqlInt32.Null
               Else
                  m_iErstellt = CType(toReturn.Rows(0)("erstellt"), Int32)
               End If

               If toReturn.Rows(0)("gedruckt") Is DBNull.Value Then
                  m_iGedruckt = SqlTypes.SqlInt32.Null
               Else
                  m_iGedruckt = CType(toReturn.Rows(0)("gedruckt"), Int32)
               End If

               If toReturn.Rows(0)("bestaetigt") Is DBNull.Value Then
                  m_iBestaetigt = SqlTypes.SqlInt32.Null
               Else
                  m_iBestaetigt = CType(toReturn.Rows(0)("bestaetigt"), Int32)
               End If

               If toReturn.Rows(0)("ausgeloest") Is DBNull.Value Then
                  m_iAusgeloest = SqlTypes.SqlInt32.Null
               Else
                  m_iAusgeloest = CType(toReturn.Rows(0)("ausgeloest"), Int32)
               End If

               If toReturn.Rows(0)("bldossier") Is DBNull.Value Then
                  m_iBldossier = SqlTypes.SqlInt32.Null
               Else
                  m_iBldossier = CType(toReturn.Rows(0)("bldossier"), Int32)
               End If

            End If

            ' The filled table is returned even when it has no rows.
            SelectOne = toReturn

         Catch ex As Exception

            ' As in the other methods, the error-code exception and any conversion error from the
            ' column copies above end up as InnerException here.
            Throw New Exception("clsEdex_sb_serienbrief::SelectOne::Error occured.", ex)

         Finally

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            ' The adapter is disposed along with the command. The returned DataTable does not
            ' depend on either of them.
            adpToExecute.Dispose()

         End Try

      End Function

      ''' <summary>
      ''' Returns every row the procedure delivers as a DataTable. Unlike SelectOne, it sends no key
      ''' and copies nothing into the fields; m_iErrorCode is the only field it changes.
      ''' </summary>
      Public Overrides Function SelectAll() As DataTable

         Dim cmdToExecute As SqlCommand = New SqlCommand
         Dim toReturn As DataTable = New DataTable("edex_sb_serienbrief")
         Dim adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

         cmdToExecute.CommandText = "dbo.[pr_edex_sb_serienbrief_SelectAll]"

         cmdToExecute.CommandType = CommandType.StoredProcedure

         ' Use base class' connection object
         cmdToExecute.Connection = m_scoMainConnection

         Try

         ' The error code is the only parameter; no filter is passed to the procedure.
         cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

         If m_bMainConnectionIsCreatedLocal Then
            m_scoMainConnection.Open()
         Else
            If (m_cpMainConnectionProvider.bIsTransactionPending) Then
               cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If
         End If

         ' An empty result gives an empty table, not an error. Only a nonzero @iErrorCode makes
         ' this method throw.
         adpToExecute.Fill(toReturn)

         m_iErrorCode = New SqlTypes.SqlInt32(CType(CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32), Int32))

            If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
               Throw New Exception("Stored Procedure 'pr_edex_sb_serienbrief_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            SelectAll = toReturn

         Catch ex As Exception

            ' Any failure, including the error-code exception above, reaches the caller wrapped,
            ' with the original kept as InnerException.
            Throw New Exception("clsEdex_sb_serienbrief::SelectAll::Error occured.", ex)

         Finally

            If m_bMainConnectionIsCreatedLocal Then
               m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            ' Both objects are disposed on every path, and the returned table stays usable after
            ' they are.
            adpToExecute.Dispose()

         End Try

      End Function

      ''' <summary>
      ''' Backing fields for the properties. Insert and SelectOne write to them directly, bypassing
      ''' the setters, and Insert, Update and SelectOne read from them. Each starts as its type's
      ''' Null value.
      ''' </summary>
      Private m_bAktiv As SqlTypes.SqlBoolean
      Private m_daErstellt_am As SqlTypes.SqlDateTime
      Private m_daArchivdatum As SqlTypes.SqlDateTime
      Private m_daTermin As SqlTypes.SqlDateTime
      Private m_daDokumentdatum As SqlTypes.SqlDateTime
      Private m_daMutiert_am As SqlTypes.SqlDateTime
      Private m_iDokumenttypnr As SqlTypes.SqlInt32
      Private m_iWindowheight As SqlTypes.SqlInt32
      Private m_iWindowwidth As SqlTypes.SqlInt32
      Private m_iTreewidth As SqlTypes.SqlInt32
      Private m_iBestaetigt As SqlTypes.SqlInt32
      Private m_iAusgeloest As SqlTypes.SqlInt32
      Private m_iBldossier As SqlTypes.SqlInt32
      Private m_iGedruckt As SqlTypes.SqlInt32
      Private m_iFehlerhaft As SqlTypes.SqlInt32
      Private m_iInBearbeitung As SqlTypes.SqlInt32
      Private m_iErstellt As SqlTypes.SqlInt32
      Private m_iUnterschriftlinks As SqlTypes.SqlInt32
      Private m_iUnterschriftrechts As SqlTypes.SqlInt32
      Private m_iZustaendig As SqlTypes.SqlInt32
      Private m_iVerantwortlich As SqlTypes.SqlInt32
      Private m_iPostzustellung As SqlTypes.SqlInt32
      Private m_iMutierer As SqlTypes.SqlInt32
      Private m_iStatus As SqlTypes.SqlInt32
      ''' <summary>
      ''' The key. Update, Delete and SelectOne send it as an input parameter; Insert overwrites it
      ''' from the output parameter, and SelectOne overwrites it from row 0.
      ''' </summary>
      Private m_iSerienbriefnr As SqlTypes.SqlInt32
      Private m_iTeam As SqlTypes.SqlInt32
      Private m_sBezeichnung As SqlTypes.SqlString
      Private m_sBemerkung As SqlTypes.SqlString
   End Class
End Namespace
