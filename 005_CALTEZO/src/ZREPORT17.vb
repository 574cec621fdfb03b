' Holds one ZREPORT17 row in 27 properties and writes it to the table with Insert_ZREPORT17. The
' caller fills an instance and passes it as the argument. The method binds every property to a
' positional OleDb INSERT on the shared connection syKonstanten.gCnn and runs it through
' syFunktionen.OleCommand. Text properties that are Nothing go in as empty strings, while the
' three Long and two Date properties are converted with CStr. Unlike ZREPORT16, no quote
' replacement happens before the insert.
Imports System.Data.OleDb
Imports System
Imports System.Drawing.Printing
Imports GCON

Public Class ZREPORT17

	'Private Variablen zur Aufnahme der Daten aus dem Property Get
	Private mArt As String
	''' <summary>
	''' These fields follow the property order, which is not the INSERT column order: MNGgeschoss
	''' and the fr fields sit elsewhere in the column list. Their position here says nothing about
	''' binding order.
	''' </summary>
	Private mListe As String
	''' <summary>
	''' The three Long fields default to 0, so a number never set is written as the text "0".
	''' </summary>
	Private mMNGprojektnr As Long
	Private mMNGmangelid As Long
	Private mMNGadnr As Long
	Private mMNGadsube As String
	Private mMNGarbeiten As String
	Private mMNGlage As String
	Private mMNGgeschoss As String
	Private mMNGeinheitennr As String
	Private mMNGraum As String
	Private mMNGart As String
	Private mMNGart2 As String
	Private mMNGbeschreibung As String
	Private mMNGkurztext As String
	Private mMNGkontakt As String
	Private mMNGerda As String
	Private mMNGfd1 As String
	Private mMNGfd2 As String
	Private mMNGfd3 As String
	Private mMNGfr1 As String
	Private mMNGfr2 As String
	Private mMNGfd4 As String
	Private mMNGfd5 As String
	Private mMNGfd6 As String
	''' <summary>
	''' The two Date fields default to the Date type's minimum value when never set, and that
	''' default is still converted and written by the insert.
	''' </summary>
	Private mMNGfd7 As Date
	Private mMNGfd8 As Date

       'SQL - INSERT INTO ZREPORT17
       Public Function Insert_ZREPORT17(ByVal mZREPORT17 As ZREPORT17) As Boolean
		' The error jump stays active for the whole body. An exception while building the command,
		' adding parameters or executing lands at Insert_ZREPORT17_Error.
		On Error GoTo Insert_ZREPORT17_Error

		' The list has 27 columns and three rows of 10, 10 and 7 placeholders, 27 in all. OleDb
		' binds them by position, so the Parameters.AddWithValue calls below must keep this exact
		' order. Adding a column means adding a ? and a parameter at the matching place.
		Dim cmdInsert As New OleDbCommand("INSERT INTO ZREPORT17 " _
			& "(Art, Liste, MNGprojektnr, MNGmangelid, MNGadnr, MNGadsube, MNGarbeiten, MNGlage, " _
			& "MNGeinheitennr, MNGraum, MNGart, MNGart2,MNGbeschreibung, MNGkurztext, MNGkontakt, MNGerda, MNGgeschoss, " _
			& "MNGfd1, MNGfr1, MNGfd2, MNGfr2, MNGfd3, MNGfd4, MNGfd5, MNGfd6, MNGfd7, MNGfd8) " _
			& "VALUES (" _
			& "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
			& "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
			& "?, ?, ?, ?, ?, ?, ?)" _
			, syKonstanten.gCnn)

		' If(x, "") sends a Nothing text property as an empty string rather than Nothing.
		cmdInsert.Parameters.AddWithValue("@Art", If(mZREPORT17.Art, ""))
		cmdInsert.Parameters.AddWithValue("@Liste", If(mZREPORT17.Liste, ""))
		' CStr turns each Long into text, so a MNGprojektnr of 12 is sent as "12".
		cmdInsert.Parameters.AddWithValue("@MNGprojektnr", CStr(mZREPORT17.MNGprojektnr))
		cmdInsert.Parameters.AddWithValue("@MNGmangelid", CStr(mZREPORT17.MNGmangelid))
		cmdInsert.Parameters.AddWithValue("@MNGadnr", CStr(mZREPORT17.MNGadnr))
		cmdInsert.Parameters.AddWithValue("@MNGadsube", If(mZREPORT17.MNGadsube, ""))
		cmdInsert.Parameters.AddWithValue("@MNGarbeiten", If(mZREPORT17.MNGarbeiten, ""))
		cmdInsert.Parameters.AddWithValue("@MNGlage", If(mZREPORT17.MNGlage, ""))
		cmdInsert.Parameters.AddWithValue("@MNGeinheitennr", If(mZREPORT17.MNGeinheitennr, ""))
		cmdInsert.Parameters.AddWithValue("@MNGraum", If(mZREPORT17.MNGraum, ""))
		cmdInsert.Parameters.AddWithValue("@MNGart", If(mZREPORT17.MNGart, ""))
		cmdInsert.Parameters.AddWithValue("@MNGart2", If(mZREPORT17.MNGart2, ""))
		cmdInsert.Parameters.AddWithValue("@MNGbeschreibung", If(mZREPORT17.MNGbeschreibung, ""))
		cmdInsert.Parameters.AddWithValue("@MNGkurztext", If(mZREPORT17.MNGkurztext, ""))
		cmdInsert.Parameters.AddWithValue("@MNGkontakt", If(mZREPORT17.MNGkontakt, ""))
		cmdInsert.Parameters.AddWithValue("@MNGerda", If(mZREPORT17.MNGerda, ""))
		' MNGgeschoss is added after MNGerda to match its place in the column list, not its place
		' among the properties.
		cmdInsert.Parameters.AddWithValue("@MNGgeschoss", If(mZREPORT17.MNGgeschoss, ""))
		' The fd and fr values alternate here (fd1, fr1, fd2, fr2) before fd3 to fd6 follow. This
		' mirrors the column list, so reordering these lines shifts values into the wrong columns.
		cmdInsert.Parameters.AddWithValue("@MNGfd1", If(mZREPORT17.MNGfd1, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfr1", If(mZREPORT17.MNGfr1, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfd2", If(mZREPORT17.MNGfd2, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfr2", If(mZREPORT17.MNGfr2, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfd3", If(mZREPORT17.MNGfd3, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfd4", If(mZREPORT17.MNGfd4, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfd5", If(mZREPORT17.MNGfd5, ""))
		cmdInsert.Parameters.AddWithValue("@MNGfd6", If(mZREPORT17.MNGfd6, ""))
		' CStr on a Date uses the current culture's format, so the text sent depends on the
		' machine's regional settings.
		cmdInsert.Parameters.AddWithValue("@MNGfd7", CStr(mZREPORT17.MNGfd7))
		cmdInsert.Parameters.AddWithValue("@MNGfd8", CStr(mZREPORT17.MNGfd8))

		If syFunktionen.OleCommand(cmdInsert, "ZREPORT17") = False Then Return False

		Return True

Insert_ZREPORT17_Error:

           ' DupKeyError checks the error description. A duplicate-key failure gets its own
           ' message, and any other error shows its number and description; both paths return
           ' False.
           If syFunktionen.DupKeyError(Err.Description) Then
               MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT17")
               Return False
           End If

           MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT17")
           Return False

       End Function

	''' <summary>
	''' The properties are plain get/set pairs with no checks. Any value, including Nothing, is
	''' stored, and Nothing is handled only at insert time.
	''' </summary>
	Public Property Art() As String
		Get
			Return (mArt)
		End Get
		Set(ByVal value As String)
			mArt = value
		End Set
       End Property

	Public Property Liste() As String
		Get
			Return (mListe)
		End Get
		Set(ByVal value As String)
			mListe = value
		End Set
       End Property

	''' <summary>
	''' MNGprojektnr, MNGmangelid and MNGadnr are the only Long properties. Insert_ZREPORT17
	''' converts them to text with CStr.
	''' </summary>
	Public Property MNGprojektnr() As Long
		Get
			Return (mMNGprojektnr)
		End Get
		Set(ByVal value As Long)
			mMNGprojektnr = value
		End Set
	End Property

	Public Property MNGmangelid() As Long
		Get
			Return (mMNGmangelid)
		End Get
		Set(ByVal value As Long)
			mMNGmangelid = value
		End Set
	End Property

	Public Property MNGadnr() As Long
		Get
			Return (mMNGadnr)
		End Get
		Set(ByVal value As Long)
			mMNGadnr = value
		End Set
	End Property

	Public Property MNGadsube() As String
		Get
			Return (mMNGadsube)
		End Get
		Set(ByVal value As String)
			mMNGadsube = value
		End Set
	End Property

	Public Property MNGarbeiten() As String
		Get
			Return (mMNGarbeiten)
		End Get
		Set(ByVal value As String)
			mMNGarbeiten = value
		End Set
	End Property

	Public Property MNGlage() As String
		Get
			Return (mMNGlage)
		End Get
		Set(ByVal value As String)
			mMNGlage = value
		End Set
       End Property

       ''' <summary>
       ''' MNGgeschoss is declared here among the properties, but the insert binds it later, right
       ''' after MNGerda.
       ''' </summary>
       Public Property MNGgeschoss() As String
           Get
               Return (mMNGgeschoss)
           End Get
           Set(ByVal value As String)
               mMNGgeschoss = value
           End Set
       End Property

	Public Property MNGeinheitennr() As String
		Get
			Return (mMNGeinheitennr)
		End Get
		Set(ByVal value As String)
			mMNGeinheitennr = value
		End Set
	End Property

	Public Property MNGraum() As String
		Get
			Return (mMNGraum)
		End Get
		Set(ByVal value As String)
			mMNGraum = value
		End Set
	End Property

	Public Property MNGart() As String
		Get
			Return (mMNGart)
		End Get
		Set(ByVal value As String)
			mMNGart = value
		End Set
	End Property

	Public Property MNGart2() As String
		Get
			Return (mMNGart2)
		End Get
		Set(ByVal value As String)
			mMNGart2 = value
		End Set
	End Property

	Public Property MNGbeschreibung() As String
		Get
			Return (mMNGbeschreibung)
		End Get
		Set(ByVal value As String)
			mMNGbeschreibung = value
		End Set
	End Property

	Public Property MNGkurztext() As String
		Get
			Return (mMNGkurztext)
		End Get
		Set(ByVal value As String)
			mMNGkurztext = value
		End Set
	End Property

	Public Property MNGkontakt() As String
		Get
			Return (mMNGkontakt)
		End Get
		Set(ByVal value As String)
			mMNGkontakt = value
		End Set
	End Property

	Public Property MNGerda() As String
		Get
			Return (mMNGerda)
		End Get
		Set(ByVal value As String)
			mMNGerda = value
		End Set
	End Property

	''' <summary>
	''' MNGfd1 to MNGfd6 are strings, unlike MNGfd7 and MNGfd8, so an unset one is written as an
	''' empty string.
	''' </summary>
	Public Property MNGfd1() As String
		Get
			Return (mMNGfd1)
		End Get
		Set(ByVal value As String)
			mMNGfd1 = value
		End Set
	End Property

	Public Property MNGfd2() As String
		Get
			Return (mMNGfd2)
		End Get
		Set(ByVal value As String)
			mMNGfd2 = value
		End Set
	End Property

	Public Property MNGfd3() As String
		Get
			Return (mMNGfd3)
		End Get
		Set(ByVal value As String)
			mMNGfd3 = value
		End Set
	End Property

	Public Property MNGfr1() As String
		Get
			Return (mMNGfr1)
		End Get
		Set(ByVal value As String)
			mMNGfr1 = value
		End Set
	End Property

	Public Property MNGfr2() As String
		Get
			Return (mMNGfr2)
		End Get
		Set(ByVal value As String)
			mMNGfr2 = value
		End Set
	End Property


	Public Property MNGfd4() As String
		Get
			Return (mMNGfd4)
		End Get
		Set(ByVal value As String)
			mMNGfd4 = value
		End Set
	End Property


	Public Property MNGfd5() As String
		Get
			Return (mMNGfd5)
		End Get
		Set(ByVal value As String)
			mMNGfd5 = value
		End Set
	End Property

	Public Property MNGfd6() As String
		Get
			Return (mMNGfd6)
		End Get
		Set(ByVal value As String)
			mMNGfd6 = value
		End Set
	End Property


       ''' <summary>
       ''' MNGfd7 and MNGfd8 are the only Date properties. Their text form in the table depends on
       ''' CStr and the current culture.
       ''' </summary>
       Public Property MNGfd7() As Date
		Get
			Return (mMNGfd7)
		End Get
           Set(ByVal value As Date)
               mMNGfd7 = value
		End Set
       End Property

       Public Property MNGfd8() As Date
           Get
               Return (mMNGfd8)
           End Get
           Set(ByVal value As Date)
               mMNGfd8 = value
           End Set
       End Property
   End Class
