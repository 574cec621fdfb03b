' Holds one row of the ER_BUCH table and also reads and writes that table, so each public method
' is called on any instance and is handed, or returns, another ER_BUCH. Insert and Update bind
' property values to '?' placeholders and run them through OleCommand on the shared connection
' gCnn. Delete, and Update when the status is "9", also remove the FIBU rows whose FIBkzEA is 'B'
' and whose FIBvertragsnr equals the ERBid. The Read methods fill a new instance from the first
' reader row, or return Nothing when none matches. Errors jump to a label in each method, show a
' message box and end with False or Nothing.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Public Class ER_BUCH
	'local variable(s) to hold property value(s)
	Private mERBid As Long
    ''' <summary>
    ''' These fields mirror the ER_BUCH columns one to one; the Read methods fill them and Insert
    ''' and Update bind them, in the column order of each SQL text.
    ''' </summary>
    Private mERBstandort As String
    Private mERBbarcode As Long
    Private mERBfile As String
    ''' <summary>
    ''' A Date that is never set keeps the .NET default, year 1, and Insert and Update send it as
    ''' its CStr text like any other date.
    ''' </summary>
    Private mERBdatum As Date
    Private mERBbenutzer As String
    Private mERBwvnr As Long
    Private mERBposnr As Long
    Private mERBadnr As Long
    Private mERBstoreid As Long
    Private mERBmandant As String
    Private mERBsube As String
    Private mERBbemerkungen As String
    Private mERBstatus As String
    Private mERBimport As String
    ''' <summary>
    ''' Insert ignores this value and stores Now, but Update writes back whatever the object holds,
    ''' so an object to be updated should come from a Read method to keep its creation stamp.
    ''' </summary>
    Private mERBerda As Date
    Private mERBeruser As String
    Private mERBaeda As Date
    Private mERBaeuser As String
    'DB ER
    Private m_ERerechnungsnr As String
    ''' <summary>
    ''' Filled only by Read_ER_BUCH from the joined ER row; no insert or update in this class writes
    ''' it back.
    ''' </summary>
    Private m_ERzahlbetrag As Decimal
    ''' <summary>
    ''' This and the other review and approval fields below are never set or saved by any method in
    ''' this class; they only pass values between callers through their properties.
    ''' </summary>
    Private m_ERgeprueft As String
    Private m_ERfbuser As String
    Private m_ERfbuser2 As String
    Private m_ERfbdatum As Date
    Private m_ERfbdatum2 As Date
    'DB PROJEKTE PRJ
    Private m_PJprojektnr As Long
    ''' <summary>
    ''' Like the other project fields, carried for callers only; no query here reads or writes them.
    ''' </summary>
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJmandant As String
    Private m_PJprojektart As String

    ''' <summary>
    ''' Deletes in two separate commands, first the ER_BUCH row and then its linked FIBU rows, so
    ''' the FIBU delete runs only when the first one reports success.
    ''' </summary>
    Public Function Delete_ER_BUCH(ByVal mER_BUCH As ER_BUCH) As Boolean
        On Error GoTo Delete_ER_BUCH_Error
        Dim cmd As OleDbCommand
        ' The key is concatenated into the SQL; being a Long it can only add digits, e.g. ERBid 42
        ' gives "DELETE FROM ER_BUCH WHERE ERBid = 42".
        Dim strSQL = "DELETE FROM ER_BUCH WHERE ERBid = " & mER_BUCH.ERBid
        cmd = New OleDbCommand(strSQL, gCnn)
        ' OleCommand reports failure as False; returning here leaves any FIBU rows untouched.
        If OleCommand(cmd, "ER_BUCH") = False Then Return False

        ' FIBU rows belong to this record through FIBvertragsnr = ERBid, limited to the kind
        ' marked 'B'; a record with no such rows still returns True.
        strSQL = "DELETE FROM FIBU WHERE FIBkzEA = 'B' and FIBvertragsnr = " & mER_BUCH.ERBid
        cmd = New OleDbCommand(strSQL, gCnn)
        If OleCommand(cmd, "FIB") = False Then Return False
        Return True
        Exit Function
' Reached by any runtime error above; the error is shown to the user and the caller only sees
' False.
Delete_ER_BUCH_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ER_BUCH")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column except ERBid, matching the row by ERBid, and always stamps the change
    ''' date and user itself.
    ''' </summary>
    Public Function Update_ER_BUCH(ByVal mER_BUCH As ER_BUCH) As Boolean
        Dim rec1 = New ER_BUCH

        On Error GoTo UpdateER_BUCH_Error
        ' Turns double quotes in ERBbemerkungen into single quotes; the object is passed by
        ' reference, so the caller's instance is changed as well.
        Replace_Az(mER_BUCH)
        Dim strSQL As String
        ' OleDb binds '?' by position, not by name, so the parameters added below must keep
        ' exactly this column order; swapping two lines puts values in the wrong columns.
        strSQL = "UPDATE ER_BUCH " _
                & "set ERBstandort = ?" _
                & ", ERBbarcode = ?" _
                & ", ERBfile = ?" _
                & ", ERBdatum = ?" _
                & ", ERBbenutzer = ?" _
                & ", ERBwvnr = ?" _
                & ", ERBposnr = ?" _
                & ", ERBadnr = ?" _
                & ", ERBsube = ?" _
                & ", ERBstoreid = ?" _
                & ", ERBmandant = ?" _
                & ", ERBbemerkungen = ?" _
                & ", ERBstatus = ?" _
                & ", ERBimport = ?" _
                & ", ERBaeda = ?" _
                & ", ERBaeuser = ?" _
                & ", ERBerda = ?" _
                & ", ERBeruser = ?" _
                & "  WHERE ERBid = " & mER_BUCH.ERBid

        Dim cmd = New OleDbCommand(strSQL, gCnn)
        ' If() turns a Nothing string into "", so no parameter is ever left without a value.
        cmd.Parameters.AddWithValue("ERBstandort", If(mER_BUCH.ERBstandort, ""))
        ' Numbers and dates are sent as text from CStr and left to the database to convert; dates
        ' use the current culture's format.
        cmd.Parameters.AddWithValue("ERBbarcode", CStr(mER_BUCH.ERBbarcode))
        cmd.Parameters.AddWithValue("ERBfile", If(mER_BUCH.ERBfile, ""))
        cmd.Parameters.AddWithValue("ERBdatum", CStr(mER_BUCH.ERBdatum))
        cmd.Parameters.AddWithValue("ERBbenutzer", If(mER_BUCH.ERBbenutzer, ""))
        cmd.Parameters.AddWithValue("ERBwvnr", CStr(mER_BUCH.ERBwvnr))
        cmd.Parameters.AddWithValue("ERBposnr", CStr(mER_BUCH.ERBposnr))
        cmd.Parameters.AddWithValue("ERBadnr", CStr(mER_BUCH.ERBadnr))
        cmd.Parameters.AddWithValue("ERBsube", If(mER_BUCH.ERBsube, ""))
        cmd.Parameters.AddWithValue("ERBstoreid", CStr(mER_BUCH.ERBstoreid))
        cmd.Parameters.AddWithValue("ERBmandant", If(mER_BUCH.ERBmandant, ""))
        cmd.Parameters.AddWithValue("ERBbemerkungen", If(mER_BUCH.ERBbemerkungen, ""))
        cmd.Parameters.AddWithValue("ERBstatus", If(mER_BUCH.ERBstatus, ""))
        cmd.Parameters.AddWithValue("ERBimport", If(mER_BUCH.ERBimport, ""))
        ' The change date and user come from Now and gWinUser, never from the object, so ERBaeda
        ' and ERBaeuser set by a caller are overwritten.
        cmd.Parameters.AddWithValue("ERBaeda", CStr(Now()))
        cmd.Parameters.AddWithValue("ERBaeuser", "" & gWinUser)
        ' Creation stamps are written back unchanged from the object, unlike Insert, which sets
        ' them itself.
        cmd.Parameters.AddWithValue("ERBerda", CStr(mER_BUCH.ERBerda))
        cmd.Parameters.AddWithValue("ERBeruser", If(mER_BUCH.ERBeruser, ""))
        If OleCommand(cmd, "ER_BUCH") = False Then Return False

        ' Status "9" drops the FIBU 'B' rows after the ER_BUCH row is already saved; e.g. ERBid 42
        ' with status "9" runs "DELETE FROM FIBU WHERE FIBkzEA = 'B' and FIBvertragsnr = 42",
        ' while any other status leaves FIBU alone.
        If mER_BUCH.ERBstatus = "9" Then
            Dim strSQL1 = "DELETE FROM FIBU WHERE FIBkzEA = 'B' and FIBvertragsnr = " & mER_BUCH.ERBid
            cmd = New OleDbCommand(strSQL1, gCnn)
            If OleCommand(cmd, "FIB") = False Then Return False
        End If
        Return True
        Exit Function
' No Return follows the message, so the function ends with the Boolean default, False.
UpdateER_BUCH_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_BUCH")

    End Function
	
	
	''' <summary>
	''' Adds a new row; the caller must supply ERBid, since it is bound like any other column and
	''' not generated here.
	''' </summary>
	Public Function Insert_ER_BUCH(ByVal mER_BUCH As ER_BUCH) As Boolean
		On Error GoTo InsertER_BUCH_Error
		' Same quote replacement as in Update, applied to the caller's object before binding.
		Replace_Az(mER_BUCH)
		
        ' Column list and placeholders pair up by position with the AddWithValue calls below;
        ' adding a column means adding it in all three places at the same spot.
        Dim strSQL = "INSERT INTO ER_BUCH " _
            & "(ERBid, ERBstandort, ERBbarcode, ERBfile, ERBdatum, ERBbenutzer, ERBwvnr, ERBposnr, ERBadnr, ERBsube, ERBstoreid, ERBmandant, ERBbemerkungen, ERBstatus, ERBimport, ERBaeda, ERBaeuser, ERBerda, ERBeruser) " _
            & "VALUES (?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" & ")"
        Dim cmd = New OleDbCommand(strSQL, gCnn)
        cmd.Parameters.AddWithValue("ERBid", CStr(mER_BUCH.ERBid))
        cmd.Parameters.AddWithValue("ERBstandort", If(mER_BUCH.ERBstandort, ""))
        cmd.Parameters.AddWithValue("ERBbarcode", CStr(mER_BUCH.ERBbarcode))
        cmd.Parameters.AddWithValue("ERBfile", If(mER_BUCH.ERBfile, ""))
        cmd.Parameters.AddWithValue("ERBdatum", CStr(mER_BUCH.ERBdatum))
        cmd.Parameters.AddWithValue("ERBbenutzer", If(mER_BUCH.ERBbenutzer, ""))
        cmd.Parameters.AddWithValue("ERBwvnr", CStr(mER_BUCH.ERBwvnr))
        cmd.Parameters.AddWithValue("ERBposnr", CStr(mER_BUCH.ERBposnr))
        cmd.Parameters.AddWithValue("ERBadnr", CStr(mER_BUCH.ERBadnr))
        cmd.Parameters.AddWithValue("ERBsube", If(mER_BUCH.ERBsube, ""))
        cmd.Parameters.AddWithValue("ERBstoreid", CStr(mER_BUCH.ERBstoreid))
        cmd.Parameters.AddWithValue("ERBmandant", If(mER_BUCH.ERBmandant, ""))
        cmd.Parameters.AddWithValue("ERBbemerkungen", If(mER_BUCH.ERBbemerkungen, ""))
        cmd.Parameters.AddWithValue("ERBstatus", If(mER_BUCH.ERBstatus, ""))
        cmd.Parameters.AddWithValue("ERBimport", If(mER_BUCH.ERBimport, ""))
        ' Both the creation and the change stamps are set to the same Now and gWinUser, whatever
        ' the object holds.
        cmd.Parameters.AddWithValue("ERBaeda", CStr(Now()))
        cmd.Parameters.AddWithValue("ERBaeuser", "" & gWinUser)
        cmd.Parameters.AddWithValue("ERBerda", CStr(Now()))
        cmd.Parameters.AddWithValue("ERBeruser", "" & gWinUser)
        If OleCommand(cmd, "ER_BUCH") = False Then Return False
        Return True
        Exit Function
InsertER_BUCH_Error:
        ' DupKeyError inspects the error text so that an existing ERBid gives a plain duplicate
        ' message instead of the raw error.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ER_BUCH")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ER_BUCH")
        End If
        Return False

    End Function
	
	
	''' <summary>
	''' Looks up one record by ERBid and also brings in the invoice number and payment amount from
	''' ER, matched on ERBwvnr and ERBposnr.
	''' </summary>
	Public Function Read_ER_BUCH(ByVal nERBid As Long) As ER_BUCH
        Dim objER_BUCH = New ER_BUCH
        On Error GoTo ER_BUCH_Error

        ' LEFT JOIN keeps the ER_BUCH row even when no ER row matches; the two ER columns then
        ' arrive as DBNull and pass through CheckDBNull like the rest.
        Dim strSQL = "SELECT ER_BUCH.*, ER.ERerechnungsnr, ER.ERzahlbetrag FROM ER_BUCH" _
            & " LEFT JOIN ER on ER_BUCH.ERBwvnr = ER.ERwvnr and ER_BUCH.ERBposnr = ER.ERposnr" _
            & " WHERE ERBid = " & nERBid
        Dim cmd = New OleDbCommand(strSQL, gCnn)
        Dim objReader As OleDbDataReader = cmd.ExecuteReader
        ' Only one Read is done, so if the join yields several rows only the first is used.
        objReader.Read()
        ' No matching row gives Nothing rather than an empty object, so callers must test the
        ' result before use.
        If objReader.HasRows Then
            objER_BUCH.ERBid = CheckDBNull(objReader("ERBid"), enumObjectType.IntType)
            objER_BUCH.ERBstandort = CheckDBNull(objReader("ERBstandort"), enumObjectType.StrType)
            objER_BUCH.ERBbarcode = CheckDBNull(objReader("ERBbarcode"), enumObjectType.IntType)
            objER_BUCH.ERBfile = CheckDBNull(objReader("ERBfile"), enumObjectType.StrType)
            objER_BUCH.ERBdatum = CheckDBNull(objReader("ERBdatum"), enumObjectType.DateType)
            objER_BUCH.ERBbenutzer = CheckDBNull(objReader("ERBbenutzer"), enumObjectType.StrType)
            objER_BUCH.ERBwvnr = CheckDBNull(objReader("ERBwvnr"), enumObjectType.IntType)
            objER_BUCH.ERBposnr = CheckDBNull(objReader("ERBposnr"), enumObjectType.IntType)
            objER_BUCH.ERBadnr = CheckDBNull(objReader("ERBadnr"), enumObjectType.IntType)
            objER_BUCH.ERBsube = CheckDBNull(objReader("ERBsube"), enumObjectType.StrType)
            objER_BUCH.ERBstoreid = CheckDBNull(objReader("ERBstoreid"), enumObjectType.IntType)
            objER_BUCH.ERBmandant = CheckDBNull(objReader("ERBmandant"), enumObjectType.StrType)
            objER_BUCH.ERBbemerkungen = CheckDBNull(objReader("ERBbemerkungen"), enumObjectType.StrType)
            objER_BUCH.ERBstatus = CheckDBNull(objReader("ERBstatus"), enumObjectType.StrType)
            objER_BUCH.ERBimport = CheckDBNull(objReader("ERBimport"), enumObjectType.StrType)
            objER_BUCH.ERBaeda = CheckDBNull(objReader("ERBaeda"), enumObjectType.DateType)
            objER_BUCH.ERBaeuser = CheckDBNull(objReader("ERBaeuser"), enumObjectType.StrType)
            objER_BUCH.ERBerda = CheckDBNull(objReader("ERBerda"), enumObjectType.DateType)
            objER_BUCH.ERBeruser = CheckDBNull(objReader("ERBeruser"), enumObjectType.StrType)
            'ER
            objER_BUCH._ERerechnungsnr = CheckDBNull(objReader("ERerechnungsnr"), enumObjectType.StrType)
            objER_BUCH._ERzahlbetrag = CheckDBNull(objReader("ERzahlbetrag"), enumObjectType.CurType)
        Else
            objER_BUCH = Nothing
        End If
        objReader.Close()
        Return objER_BUCH
        Exit Function
' The handler sets the local to Nothing, but the function result itself is left unassigned, so the
' caller receives Nothing.
ER_BUCH_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_BUCH")
        objER_BUCH = Nothing

    End Function

    ''' <summary>
    ''' Finds a record by barcode alone, reading only ER_BUCH columns, so the joined ER properties
    ''' keep their defaults.
    ''' </summary>
    Public Function Read_ER_BUCH_Barcode(ByVal nERBbarcode As Long) As ER_BUCH
        Dim objER_BUCH = New ER_BUCH
        On Error GoTo ER_BUCH_Error

        Dim strSQL = "SELECT * FROM ER_BUCH WHERE ERBbarcode = " & nERBbarcode
        Dim cmd = New OleDbCommand(strSQL, gCnn)
        Dim objReader As OleDbDataReader = cmd.ExecuteReader
        ' Without ORDER BY, when several rows share the barcode, whichever row the reader returns
        ' first is the one used.
        objReader.Read()
        If objReader.HasRows Then
            objER_BUCH.ERBid = CheckDBNull(objReader("ERBid"), enumObjectType.IntType)
            objER_BUCH.ERBstandort = CheckDBNull(objReader("ERBstandort"), enumObjectType.StrType)
            objER_BUCH.ERBbarcode = CheckDBNull(objReader("ERBbarcode"), enumObjectType.IntType)
            objER_BUCH.ERBfile = CheckDBNull(objReader("ERBfile"), enumObjectType.StrType)
            objER_BUCH.ERBdatum = CheckDBNull(objReader("ERBdatum"), enumObjectType.DateType)
            objER_BUCH.ERBbenutzer = CheckDBNull(objReader("ERBbenutzer"), enumObjectType.StrType)
            objER_BUCH.ERBwvnr = CheckDBNull(objReader("ERBwvnr"), enumObjectType.IntType)
            objER_BUCH.ERBposnr = CheckDBNull(objReader("ERBposnr"), enumObjectType.IntType)
            objER_BUCH.ERBadnr = CheckDBNull(objReader("ERBadnr"), enumObjectType.IntType)
            objER_BUCH.ERBsube = CheckDBNull(objReader("ERBsube"), enumObjectType.StrType)
            objER_BUCH.ERBstoreid = CheckDBNull(objReader("ERBstoreid"), enumObjectType.IntType)
            objER_BUCH.ERBmandant = CheckDBNull(objReader("ERBmandant"), enumObjectType.StrType)
            objER_BUCH.ERBbemerkungen = CheckDBNull(objReader("ERBbemerkungen"), enumObjectType.StrType)
            objER_BUCH.ERBstatus = CheckDBNull(objReader("ERBstatus"), enumObjectType.StrType)
            objER_BUCH.ERBimport = CheckDBNull(objReader("ERBimport"), enumObjectType.StrType)
            objER_BUCH.ERBaeda = CheckDBNull(objReader("ERBaeda"), enumObjectType.DateType)
            objER_BUCH.ERBaeuser = CheckDBNull(objReader("ERBaeuser"), enumObjectType.StrType)
            objER_BUCH.ERBerda = CheckDBNull(objReader("ERBerda"), enumObjectType.DateType)
            objER_BUCH.ERBeruser = CheckDBNull(objReader("ERBeruser"), enumObjectType.StrType)
        Else
            objER_BUCH = Nothing
        End If
        objReader.Close()
        Return objER_BUCH
        Exit Function
ER_BUCH_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_BUCH")
        objER_BUCH = Nothing

    End Function

    ''' <summary>
    ''' Overload that narrows the barcode search to one ERBwvnr and ERBposnr pair, e.g. barcode
    ''' 1001, wvnr 5, posnr 2 adds " AND ERBwvnr = 5 AND ERBposnr = 2".
    ''' </summary>
    Public Function Read_ER_BUCH_Barcode(ByVal nERBbarcode As Long, nERBwvnr As Long, nERBposnr As Long) As ER_BUCH
        Dim objER_BUCH = New ER_BUCH
        On Error GoTo ER_BUCH_Error

        Dim strSQL = "SELECT * FROM ER_BUCH WHERE ERBbarcode = " & nERBbarcode _
            & " AND ERBwvnr = " & nERBwvnr _
            & " AND ERBposnr = " & nERBposnr
        Dim cmd = New OleDbCommand(strSQL, gCnn)
        Dim objReader As OleDbDataReader = cmd.ExecuteReader
        objReader.Read()
        If objReader.HasRows Then
            objER_BUCH.ERBid = CheckDBNull(objReader("ERBid"), enumObjectType.IntType)
            objER_BUCH.ERBstandort = CheckDBNull(objReader("ERBstandort"), enumObjectType.StrType)
            objER_BUCH.ERBbarcode = CheckDBNull(objReader("ERBbarcode"), enumObjectType.IntType)
            objER_BUCH.ERBfile = CheckDBNull(objReader("ERBfile"), enumObjectType.StrType)
            objER_BUCH.ERBdatum = CheckDBNull(objReader("ERBdatum"), enumObjectType.DateType)
            objER_BUCH.ERBbenutzer = CheckDBNull(objReader("ERBbenutzer"), enumObjectType.StrType)
            objER_BUCH.ERBwvnr = CheckDBNull(objReader("ERBwvnr"), enumObjectType.IntType)
            objER_BUCH.ERBposnr = CheckDBNull(objReader("ERBposnr"), enumObjectType.IntType)
            objER_BUCH.ERBadnr = CheckDBNull(objReader("ERBadnr"), enumObjectType.IntType)
            objER_BUCH.ERBsube = CheckDBNull(objReader("ERBsube"), enumObjectType.StrType)
            objER_BUCH.ERBstoreid = CheckDBNull(objReader("ERBstoreid"), enumObjectType.IntType)
            objER_BUCH.ERBmandant = CheckDBNull(objReader("ERBmandant"), enumObjectType.StrType)
            objER_BUCH.ERBbemerkungen = CheckDBNull(objReader("ERBbemerkungen"), enumObjectType.StrType)
            objER_BUCH.ERBstatus = CheckDBNull(objReader("ERBstatus"), enumObjectType.StrType)
            objER_BUCH.ERBimport = CheckDBNull(objReader("ERBimport"), enumObjectType.StrType)
            objER_BUCH.ERBaeda = CheckDBNull(objReader("ERBaeda"), enumObjectType.DateType)
            objER_BUCH.ERBaeuser = CheckDBNull(objReader("ERBaeuser"), enumObjectType.StrType)
            objER_BUCH.ERBerda = CheckDBNull(objReader("ERBerda"), enumObjectType.DateType)
            objER_BUCH.ERBeruser = CheckDBNull(objReader("ERBeruser"), enumObjectType.StrType)
        Else
            ' As in the other Read methods, Nothing signals that no row matched these three
            ' values.
            objER_BUCH = Nothing
        End If
        objReader.Close()
        Return objER_BUCH
        Exit Function
ER_BUCH_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_BUCH")
        objER_BUCH = Nothing

    End Function

    ''' <summary>
    ''' Takes Object, so the property access is late bound, which Option Strict Off allows; callers
    ''' ignore the returned value and rely on the change to the passed object.
    ''' </summary>
    Private Function Replace_Az(ByVal mER_BUCH As Object) As ER_BUCH
        ' Every double quote in the remarks becomes a single quote, e.g. 'say "ok"' is stored as
        ' "say 'ok'".
        mER_BUCH.ERBbemerkungen = Replace(mER_BUCH.ERBbemerkungen, """", "'")
        Return mER_BUCH
    End Function
	
	
	Public Property ERBbarcode() As Long
		Get
			' Assigning to the property name sets its return value; this and the other accessors
			' only copy to and from the backing field.
			ERBbarcode = mERBbarcode
		End Get
		Set(ByVal Value As Long)
			mERBbarcode = Value
		End Set
	End Property
	
	
    Public Property ERBwvnr() As Long
		Get
			ERBwvnr = mERBwvnr
		End Get
		Set(ByVal Value As Long)
			mERBwvnr = Value
		End Set
	End Property
	
	
	Public Property ERBposnr() As Long
		Get
			ERBposnr = mERBposnr
		End Get
		Set(ByVal Value As Long)
			mERBposnr = Value
		End Set
	End Property
	
	
	Public Property ERBadnr() As Long
		Get
			ERBadnr = mERBadnr
		End Get
		Set(ByVal Value As Long)
			mERBadnr = Value
		End Set
	End Property
	
	
	Public Property ERBid() As Long
		Get
			ERBid = mERBid
		End Get
		Set(ByVal Value As Long)
			mERBid = Value
		End Set
	End Property
	
	
	Public Property ERBstandort() As String
		Get
			ERBstandort = mERBstandort
		End Get
		Set(ByVal Value As String)
			mERBstandort = Value
		End Set
	End Property
	
	
	Public Property ERBdatum() As Date
		Get
			ERBdatum = mERBdatum
		End Get
		Set(ByVal Value As Date)
			mERBdatum = Value
		End Set
	End Property
	
	
	Public Property ERBbenutzer() As String
		Get
			ERBbenutzer = mERBbenutzer
		End Get
		Set(ByVal Value As String)
			mERBbenutzer = Value
		End Set
	End Property
	
	
	Public Property ERBbemerkungen() As String
		Get
			ERBbemerkungen = mERBbemerkungen
		End Get
		Set(ByVal Value As String)
			mERBbemerkungen = Value
		End Set
	End Property
	
	
	Public Property ERBmandant() As String
		Get
			ERBmandant = mERBmandant
		End Get
		Set(ByVal Value As String)
			mERBmandant = Value
		End Set
	End Property
	
	
	Public Property ERBsube() As String
		Get
			ERBsube = mERBsube
		End Get
		Set(ByVal Value As String)
			mERBsube = Value
		End Set
	End Property
	
	
	Public Property ERBstatus() As String
		Get
			ERBstatus = mERBstatus
		End Get
		Set(ByVal Value As String)
			mERBstatus = Value
		End Set
	End Property
	
	
	Public Property ERBimport() As String
		Get
			ERBimport = mERBimport
		End Get
		Set(ByVal Value As String)
			mERBimport = Value
		End Set
	End Property
	
	
	Public Property ERBfile() As String
		Get
			ERBfile = mERBfile
		End Get
		Set(ByVal Value As String)
			mERBfile = Value
		End Set
	End Property
	
	
	Public Property ERBstoreid() As Long
		Get
			ERBstoreid = mERBstoreid
		End Get
		Set(ByVal Value As Long)
			mERBstoreid = Value
		End Set
	End Property
	
	
	Public Property ERBaeda() As Date
		Get
			ERBaeda = mERBaeda
		End Get
		Set(ByVal Value As Date)
			mERBaeda = Value
		End Set
	End Property
	
	
	Public Property ERBaeuser() As String
		Get
			ERBaeuser = mERBaeuser
		End Get
		Set(ByVal Value As String)
			mERBaeuser = Value
		End Set
	End Property
	
	
	Public Property ERBerda() As Date
		Get
			ERBerda = mERBerda
		End Get
		Set(ByVal Value As Date)
			mERBerda = Value
		End Set
	End Property
	
	
	Public Property ERBeruser() As String
		Get
			ERBeruser = mERBeruser
		End Get
		Set(ByVal Value As String)
			mERBeruser = Value
		End Set
	End Property
	
	
    ''' <summary>
    ''' Set only by Read_ER_BUCH from the ER join; Insert and Update never save it.
    ''' </summary>
    Public Property _ERerechnungsnr() As String
        Get
            _ERerechnungsnr = m_ERerechnungsnr
        End Get
        Set(ByVal Value As String)
            m_ERerechnungsnr = Value
        End Set
    End Property


    ''' <summary>
    ''' Filled through CheckDBNull with the currency type when read; stays 0 for objects from the
    ''' barcode reads.
    ''' </summary>
    Public Property _ERzahlbetrag() As Decimal
        Get
            _ERzahlbetrag = m_ERzahlbetrag
        End Get
        Set(ByVal Value As Decimal)
            m_ERzahlbetrag = Value
        End Set
    End Property

    ''' <summary>
    ''' Not filled by any read here; whatever a caller stores stays in memory only.
    ''' </summary>
    Public Property _ERgeprueft() As String
        Get
            _ERgeprueft = m_ERgeprueft
        End Get
        Set(ByVal Value As String)
            m_ERgeprueft = Value
        End Set
    End Property

    Public Property _ERfbuser() As String
        Get
            _ERfbuser = m_ERfbuser
        End Get
        Set(ByVal Value As String)
            m_ERfbuser = Value
        End Set
    End Property

    Public Property _ERfbuser2() As String
        Get
            _ERfbuser2 = m_ERfbuser2
        End Get
        Set(ByVal Value As String)
            m_ERfbuser2 = Value
        End Set
    End Property

    Public Property _ERfbdatum() As Date
        Get
            _ERfbdatum = m_ERfbdatum
        End Get
        Set(ByVal Value As Date)
            m_ERfbdatum = Value
        End Set
    End Property

    Public Property _ERfbdatum2() As Date
        Get
            _ERfbdatum2 = m_ERfbdatum2
        End Get
        Set(ByVal Value As Date)
            m_ERfbdatum2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Project number held for callers; no method in this class loads or saves the project
    ''' properties.
    ''' </summary>
    Public Property _PJprojektnr() As Long
        Get
            _PJprojektnr = m_PJprojektnr
        End Get
        Set(ByVal Value As Long)
            m_PJprojektnr = Value
        End Set
    End Property

    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Public Property _PJmandant() As String
        Get
            _PJmandant = m_PJmandant
        End Get
        Set(ByVal Value As String)
            m_PJmandant = Value
        End Set
    End Property

    ''' <summary>
    ''' Last of the project properties, also kept only in memory.
    ''' </summary>
    Public Property _PJprojektart() As String
        Get
            _PJprojektart = m_PJprojektart
        End Get
        Set(ByVal Value As String)
            m_PJprojektart = Value
        End Set
    End Property

End Class
