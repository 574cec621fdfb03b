' Holds one ZREPORT16 row in eight properties and writes it to the table with Insert_ZREPORT16.
' The caller fills an instance and passes it in. The method first runs Replace_Az on that
' argument, then binds each value to a positional OleDb INSERT on syKonstanten.gCnn and runs it
' through syFunktionen.OleCommand. Only the argument's values are written; the instance the method
' is called on is not read.
Imports System.Data.OleDb
Imports System
Imports System.Drawing.Printing
Imports GCON

Public Class ZREPORT16

	'Private Variablen zur Aufnahme der Daten aus dem Property Get
	Private mBenutzer As String
	Private mBereich As String
	''' <summary>
	''' Projektnr is the only numeric field, and Insert_ZREPORT16 sends it as CStr text: 4711
	''' becomes "4711", and an unset value becomes "0".
	''' </summary>
	Private mProjektnr As Long
	Private mProjekt As String
	Private mEinheit As String
	Private mInteressent As String
       Private mDatum As String
       ''' <summary>
       ''' Insert_ZREPORT16 passes this Date through CStr, so the stored text follows the current
       ''' culture's date format.
       ''' </summary>
       Private mDatumSort As Date

       'SQL - INSERT INTO ZREPORT16
       Public Function Insert_ZREPORT16(ByVal mZREPORT16 As ZREPORT16) As Boolean
           On Error GoTo Insert_ZREPORT16_Error

           ' ZREPORT16 is a class, so the quote replacement changes the caller's object in place.
           ' The returned reference is the same object, which is why ignoring it loses nothing.
           Replace_Az(mZREPORT16)

           ' OleDb binds ? placeholders by position and ignores the @ names. The parameters below
           ' must follow the column order exactly, and a new column needs a ? and a parameter at
           ' the same place.
           Dim cmdInsert As New OleDbCommand("INSERT INTO ZREPORT16 " _
			& "(Benutzer, Bereich, Projektnr, Projekt, Einheit, Interessent, Datum, DatumSort) " _
			& "VALUES (?, ?, ?, ?, ?, ?, ?, ?)" _
               , syKonstanten.gCnn)

           ' If(x, "") writes a Nothing text property as an empty string.
           cmdInsert.Parameters.AddWithValue("@Benutzer", If(mZREPORT16.Benutzer, ""))
           cmdInsert.Parameters.AddWithValue("@Bereich", If(mZREPORT16.Bereich, ""))
           cmdInsert.Parameters.AddWithValue("@Projektnr", CStr(mZREPORT16.Projektnr))
           cmdInsert.Parameters.AddWithValue("@Projekt", If(mZREPORT16.Projekt, ""))
           cmdInsert.Parameters.AddWithValue("@Einheit", If(mZREPORT16.Einheit, ""))
           cmdInsert.Parameters.AddWithValue("@Interessent", If(mZREPORT16.Interessent, ""))
           cmdInsert.Parameters.AddWithValue("@Datum", If(mZREPORT16.Datum, ""))
           cmdInsert.Parameters.AddWithValue("@DatumSort", CStr(mZREPORT16.DatumSort))

           ' A False from OleCommand is returned without a message box from this method.
           If syFunktionen.OleCommand(cmdInsert, "ZREPORT16") = False Then Return False

           Return True

Insert_ZREPORT16_Error:

           If syFunktionen.DupKeyError(Err.Description) Then
               MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT16")
               Return False
           End If

           MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT16")
           Return False

       End Function

       ''' <summary>
       ''' Turns each double quote into a single quote in five fields, so Ab"c becomes Ab'c. Datum
       ''' is left untouched.
       ''' </summary>
       Private Function Replace_Az(ByVal mZREPORT16 As ZREPORT16) As ZREPORT16

           mZREPORT16.Benutzer = Replace(mZREPORT16.Benutzer, """", "'")
           mZREPORT16.Projekt = Replace(mZREPORT16.Projekt, """", "'")
           mZREPORT16.Einheit = Replace(mZREPORT16.Einheit, """", "'")
           mZREPORT16.Bereich = Replace(mZREPORT16.Bereich, """", "'")
           mZREPORT16.Interessent = Replace(mZREPORT16.Interessent, """", "'")

           Return mZREPORT16

       End Function

	Public Property Benutzer() As String
		Get
			Return (mBenutzer)
		End Get
		Set(ByVal value As String)
			mBenutzer = value
		End Set
	End Property

       Public Property Bereich() As String
           Get
               Return (mBereich)
           End Get
           Set(ByVal value As String)
               mBereich = value
           End Set
       End Property

       Public Property Projektnr() As Long
           Get
               Return (mProjektnr)
           End Get
           Set(ByVal value As Long)
               mProjektnr = value
           End Set
       End Property

       Public Property Projekt() As String
           Get
               Return (mProjekt)
           End Get
           Set(ByVal value As String)
               mProjekt = value
           End Set
       End Property

	Public Property Einheit() As String
		Get
			Return (mEinheit)
		End Get
		Set(ByVal value As String)
			mEinheit = value
		End Set
	End Property

	Public Property Interessent() As String
		Get
			Return (mInteressent)
		End Get
		Set(ByVal value As String)
			mInteressent = value
		End Set
	End Property

       Public Property Datum() As String
           Get
               Return (mDatum)
           End Get
           Set(ByVal value As String)
               mDatum = value
           End Set
       End Property

       Public Property DatumSort() As Date
           Get
               Return (mDatumSort)
           End Get
           Set(ByVal value As Date)
               mDatumSort = value
           End Set
       End Property

   End Class
