' Maps one row of table GFALL_AKT, keyed by GFAgfnummer together with GFApos, onto private fields
' exposed as properties, and reads, inserts, updates and deletes that row over the shared OLE DB
' connection GCON.syKonstanten.gCnn. Callers hand instances in as Object, so member access is late
' bound and depends on Option Strict Off. Update first re-reads the stored row and lets CheckAEDA
' compare change stamps before writing. Insert and update both normalize GFAloek and strip double
' quotes through Replace_Az. Delete reads the row's store id first and removes the linked SYSTORE
' record after the row itself is gone. Failures surface as message boxes, and the function then
' returns False or Nothing instead of raising.
Option Strict Off
Option Explicit On
Public Class GFALL_AKT

	Dim mGFAgfnummer As Long
	Dim mGFApos As Long
	Dim mGFAkvnummer As Long
	Dim mGFAwvnummer As Long
	Dim mGFAbezeichnung As String
	Dim mGFAart As String
	Dim mGFAvorlage As String
	Dim mGFAstoreid As Long
	Dim mGFApgm As String
	''' <summary>
	''' Held as Boolean but exposed through the Integer property GFAjournal, so the database value
	''' and the property value differ in type.
	''' </summary>
	Dim mGFAjournal As Boolean
	Dim mGFAloek As String
	Dim mGFAaeda As Date
	Dim mGFAaeuser As String
	Dim mGFAerda As Date
	Dim mGFAeruser As String
	
	''' <summary>
	''' Returns True only when the row delete succeeded; on any error a message box is shown and the
	''' default False is returned.
	''' </summary>
	Public Function Delete_GFALL_AKT(ByVal mGFALL_AKT As Object) As Boolean
		Dim sSQL As String
		Dim cmd As OleDb.OleDbCommand
		Dim row As OleDb.OleDbDataReader
		Dim nStoreID As Long
		
		On Error GoTo ErrorHandler
		
		' The store id must be read before the DELETE runs, because it comes from the row being
		' removed; if no row matches, nStoreID stays 0 and no SYSTORE record is touched.
		sSQL = "SELECT * FROM GFALL_AKT" & " WHERE GFAgfnummer = ? AND GFApos = ?"
		cmd = New OleDb.OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAgfnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApos)
		row = cmd.ExecuteReader()
		
		' Only the first matching row is read; the key pair is expected to select at most one.
		row.Read()
		If row.HasRows = True Then
			nStoreID = GCON.syFunktionen.CheckDBNull(row.Item("GFAstoreid"), GCON.syKonstanten.enumObjectType.Lonum)
		End If
		
		' Closing the reader frees the shared connection for the DELETE command built next.
		row.Close()
		
		sSQL = "DELETE FROM GFALL_AKT" & " WHERE GFAgfnummer = ? AND GFApos = ?"
		cmd = New OleDb.OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAgfnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApos)
		
		' When OleCommand reports failure the function leaves with False and the linked store
		' record is left in place.
		If GCON.syFunktionen.OleCommand(cmd, "GFALL_AKT") = False Then
			Exit Function
		End If
		
		' Runs only after the row delete succeeded, so a failed delete never removes the store
		' record.
		If nStoreID > 0 Then
			Dim mystore As SYSTORE
			mystore = New SYSTORE
			mystore = mystore.Read_SYSTORE(nStoreID)
			mystore.Delete_SYSTORE(mystore)
		End If
		
		Delete_GFALL_AKT = True
		
		Exit Function
		
		
ErrorHandler: 
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GFALL_AKT")
		
	End Function
	
	''' <summary>
	''' Performs an optimistic concurrency check: the stored row is read again and its GFAaeda is
	''' compared with the caller's GFAaeda by CheckAEDA; if that returns False nothing is written
	''' and False is returned.
	''' </summary>
	Public Function Update_GFALL_AKT(ByVal mGFALL_AKT As Object) As Boolean
		Dim sSQL As String
		Dim cmd As OleDb.OleDbCommand
		
		Dim tmpGFALL_AKT As GFALL_AKT
		tmpGFALL_AKT = New GFALL_AKT
		
		On Error GoTo ErrorHandler
		
		tmpGFALL_AKT = tmpGFALL_AKT.Read_GFALL_AKT(mGFALL_AKT.GFAgfnummer, mGFALL_AKT.GFApos)
		
		' Reading a private field of another instance is allowed inside the same class. If the row
		' no longer exists, Read_GFALL_AKT returns Nothing, this access raises an error, and the
		' handler shows it and returns False.
		If GCON.syFunktionen.CheckAEDA(tmpGFALL_AKT.mGFAaeda, mGFALL_AKT.GFAaeda) = False Then
			Exit Function
		End If
		
		' Any value other than "*" becomes a single space, e.g. "" or "x" both become " ".
		If mGFALL_AKT.GFAloek <> "*" Then
			mGFALL_AKT.GFAloek = " "
		End If
		
		' Replace_Az changes the passed object itself, so the caller's instance keeps the replaced
		' quotes; the return value is not needed here.
		Me.Replace_Az(mGFALL_AKT)
		
		' OLE DB binds "?" parameters by position, so the Add calls below must follow this column
		' order exactly, with the last two filling the WHERE clause. The key columns are set to
		' the same values used in WHERE, so this method never changes a key.
		sSQL = "UPDATE GFALL_AKT" & " set " & "GFAgfnummer = ?, " & "GFApos = ?, " & "GFAkvnummer = ?, " & "GFAwvnummer = ?, " & "GFAbezeichnung = ?, " & "GFAart = ?, " & "GFAvorlage = ?, " & "GFAstoreid = ?, " & "GFApgm = ?, " & "GFAjournal = ?, " & "GFAloek = ?, " & "GFAaeda = ?, " & "GFAaeuser = ?, " & "GFAerda = ?, " & "GFAeruser = ? " & " WHERE GFAgfnummer = ? AND GFApos = ?"
		cmd = New OleDb.OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAgfnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApos)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAkvnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAwvnummer)
		' Appending "" turns an unset (Nothing) string into an empty string, so every text column
		' receives a value.
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAbezeichnung & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAart & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAvorlage & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAstoreid)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApgm & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAjournal)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAloek & "")
		' The change stamp and change user are always set here to the current time and the
		' logged-on user, ignoring the caller's GFAaeda and GFAaeuser; the creation stamp and
		' creation user are written back from the caller.
		cmd.Parameters.Add("?", OleDb.OleDbType.Date).Value = Now
		cmd.Parameters.AddWithValue("?", GCON.syKonstanten.gWinUser & "")
		cmd.Parameters.Add("?", OleDb.OleDbType.Date).Value = mGFALL_AKT.GFAerda
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAeruser & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAgfnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApos)
		
		If GCON.syFunktionen.OleCommand(cmd, "GFALL_AKT") = False Then
			Exit Function
		End If
		
		Update_GFALL_AKT = True
		
		Exit Function
		
ErrorHandler: 
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_AKT")
		
	End Function
	
	''' <summary>
	''' Unlike update there is no concurrency check; both creation and change stamps are set to Now
	''' and gWinUser, and the caller's stamp values are ignored.
	''' </summary>
	Public Function Insert_GFALL_AKT(ByVal mGFALL_AKT As Object) As Boolean
		Dim sSQL As String
		Dim cmd As OleDb.OleDbCommand
		
		On Error GoTo ErrorHandler
		
		If mGFALL_AKT.GFAloek <> "*" Then
			mGFALL_AKT.GFAloek = " "
		End If
		
		Me.Replace_Az(mGFALL_AKT)
		
		sSQL = "INSERT INTO GFALL_AKT (" & "GFAgfnummer, GFApos, GFAkvnummer, GFAwvnummer, GFAbezeichnung, GFAart, GFAvorlage, GFAstoreid, GFApgm, GFAjournal, GFAloek, GFAaeda, GFAaeuser, GFAerda, GFAeruser" & ") VALUES (" & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?" & ")"
		cmd = New OleDb.OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAgfnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApos)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAkvnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAwvnummer)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAbezeichnung & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAart & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAvorlage & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAstoreid)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFApgm & "")
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAjournal)
		cmd.Parameters.AddWithValue("?", mGFALL_AKT.GFAloek & "")
		cmd.Parameters.Add("?", OleDb.OleDbType.Date).Value = Now
		cmd.Parameters.AddWithValue("?", GCON.syKonstanten.gWinUser & "")
		cmd.Parameters.Add("?", OleDb.OleDbType.Date).Value = Now
		cmd.Parameters.AddWithValue("?", GCON.syKonstanten.gWinUser & "")
		
		If GCON.syFunktionen.OleCommand(cmd, "GFALL_AKT") = False Then
			Exit Function
		End If
		
		Insert_GFALL_AKT = True
		
		Exit Function
		
ErrorHandler: 
		' A duplicate key is recognised from the error text by DupKeyError and gets its own
		' message; every error path returns False.
		If GCON.syFunktionen.DupKeyError(Err.Description) = True Then
			MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GFALL_AKT")
		Else
			MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GFALL_AKT")
		End If
	End Function
	
	''' <summary>
	''' Returns a new filled instance, or Nothing when no row matches; on an error the message box
	''' is shown and Nothing is returned as well.
	''' </summary>
	Public Function Read_GFALL_AKT(ByVal nGFAgfnummer As Long, ByVal nGFAPos As Long) As GFALL_AKT
		Dim cmd As OleDb.OleDbCommand
		Dim row As OleDb.OleDbDataReader
		Dim sSelect As String
		Dim mGFALL_AKT As GFALL_AKT
		mGFALL_AKT = New GFALL_AKT
		
		On Error GoTo ErrorHandler
		
		' The key values are concatenated straight into the SQL; being Long they need no quotes,
		' e.g. 12 and 3 give "WHERE GFAgfnummer = 12 AND GFApos = 3".
		sSelect = "SELECT * FROM GFALL_AKT" & " WHERE GFAgfnummer = " & nGFAgfnummer & " AND GFApos = " & nGFAPos
		cmd = New OleDb.OleDbCommand(sSelect, GCON.syKonstanten.gCnn)
		row = cmd.ExecuteReader()
		
		row.Read()
		If row.HasRows = True Then
			
			' Each column goes through CheckDBNull with the type matching its property, so
			' database nulls arrive as values of that type instead of DBNull.
			mGFALL_AKT.GFAgfnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAgfnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFApos = GCON.syFunktionen.CheckDBNull(row.Item("GFApos"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAkvnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAkvnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAwvnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAwvnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAbezeichnung = GCON.syFunktionen.CheckDBNull(row.Item("GFAbezeichnung"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAart = GCON.syFunktionen.CheckDBNull(row.Item("GFAart"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAvorlage = GCON.syFunktionen.CheckDBNull(row.Item("GFAvorlage"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAstoreid = GCON.syFunktionen.CheckDBNull(row.Item("GFAstoreid"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFApgm = GCON.syFunktionen.CheckDBNull(row.Item("GFApgm"), GCON.syKonstanten.enumObjectType.LoString)
			' The value is assigned through the Integer property GFAjournal, whose setter converts
			' it back to Boolean.
			mGFALL_AKT.GFAjournal = GCON.syFunktionen.CheckDBNull(row.Item("GFAjournal"), GCON.syKonstanten.enumObjectType.LoBoolean)
			mGFALL_AKT.GFAloek = GCON.syFunktionen.CheckDBNull(row.Item("GFAloek"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAaeda = GCON.syFunktionen.CheckDBNull(row.Item("GFAaeda"), GCON.syKonstanten.enumObjectType.LoDate)
			mGFALL_AKT.GFAaeuser = GCON.syFunktionen.CheckDBNull(row.Item("GFAaeuser"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAerda = GCON.syFunktionen.CheckDBNull(row.Item("GFAerda"), GCON.syKonstanten.enumObjectType.LoDate)
			mGFALL_AKT.GFAeruser = GCON.syFunktionen.CheckDBNull(row.Item("GFAeruser"), GCON.syKonstanten.enumObjectType.LoString)
		Else
			mGFALL_AKT = Nothing
		End If
		
		row.Close()
		
		Read_GFALL_AKT = mGFALL_AKT
		
		Exit Function
		
ErrorHandler: 
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GFALL_AKT")
	End Function
	
	''' <summary>
	''' Looks the row up by its store id instead of its key; if several rows share the id, only the
	''' first one the database returns is used. Returns Nothing when none matches.
	''' </summary>
	Public Function Read_GFALL_AKT_syStore(ByVal nGFAstoreid As Long) As GFALL_AKT
		Dim cmd As OleDb.OleDbCommand
		Dim row As OleDb.OleDbDataReader
		Dim sSelect As String
		Dim mGFALL_AKT As GFALL_AKT
		mGFALL_AKT = New GFALL_AKT
		
		On Error GoTo ErrorHandler
		
		sSelect = "SELECT * FROM GFALL_AKT" & " WHERE GFAstoreid = " & nGFAstoreid
		cmd = New OleDb.OleDbCommand(sSelect, GCON.syKonstanten.gCnn)
		row = cmd.ExecuteReader()
		
		row.Read()
		If row.HasRows = True Then
			
			mGFALL_AKT.GFAgfnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAgfnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFApos = GCON.syFunktionen.CheckDBNull(row.Item("GFApos"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAkvnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAkvnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAwvnummer = GCON.syFunktionen.CheckDBNull(row.Item("GFAwvnummer"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFAbezeichnung = GCON.syFunktionen.CheckDBNull(row.Item("GFAbezeichnung"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAart = GCON.syFunktionen.CheckDBNull(row.Item("GFAart"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAvorlage = GCON.syFunktionen.CheckDBNull(row.Item("GFAvorlage"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAstoreid = GCON.syFunktionen.CheckDBNull(row.Item("GFAstoreid"), GCON.syKonstanten.enumObjectType.Lonum)
			mGFALL_AKT.GFApgm = GCON.syFunktionen.CheckDBNull(row.Item("GFApgm"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAjournal = GCON.syFunktionen.CheckDBNull(row.Item("GFAjournal"), GCON.syKonstanten.enumObjectType.LoBoolean)
			mGFALL_AKT.GFAloek = GCON.syFunktionen.CheckDBNull(row.Item("GFAloek"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAaeda = GCON.syFunktionen.CheckDBNull(row.Item("GFAaeda"), GCON.syKonstanten.enumObjectType.LoDate)
			mGFALL_AKT.GFAaeuser = GCON.syFunktionen.CheckDBNull(row.Item("GFAaeuser"), GCON.syKonstanten.enumObjectType.LoString)
			mGFALL_AKT.GFAerda = GCON.syFunktionen.CheckDBNull(row.Item("GFAerda"), GCON.syKonstanten.enumObjectType.LoDate)
			mGFALL_AKT.GFAeruser = GCON.syFunktionen.CheckDBNull(row.Item("GFAeruser"), GCON.syKonstanten.enumObjectType.LoString)
		Else
			mGFALL_AKT = Nothing
		End If
		
		row.Close()
		
		Read_GFALL_AKT_syStore = mGFALL_AKT
		
		Exit Function
		
ErrorHandler: 
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GFALL_AKT")
	End Function
	
	''' <summary>
	''' Replaces every double quote with a single quote in the seven text properties, e.g. abc"def
	''' becomes abc'def; numeric and date properties are left alone. Works on the passed object
	''' itself and also returns it.
	''' </summary>
	Private Function Replace_Az(ByVal mGFALL_AKT As Object) As GFALL_AKT
		mGFALL_AKT.GFAbezeichnung = Replace(mGFALL_AKT.GFAbezeichnung, """", "'")
		mGFALL_AKT.GFAart = Replace(mGFALL_AKT.GFAart, """", "'")
		mGFALL_AKT.GFAvorlage = Replace(mGFALL_AKT.GFAvorlage, """", "'")
		mGFALL_AKT.GFApgm = Replace(mGFALL_AKT.GFApgm, """", "'")
		mGFALL_AKT.GFAloek = Replace(mGFALL_AKT.GFAloek, """", "'")
		mGFALL_AKT.GFAaeuser = Replace(mGFALL_AKT.GFAaeuser, """", "'")
		mGFALL_AKT.GFAeruser = Replace(mGFALL_AKT.GFAeruser, """", "'")
		
		Replace_Az = mGFALL_AKT
	End Function
	
	Public Property GFAgfnummer() As Long
		Get
			GFAgfnummer = mGFAgfnummer
		End Get
		Set(ByVal Value As Long)
			mGFAgfnummer = Value
		End Set
	End Property
	
	Public Property GFApos() As Long
		Get
			GFApos = mGFApos
		End Get
		Set(ByVal Value As Long)
			mGFApos = Value
		End Set
	End Property
	
	Public Property GFAkvnummer() As Long
		Get
			GFAkvnummer = mGFAkvnummer
		End Get
		Set(ByVal Value As Long)
			mGFAkvnummer = Value
		End Set
	End Property
	
	Public Property GFAwvnummer() As Long
		Get
			GFAwvnummer = mGFAwvnummer
		End Get
		Set(ByVal Value As Long)
			mGFAwvnummer = Value
		End Set
	End Property
	
	Public Property GFAbezeichnung() As String
		Get
			GFAbezeichnung = mGFAbezeichnung
		End Get
		Set(ByVal Value As String)
			mGFAbezeichnung = Value
		End Set
	End Property
	
	Public Property GFAart() As String
		Get
			GFAart = mGFAart
		End Get
		Set(ByVal Value As String)
			mGFAart = Value
		End Set
	End Property
	
	Public Property GFAvorlage() As String
		Get
			GFAvorlage = mGFAvorlage
		End Get
		Set(ByVal Value As String)
			mGFAvorlage = Value
		End Set
	End Property
	
	Public Property GFAstoreid() As Long
		Get
			GFAstoreid = mGFAstoreid
		End Get
		Set(ByVal Value As Long)
			mGFAstoreid = Value
		End Set
	End Property
	
	Public Property GFApgm() As String
		Get
			GFApgm = mGFApgm
		End Get
		Set(ByVal Value As String)
			mGFApgm = Value
		End Set
	End Property
	
	''' <summary>
	''' The getter yields CInt of the Boolean, so True reads as -1 and False as 0; the setter maps 0
	''' to False and any other value, e.g. 1 or -1, to True.
	''' </summary>
	Public Property GFAjournal() As Integer
		Get
			GFAjournal = CInt(mGFAjournal)
		End Get
		Set(ByVal Value As Integer)
			mGFAjournal = CBool(Value)
		End Set
	End Property
	
	Public Property GFAloek() As String
		Get
			GFAloek = mGFAloek
		End Get
		Set(ByVal Value As String)
			mGFAloek = Value
		End Set
	End Property
	
	Public Property GFAaeda() As Date
		Get
			GFAaeda = mGFAaeda
		End Get
		Set(ByVal Value As Date)
			mGFAaeda = Value
		End Set
	End Property
	
	Public Property GFAaeuser() As String
		Get
			GFAaeuser = mGFAaeuser
		End Get
		Set(ByVal Value As String)
			mGFAaeuser = Value
		End Set
	End Property
	
	Public Property GFAerda() As Date
		Get
			GFAerda = mGFAerda
		End Get
		Set(ByVal Value As Date)
			mGFAerda = Value
		End Set
	End Property
	
	Public Property GFAeruser() As String
		Get
			GFAeruser = mGFAeruser
		End Get
		Set(ByVal Value As String)
			mGFAeruser = Value
		End Set
	End Property
End Class
