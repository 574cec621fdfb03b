Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GCON
Public Class AD_LB
	
	''' <summary>
	''' Each m field backs the public property of the same name without the m prefix, and nALBgesamt
	''' backs ALBgesamt.
	''' </summary>
	Private mALBadnr As Long
	Private mALBjahr As String
	Private mALBuser As String
	Private mALBdatum As Date
	''' <summary>
	''' Scratch text shared by Delete_AD_LB, Update_AD_LB and Read_AD_LB: the key date formatted
	''' with ToShortDateString in the current culture and wrapped in single quotes, overwritten by
	''' each of those methods before use.
	''' </summary>
	Private xDate As String
	Private mALBpreis As Long
	Private mALBtermin As Long
	Private mALBqualität As Long
	Private mALBumwelt As Long
	Private mALBsicherheit As Long
	Private mALBreklamation As Long
	Private mALBrechnung As Long
	Private nALBgesamt As Long
	
	''' <summary>
	''' Like the other data methods, this acts on the passed record rather than on this instance, so
	''' any AD_LB can be used to call it. Rows are matched by ALBadnr together with ALBdatum, and
	''' the result is False when syFunktionen.OleCommand reports failure or an error is raised.
	''' </summary>
	Public Function Delete_AD_LB(ByVal mAD_LB As AD_LB) As Boolean
		
		On Error GoTo Err_Delete_AD_LB
		
		Dim gRecSet As OleDb.OleDbCommand
		Dim gSQLString As String
		
		xDate = "'" & mAD_LB.ALBdatum.ToShortDateString & "'"
		gSQLString = "DELETE FROM AD_LB WHERE ALBadnr = " & CStr(mAD_LB.ALBadnr) & " AND ALBdatum = " & xDate
		gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)
		If Not syFunktionen.OleCommand(gRecSet, "AD_LB") Then
			Delete_AD_LB = False
		Else
			Delete_AD_LB = True
		End If
		
		Exit Function
		
		Err_Delete_AD_LB: 
		
		MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_AD_LB")
		Delete_AD_LB = False
		
	End Function
	
	Public Function Update_AD_LB(ByVal mAD_LB As AD_LB) As Boolean
		
		On Error GoTo Err_Update_AD_LB
		
		Dim gRecSet As OleDb.OleDbCommand
		Dim gSQLString As String
		Dim oAD_LB As New AD_LB
		
		' Replace_Az changes the passed object itself, so the caller's ALBjahr and ALBuser keep
		' the replaced quotes after this call.
		Replace_Az(mAD_LB)
		
		xDate = "'" & mAD_LB.ALBdatum.ToShortDateString & "'"
		
		' The two ? markers are OleDb positional parameters, bound in the order they are added
		' below (ALBjahr, then ALBuser), so the AddWithValue order must match; every other value
		' is concatenated between gAZ. The WHERE uses the same ALBadnr and ALBdatum that the SET
		' writes, so this rewrites the row already holding that key and cannot move a record to a
		' new key. In the SET, ALBdatum goes through CStr, which keeps any time part, while the
		' match uses only the short date.
		gSQLString = "UPDATE AD_LB set ALBadnr = " & gAZ & CStr(mAD_LB.ALBadnr) & gAZ & ", ALBjahr = ?, ALBuser = ?, ALBdatum = " & gAZ & CStr(mAD_LB.ALBdatum) & gAZ & ", ALBpreis = " & gAZ & CStr(mAD_LB.ALBpreis) & gAZ & ", ALBtermin = " & gAZ & CStr(mAD_LB.ALBtermin) & gAZ & ", ALBqualität = " & gAZ & CStr(mAD_LB.ALBqualität) & gAZ & ", ALBumwelt = " & gAZ & CStr(mAD_LB.ALBumwelt) & gAZ & ", ALBsicherheit = " & gAZ & CStr(mAD_LB.ALBsicherheit) & gAZ & ", ALBreklamation = " & gAZ & CStr(mAD_LB.ALBreklamation) & gAZ & ", ALBrechnung = " & gAZ & CStr(mAD_LB.ALBrechnung) & gAZ & ", ALBgesamt = " & gAZ & CStr(mAD_LB.ALBgesamt) & gAZ & " WHERE ALBadnr = " & CStr(mAD_LB.ALBadnr) & " AND ALBdatum = " & xDate
		gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)
		' If(x, "") sends an empty string when the property is Nothing, so each parameter always
		' carries a value.
		gRecSet.Parameters.AddWithValue("@ALBjahr", If(mAD_LB.ALBjahr, ""))
		gRecSet.Parameters.AddWithValue("@ALBuser", If(mAD_LB.ALBuser, ""))
		
		If Not syFunktionen.OleCommand(gRecSet, "AD_LB") Then
			Update_AD_LB = False
		Else
			Update_AD_LB = True
		End If
		
		Exit Function
		
		Err_Update_AD_LB: 
		
		MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AD_LB")
		Update_AD_LB = False
		
	End Function
	
	Public Function Insert_AD_LB(ByVal mAD_LB As AD_LB) As Boolean
		
		On Error GoTo Err_Insert_AD_LB
		
		Dim gRecSet As OleDb.OleDbCommand
		Dim gSQLString As String
		
		' Applies the same quote replacement as Update_AD_LB before the values are bound.
		Replace_Az(mAD_LB)
		
		' The column list and the VALUES list are in the same order, and the two ? positions take
		' ALBjahr and ALBuser from the parameters added next.
		gSQLString = "INSERT INTO AD_LB (ALBadnr, ALBjahr, ALBuser, ALBdatum, ALBpreis, ALBtermin, ALBqualität, ALBumwelt, ALBsicherheit, ALBreklamation, ALBrechnung, ALBgesamt) VALUES (" & gAZ & CStr(mAD_LB.ALBadnr) & gAZ & ", ?, ?, " & gAZ & CStr(mAD_LB.ALBdatum) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBpreis) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBtermin) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBqualität) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBumwelt) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBsicherheit) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBreklamation) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBrechnung) & gAZ & ", " & gAZ & CStr(mAD_LB.ALBgesamt) & gAZ & ")"
		gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)
		gRecSet.Parameters.AddWithValue("@ALBjahr", If(mAD_LB.ALBjahr, ""))
		gRecSet.Parameters.AddWithValue("@ALBuser", If(mAD_LB.ALBuser, ""))
		
		If Not syFunktionen.OleCommand(gRecSet, "AD_LB") Then
			Insert_AD_LB = False
		Else
			Insert_AD_LB = True
		End If
		
		Exit Function
		
		Err_Insert_AD_LB: 
		
		' A duplicate key is detected from the error text via syFunktionen.DupKeyError and gets
		' its own message. Every error path returns False, as does a False from
		' syFunktionen.OleCommand, which shows no message in this method.
		If syFunktionen.DupKeyError(Err.Description) Then
			MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert AD_LB")
			Insert_AD_LB = False
		Else
			MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert AD_LB")
			Insert_AD_LB = False
		End If
		
	End Function
	
	Public Function Read_AD_LB(ByVal nALBadnr As Long, ByVal nALBdatum As Date) As AD_LB
		
		On Error GoTo Err_Read_AD_LB
		
		Dim gRecSet As OleDb.OleDbCommand
		Dim gRecReader As OleDb.OleDbDataReader
		Dim gSQLString As String
		
		Dim objAD_LB As New AD_LB
		
		xDate = "'" & nALBdatum.ToShortDateString & "'"
		
		gSQLString = "SELECT * FROM AD_LB WHERE ALBadnr = " & CStr(nALBadnr) & " AND ALBdatum = " & xDate
		gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)
		
		gRecReader = gRecSet.ExecuteReader
		
		' Only the first matching row is read; HasRows then decides between filling objAD_LB and
		' returning Nothing when no record has that ALBadnr and date.
		gRecReader.Read()
		
		If gRecReader.HasRows Then
			objAD_LB.ALBadnr = syFunktionen.CheckDBNull(gRecReader.Item("ALBadnr"), enumObjectType.IntType)
			objAD_LB.ALBjahr = syFunktionen.CheckDBNull(gRecReader.Item("ALBjahr"), enumObjectType.StrType)
			objAD_LB.ALBuser = syFunktionen.CheckDBNull(gRecReader.Item("ALBuser"), enumObjectType.StrType)
			objAD_LB.ALBdatum = syFunktionen.CheckDBNull(gRecReader.Item("ALBdatum"), enumObjectType.DatType)
			objAD_LB.ALBpreis = syFunktionen.CheckDBNull(gRecReader.Item("ALBpreis"), enumObjectType.IntType)
			objAD_LB.ALBtermin = syFunktionen.CheckDBNull(gRecReader.Item("ALBtermin"), enumObjectType.IntType)
			objAD_LB.ALBqualität = syFunktionen.CheckDBNull(gRecReader.Item("ALBqualität"), enumObjectType.IntType)
			objAD_LB.ALBumwelt = syFunktionen.CheckDBNull(gRecReader.Item("ALBumwelt"), enumObjectType.IntType)
			objAD_LB.ALBsicherheit = syFunktionen.CheckDBNull(gRecReader.Item("ALBsicherheit"), enumObjectType.IntType)
			objAD_LB.ALBreklamation = syFunktionen.CheckDBNull(gRecReader.Item("ALBreklamation"), enumObjectType.IntType)
			objAD_LB.ALBrechnung = syFunktionen.CheckDBNull(gRecReader.Item("ALBrechnung"), enumObjectType.IntType)
			objAD_LB.ALBgesamt = syFunktionen.CheckDBNull(gRecReader.Item("ALBgesamt"), enumObjectType.IntType)
		Else
			objAD_LB = Nothing
		End If
		
		gRecReader.Close()
		
		Read_AD_LB = objAD_LB
		
		Exit Function
		
		Err_Read_AD_LB: 
		
		MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_AD_LB")
		Read_AD_LB = Nothing
		
	End Function
	
	''' <summary>
	''' The parameter is untyped, so under Option Strict Off the property access is late bound. Each
	''' double quote in ALBjahr and ALBuser becomes a single quote, so A"B turns into A'B, and the
	''' same object is returned.
	''' </summary>
	Private Function Replace_Az(ByVal mAD_LB) As AD_LB
		mAD_LB.ALBjahr = Replace(mAD_LB.ALBjahr, Chr(34), "'")
		mAD_LB.ALBuser = Replace(mAD_LB.ALBuser, Chr(34), "'")
		Replace_Az = mAD_LB
	End Function
	
	Public Property ALBadnr() As Long
		Get
			ALBadnr = mALBadnr
		End Get
		Set(ByVal Value As Long)
			mALBadnr = Value
		End Set
	End Property
	
	Public Property ALBjahr() As String
		Get
			ALBjahr = mALBjahr
		End Get
		Set(ByVal Value As String)
			mALBjahr = Value
		End Set
	End Property
	
	Public Property ALBuser() As String
		Get
			ALBuser = mALBuser
		End Get
		Set(ByVal Value As String)
			mALBuser = Value
		End Set
	End Property
	
	Public Property ALBdatum() As Date
		Get
			ALBdatum = mALBdatum
		End Get
		Set(ByVal Value As Date)
			mALBdatum = Value
		End Set
	End Property
	
	Public Property ALBpreis() As Long
		Get
			ALBpreis = mALBpreis
		End Get
		Set(ByVal Value As Long)
			mALBpreis = Value
		End Set
	End Property
	
	Public Property ALBtermin() As Long
		Get
			ALBtermin = mALBtermin
		End Get
		Set(ByVal Value As Long)
			mALBtermin = Value
		End Set
	End Property
	
	Public Property ALBqualität() As Long
		Get
			ALBqualität = mALBqualität
		End Get
		Set(ByVal Value As Long)
			mALBqualität = Value
		End Set
	End Property
	
	Public Property ALBumwelt() As Long
		Get
			ALBumwelt = mALBumwelt
		End Get
		Set(ByVal Value As Long)
			mALBumwelt = Value
		End Set
	End Property
	
	Public Property ALBsicherheit() As Long
		Get
			ALBsicherheit = mALBsicherheit
		End Get
		Set(ByVal Value As Long)
			mALBsicherheit = Value
		End Set
	End Property
	
	Public Property ALBreklamation() As Long
		Get
			ALBreklamation = mALBreklamation
		End Get
		Set(ByVal Value As Long)
			mALBreklamation = Value
		End Set
	End Property
	
	Public Property ALBrechnung() As Long
		Get
			ALBrechnung = mALBrechnung
		End Get
		Set(ByVal Value As Long)
			mALBrechnung = Value
		End Set
	End Property
	
	Public Property ALBgesamt() As Long
		Get
			ALBgesamt = nALBgesamt
		End Get
		Set(ByVal Value As Long)
			nALBgesamt = Value
		End Set
	End Property
End Class
