Option Strict Off
Option Explicit On

''' <summary>
''' Holds one row of table ZAHLUNG and also reads, inserts, updates and deletes such rows. The write
''' methods act on the record passed as a parameter rather than on the instance they are called on.
''' </summary>
Public Class ZAHLUNG
	
	''' <summary>
	''' Primary key of the row; every SELECT, UPDATE and DELETE in this class locates the row by
	''' this number.
	''' </summary>
	Private mZLGzahlungsnr As Long
	Private mZLGarechnungsnr As Long
	Private mZLGvertragsnr As Long
	Private mZLGprojektnr As Long
	Private mZLGadnr As Long
	Private mZLGadnr2 As Long
	Private mZLGdatum As Date
	Private mZLGtext As String
	Private mZLGbetrag As Decimal
	Private mZLGart As String
	''' <summary>
	''' Deletion marker; the insert and update paths store either "*" or a single space here.
	''' </summary>
	Private mZLGloek As String
	''' <summary>
	''' Change timestamp and user, set to Now and gWinUser on every insert and update; ZLGerda and
	''' ZLGeruser hold the creation counterparts.
	''' </summary>
	Private mZLGaeda As Date
	Private mZLGaeuser As String
	Private mZLGerda As Date
	Private mZLGeruser As String
	
	''' <summary>
	''' Deletes the row with the given payment number, then detaches the KONTOAZ entries that
	''' pointed at it. It returns False if either statement fails; if only the second one fails, the
	''' ZAHLUNG row has already been deleted.
	''' </summary>
	Public Function Delete_ZAHLUNG(ByVal mZAHLUNG As ZAHLUNG) As Boolean
		On Error GoTo Err_Delete
		
		Dim gSQLstring As String
		
		gSQLstring = "DELETE FROM ZAHLUNG WHERE ZLGzahlungsnr = " & mZAHLUNG.ZLGzahlungsnr
		Dim mCmd As New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		' OleCommand's Boolean result decides whether to go on; returning here leaves KONTOAZ
		' untouched.
		If GCON.syFunktionen.OleCommand(mCmd, "ZAHLUNG") = False Then Return False
		
		'Update Kontoaz
		gSQLstring = "UPDATE KONTOAZ SET KTAarechnungsnr=0, KTAzahlungsnr=0 WHERE KTAzahlungsnr = " & mZAHLUNG.ZLGzahlungsnr
		' Resets both the invoice link and the payment link to 0 on each KONTOAZ row that
		' referenced the deleted payment. For example, deleting payment 512 sets KTAarechnungsnr
		' and KTAzahlungsnr to 0 on every row whose KTAzahlungsnr was 512.
		mCmd = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		If GCON.syFunktionen.OleCommand(mCmd, "KONTOAZ") = False Then Return False
		
		Return True
' The label sits after Return True, so only runtime errors reach this message box.
Err_Delete: MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ZAHLUNG")
		Return False
	End Function
	
	''' <summary>
	''' Writes every field of the given record back to its row. It first rereads the stored row and
	''' lets CheckAEDA compare the stored ZLGaeda with the caller's copy; if CheckAEDA returns
	''' False, the method stops without writing anything.
	''' </summary>
	Public Function Update_ZAHLUNG(ByVal mZAHLUNG As ZAHLUNG) As Boolean
		Dim gSQLstring As String
		Dim mobjZAHLUNG As New ZAHLUNG
		
		On Error GoTo ERR_Read
		' If no row has this number, Read_ZAHLUNG returns Nothing, and the field access on the
		' next line raises an error that is handled at ERR_Read.
		mobjZAHLUNG = mobjZAHLUNG.Read_ZAHLUNG(mZAHLUNG.ZLGzahlungsnr)
		
		If GCON.syFunktionen.CheckAEDA(mobjZAHLUNG.mZLGaeda, mZAHLUNG.ZLGaeda) = False Then Return False
		
		' Any marker other than "*" is normalised to one space; for example, "" or "x" becomes "
		' ".
		If mZAHLUNG.ZLGloek <> "*" Then
			mZAHLUNG.ZLGloek = " "
		End If
		
        ' Changes the caller's object in place, because ZAHLUNG is a reference type, so the SQL
        ' below sees text without double quotes.
        Replace_Az(mZAHLUNG)
        ' Every value, including numbers and dates, is wrapped in gAZ, and ZLGbetrag is converted
        ' by StrFld rather than by default string conversion. ZLGaeda is stamped with Now and
        ' ZLGaeuser with gWinUser, while ZLGerda and ZLGeruser keep the values the caller holds.
        gSQLstring = "UPDATE ZAHLUNG set ZLGzahlungsnr = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGzahlungsnr & GCON.syKonstanten.gAZ & ", ZLGarechnungsnr = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGarechnungsnr & GCON.syKonstanten.gAZ & ", ZLGvertragsnr = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGvertragsnr & GCON.syKonstanten.gAZ & ", ZLGprojektnr = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGprojektnr & GCON.syKonstanten.gAZ & ", ZLGadnr = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGadnr & GCON.syKonstanten.gAZ & ", ZLGadnr2 = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGadnr2 & GCON.syKonstanten.gAZ & ", ZLGdatum = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGdatum & GCON.syKonstanten.gAZ & ", ZLGtext = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGtext & GCON.syKonstanten.gAZ & ", ZLGbetrag = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mZAHLUNG.ZLGbetrag) & GCON.syKonstanten.gAZ & ", ZLGart = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGart & GCON.syKonstanten.gAZ & ", ZLGloek = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGloek & GCON.syKonstanten.gAZ & ", ZLGaeda = " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ & ", ZLGaeuser = " & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ & ", ZLGerda = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGerda & GCON.syKonstanten.gAZ & ", ZLGeruser = " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGeruser & GCON.syKonstanten.gAZ & "  WHERE ZLGzahlungsnr = " & mZAHLUNG.ZLGzahlungsnr
		
		Dim mCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		If GCON.syFunktionen.OleCommand(mCmd, "ZAHLUNG") = False Then Return False
		
		Return True
		
ERR_Read: MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ZAHLUNG")
		Return False
	End Function
	
	''' <summary>
	''' Inserts the record as a new row. Both the creation pair and the change pair are set to Now
	''' and gWinUser, so whatever the caller put into ZLGaeda, ZLGaeuser, ZLGerda or ZLGeruser is
	''' not written.
	''' </summary>
	Public Function Insert_ZAHLUNG(ByVal mZAHLUNG As ZAHLUNG) As Boolean
		Dim gSQLstring As String
		
		On Error GoTo Err_Insert
		
		' The deletion marker gets the same "*" or single-space normalisation as in
		' Update_ZAHLUNG.
		If mZAHLUNG.ZLGloek <> "*" Then
			mZAHLUNG.ZLGloek = " "
		End If
		
		Replace_Az(mZAHLUNG)
        gSQLstring = "INSERT INTO ZAHLUNG " & "(ZLGzahlungsnr, ZLGarechnungsnr, ZLGvertragsnr, ZLGprojektnr, ZLGadnr, " & "ZLGadnr2, ZLGdatum, ZLGtext, ZLGbetrag, ZLGart, ZLGloek, ZLGaeda, ZLGaeuser, ZLGerda, ZLGeruser) VALUES (" & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGzahlungsnr & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGarechnungsnr & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGvertragsnr & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGprojektnr & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGadnr & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGadnr2 & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGdatum & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGtext & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mZAHLUNG.ZLGbetrag) & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGart & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & mZAHLUNG.ZLGloek & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ & ", " & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ & ")"
		
		Dim mCmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		If GCON.syFunktionen.OleCommand(mCmd, "ZAHLUNG") = False Then Return False
		
		Return True
		
Err_Insert: 
		' DupKeyError examines the error text to tell a duplicate key apart from other failures;
		' only the message differs, and both paths return False.
		If GCON.syFunktionen.DupKeyError(Err.Description) Then
			MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZAHLUNG")
		Else
			MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZAHLUNG")
		End If
		Return False
		
	End Function
	
	''' <summary>
	''' Loads the row with the given number into a new object. It returns Nothing when no row
	''' matches, and also when an error occurs, in which case it shows a message box as well.
	''' </summary>
	Public Function Read_ZAHLUNG(ByVal nZLGzahlungsnr As Long) As ZAHLUNG
		Dim gSQLstring As String
		Dim mCmd As System.Data.OleDb.OleDbCommand
		Dim mDR As System.Data.OleDb.OleDbDataReader
		
		Dim mobjZAHLUNG As New ZAHLUNG
		
		On Error GoTo ERR_Read
		
		gSQLstring = "SELECT * FROM ZAHLUNG WHERE ZLGzahlungsnr = " & nZLGzahlungsnr
		mCmd = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		mDR = mCmd.ExecuteReader
		' Only the first row of the result is mapped; HasRows distinguishes an empty result, which
		' makes the method return Nothing.
		mDR.Read()
		If mDR.HasRows = True Then
			mobjZAHLUNG.ZLGzahlungsnr = GCON.syFunktionen.CheckDBNull(mDR("ZLGzahlungsnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGarechnungsnr = GCON.syFunktionen.CheckDBNull(mDR("ZLGarechnungsnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGvertragsnr = GCON.syFunktionen.CheckDBNull(mDR("ZLGvertragsnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGprojektnr = GCON.syFunktionen.CheckDBNull(mDR("ZLGprojektnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGadnr = GCON.syFunktionen.CheckDBNull(mDR("ZLGadnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGadnr2 = GCON.syFunktionen.CheckDBNull(mDR("ZLGadnr2"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLUNG.ZLGdatum = GCON.syFunktionen.CheckDBNull(mDR("ZLGdatum"), GCON.syKonstanten.enumObjectType.DATE)
			mobjZAHLUNG.ZLGtext = GCON.syFunktionen.CheckDBNull(mDR("ZLGtext"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLUNG.ZLGbetrag = GCON.syFunktionen.CheckDBNull(mDR("ZLGbetrag"), GCON.syKonstanten.enumObjectType.cCurrency)
			mobjZAHLUNG.ZLGloek = GCON.syFunktionen.CheckDBNull(mDR("ZLGloek"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLUNG.ZLGart = GCON.syFunktionen.CheckDBNull(mDR("ZLGart"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLUNG.ZLGaeda = GCON.syFunktionen.CheckDBNull(mDR("ZLGaeda"), GCON.syKonstanten.enumObjectType.DATE)
			mobjZAHLUNG.ZLGaeuser = GCON.syFunktionen.CheckDBNull(mDR("ZLGaeuser"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLUNG.ZLGerda = GCON.syFunktionen.CheckDBNull(mDR("ZLGerda"), GCON.syKonstanten.enumObjectType.DATE)
			mobjZAHLUNG.ZLGeruser = GCON.syFunktionen.CheckDBNull(mDR("ZLGeruser"), GCON.syKonstanten.enumObjectType.CHARACTER)
		Else
			mobjZAHLUNG = Nothing
		End If
		mDR.Close()
		
		Return mobjZAHLUNG
		
ERR_Read: 
		' Closes the reader if it was opened, so it does not stay open on the shared connection
		' gCnn after an error.
		If Not mDR Is Nothing AndAlso Not mDR.IsClosed Then mDR.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ZAHLUNG")
		Return Nothing
	End Function
	
	''' <summary>
	''' The parameter is typed Object, so member access is late-bound under Option Strict Off. Every
	''' double quote in ZLGtext, ZLGloek, ZLGaeuser and ZLGeruser becomes a single quote; for
	''' example, Rate "1" becomes Rate '1'.
	''' </summary>
	Private Function Replace_Az(ByVal mZAHLUNG As Object) As ZAHLUNG
		mZAHLUNG.ZLGtext = Replace(mZAHLUNG.ZLGtext, """", "'")
		mZAHLUNG.ZLGloek = Replace(mZAHLUNG.ZLGloek, """", "'")
		mZAHLUNG.ZLGaeuser = Replace(mZAHLUNG.ZLGaeuser, """", "'")
		mZAHLUNG.ZLGeruser = Replace(mZAHLUNG.ZLGeruser, """", "'")
		Return mZAHLUNG
	End Function
	
	'Properties ----------------------------------------
	Private mKTAibanDbt As String
	
	Public Property _KTAibanDbt() As String
		Get
			_KTAibanDbt = mKTAibanDbt
		End Get
		Set(ByVal value As String)
			mKTAibanDbt = Value
		End Set
	End Property
	
	Public Property ZLGzahlungsnr() As Long
		Get
			ZLGzahlungsnr = mZLGzahlungsnr
		End Get
		Set(ByVal value As Long)
			mZLGzahlungsnr = Value
		End Set
	End Property
	Public Property ZLGarechnungsnr() As Long
		Get
			ZLGarechnungsnr = mZLGarechnungsnr
		End Get
		Set(ByVal value As Long)
			mZLGarechnungsnr = Value
		End Set
	End Property
	Public Property ZLGvertragsnr() As Long
		Get
			ZLGvertragsnr = mZLGvertragsnr
		End Get
		Set(ByVal value As Long)
			mZLGvertragsnr = Value
		End Set
	End Property
	Public Property ZLGprojektnr() As Long
		Get
			ZLGprojektnr = mZLGprojektnr
		End Get
		Set(ByVal value As Long)
			mZLGprojektnr = Value
		End Set
	End Property
	Public Property ZLGadnr() As Long
		Get
			ZLGadnr = mZLGadnr
		End Get
		Set(ByVal value As Long)
			mZLGadnr = Value
		End Set
	End Property
	Public Property ZLGadnr2() As Long
		Get
			ZLGadnr2 = mZLGadnr2
		End Get
		Set(ByVal value As Long)
			mZLGadnr2 = Value
		End Set
	End Property
	Public Property ZLGdatum() As Date
		Get
			ZLGdatum = mZLGdatum
		End Get
		Set(ByVal value As Date)
			mZLGdatum = Value
		End Set
	End Property
	Public Property ZLGtext() As String
		Get
			ZLGtext = mZLGtext
		End Get
		Set(ByVal value As String)
			mZLGtext = Value
		End Set
	End Property
	''' <summary>
	''' Read through CheckDBNull with the cCurrency type and written through StrFld, not by plain
	''' concatenation.
	''' </summary>
	Public Property ZLGbetrag() As Decimal
		Get
			ZLGbetrag = mZLGbetrag
		End Get
		Set(ByVal value As Decimal)
			mZLGbetrag = Value
		End Set
	End Property
	Public Property ZLGloek() As String
		Get
			ZLGloek = mZLGloek
		End Get
		Set(ByVal value As String)
			mZLGloek = Value
		End Set
	End Property
	Public Property ZLGart() As String
		Get
			ZLGart = mZLGart
		End Get
		Set(ByVal value As String)
			mZLGart = Value
		End Set
	End Property
	Public Property ZLGaeda() As Date
		Get
			ZLGaeda = mZLGaeda
		End Get
		Set(ByVal value As Date)
			mZLGaeda = Value
		End Set
	End Property
	Public Property ZLGaeuser() As String
		Get
			ZLGaeuser = mZLGaeuser
		End Get
		Set(ByVal value As String)
			mZLGaeuser = Value
		End Set
	End Property
	Public Property ZLGerda() As Date
		Get
			ZLGerda = mZLGerda
		End Get
		Set(ByVal value As Date)
			mZLGerda = Value
		End Set
	End Property
	Public Property ZLGeruser() As String
		Get
			ZLGeruser = mZLGeruser
		End Get
		Set(ByVal value As String)
			mZLGeruser = Value
		End Set
	End Property
End Class
