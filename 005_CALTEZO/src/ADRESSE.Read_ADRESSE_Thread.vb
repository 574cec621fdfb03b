' Loads one address record by its number over a connection the caller supplies, and returns it as
' a filled ADRESSE, or Nothing when no row matches or an error occurs. A single query joins
' ADRESSE to itself, so the address that ADfadnr points to adds its contact and location columns
' under AD1 aliases. Those columns are copied into the underscore-prefixed members. Every column
' passes through CheckDBNull, with a type hint for long, boolean and date columns.
Option Strict Off
Option Explicit On

Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports CALTEZO.STAMMDATEN
Imports CALTEZO.ZUORDNUNG
Imports CALTEZO.ARTIKEL
Imports System.Data.OleDb

Partial Public Class ADRESSE

	''' <summary>
	''' Builds a fresh ADRESSE rather than filling Me. The connection must already be open, because
	''' the method neither opens nor closes it.
	''' </summary>
	Function Read_ADRESSE(ByVal nADadnr As Long, ByVal nCnnThread As OleDbConnection) As ADRESSE
		Dim daADRESSE As System.Data.OleDb.OleDbCommand
		Dim myReaderADRESSE As OleDbDataReader
		Dim SQLstring As String
		Dim tmpAdresse As New CALTEZO.ADRESSE

		On Error GoTo ErrorHandler

		' The Long is joined straight into the text, so it is written as plain digits. The LEFT
		' JOIN keeps the main row even when ADfadnr is null or matches no address, and in that
		' case all AD1 columns come back as DBNull. For example, address 100 with ADfadnr 200
		' yields the columns of 100 plus the ADsube, ADtelf, ADort and other fields of 200.
		SQLstring = "SELECT ADRESSE.*, AD1.ADsube as AD1sube, AD1.ADtelf as AD1telf, AD1.ADfaxf as AD1faxf, AD1.ADmobil2 as AD1mobil2, AD1.ADemail as AD1email, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as AD1plz, AD1.ADort as AD1ort, AD1.ADadtype as Ad1adtype FROM ADRESSE LEFT JOIN ADRESSE as AD1 ON ADRESSE.ADfadnr = AD1.ADadnr WHERE ADRESSE.ADadnr = " & nADadnr
		daADRESSE = New System.Data.OleDb.OleDbCommand(SQLstring, nCnnThread)
		myReaderADRESSE = daADRESSE.ExecuteReader
		' Read is called only once, so only the first row is used if the WHERE matches more than
		' one. HasRows reports whether the result holds any row, whether or not Read succeeded.
		myReaderADRESSE.Read()

		If myReaderADRESSE.HasRows Then

			tmpAdresse.ADadnr = CheckDBNull(myReaderADRESSE!ADadnr, enumObjectType.LongType)
			tmpAdresse.ADadtype = CheckDBNull(myReaderADRESSE!ADadtype)
			tmpAdresse.ADanrede = CheckDBNull(myReaderADRESSE!ADanrede)
			tmpAdresse.ADbriefa = CheckDBNull(myReaderADRESSE!ADbriefa)
			tmpAdresse.ADtitel = CheckDBNull(myReaderADRESSE!ADtitel)
			tmpAdresse.ADtitelB = CheckDBNull(myReaderADRESSE!ADtitelB)
			tmpAdresse.ADznf1 = CheckDBNull(myReaderADRESSE!ADznf1)
			tmpAdresse.ADvnf2 = CheckDBNull(myReaderADRESSE!ADvnf2)
			tmpAdresse.ADsube = CheckDBNull(myReaderADRESSE!ADsube)
			tmpAdresse.ADstrasse = CheckDBNull(myReaderADRESSE!ADstrasse)
			tmpAdresse.ADstrobjekt = CheckDBNull(myReaderADRESSE!ADstrobjekt)
			tmpAdresse.ADland = CheckDBNull(myReaderADRESSE!ADland)
			tmpAdresse.ADplz = CheckDBNull(myReaderADRESSE!ADplz)
			tmpAdresse.ADort = CheckDBNull(myReaderADRESSE!ADort)
			tmpAdresse.ADzuskennz = CheckDBNull(myReaderADRESSE!ADzuskennz)
			' This column uses the trueBoolean hint instead of the default conversion that the
			' text columns get.
			tmpAdresse.ADnomail = CheckDBNull(myReaderADRESSE!ADnomail, enumObjectType.trueBoolean)
			tmpAdresse.ADledname = CheckDBNull(myReaderADRESSE!ADledname)
			tmpAdresse.ADberuf = CheckDBNull(myReaderADRESSE!ADberuf)
			tmpAdresse.ADtelp = CheckDBNull(myReaderADRESSE!ADtelp)
			tmpAdresse.ADfaxp = CheckDBNull(myReaderADRESSE!ADfaxp)
			tmpAdresse.ADtelf = CheckDBNull(myReaderADRESSE!ADtelf)
			tmpAdresse.ADfaxf = CheckDBNull(myReaderADRESSE!ADfaxf)
			tmpAdresse.ADsipnr = CheckDBNull(myReaderADRESSE!ADsipnr)
			tmpAdresse.ADmobil1 = CheckDBNull(myReaderADRESSE!ADmobil1)
			tmpAdresse.ADmobil2 = CheckDBNull(myReaderADRESSE!ADmobil2)
			' Dates use the DateType hint, so a null birth date goes through CheckDBNull's date
			' handling.
			tmpAdresse.ADgebdatum = CheckDBNull(myReaderADRESSE!ADgebdatum, enumObjectType.DateType)
			tmpAdresse.ADfamstand = CheckDBNull(myReaderADRESSE!ADfamstand)
			tmpAdresse.ADstaatsb = CheckDBNull(myReaderADRESSE!ADstaatsb)
			tmpAdresse.ADemail = CheckDBNull(myReaderADRESSE!ADemail)
			tmpAdresse.ADinternet = CheckDBNull(myReaderADRESSE!ADinternet)
			tmpAdresse.ADfadnr = CheckDBNull(myReaderADRESSE!ADfadnr, enumObjectType.LongType)
			tmpAdresse.ADbemerkung = CheckDBNull(myReaderADRESSE!ADbemerkung)
			tmpAdresse.ADfoto = CheckDBNull(myReaderADRESSE!ADfoto, enumObjectType.LongType)
			tmpAdresse.ADbankblz = CheckDBNull(myReaderADRESSE!ADbankblz)
			tmpAdresse.ADbank = CheckDBNull(myReaderADRESSE!ADbank)
			tmpAdresse.ADbankbic = CheckDBNull(myReaderADRESSE!ADbankbic)
			tmpAdresse.ADbankkonto = CheckDBNull(myReaderADRESSE!ADbankkonto)
			tmpAdresse.ADbankiban = CheckDBNull(myReaderADRESSE!ADbankiban)
			tmpAdresse.ADfinummer = CheckDBNull(myReaderADRESSE!ADfinummer)
			tmpAdresse.ADuid = CheckDBNull(myReaderADRESSE!ADuid)
			tmpAdresse.ADquelle = CheckDBNull(myReaderADRESSE!ADquelle)
			tmpAdresse.ADfunktion = CheckDBNull(myReaderADRESSE!ADfunktion)
			tmpAdresse.ADxid = CheckDBNull(myReaderADRESSE!ADxid)
			tmpAdresse.ADxname = CheckDBNull(myReaderADRESSE!ADxname)
			tmpAdresse.ADolkentryid = CheckDBNull(myReaderADRESSE!ADolkentryid)
			tmpAdresse.ADzustaendig = CheckDBNull(myReaderADRESSE!ADzustaendig)
			tmpAdresse.ADdoklink = CheckDBNull(myReaderADRESSE!ADdoklink)
			tmpAdresse.ADkonto = CheckDBNull(myReaderADRESSE!ADkonto)
			tmpAdresse.ADkontoDeb = CheckDBNull(myReaderADRESSE!ADkontoDeb)
			tmpAdresse.ADdgnr = CheckDBNull(myReaderADRESSE!ADdgnr)
			tmpAdresse.ADrevCharge = CheckDBNull(myReaderADRESSE!ADrevCharge)
			tmpAdresse.ADgebort = CheckDBNull(myReaderADRESSE!ADgebort)
			tmpAdresse.ADsvnr = CheckDBNull(myReaderADRESSE!ADsvnr)
			tmpAdresse.ADsprache = CheckDBNull(myReaderADRESSE!ADsprache)
			tmpAdresse.ADdsgvo = CheckDBNull(myReaderADRESSE!ADdsgvo)
			tmpAdresse.ADloek = CheckDBNull(myReaderADRESSE!ADloek)
			tmpAdresse.ADaeda = CheckDBNull(myReaderADRESSE!ADaeda, enumObjectType.DateType)
			tmpAdresse.ADaeuser = CheckDBNull(myReaderADRESSE!ADaeuser)
			tmpAdresse.ADerda = CheckDBNull(myReaderADRESSE!ADerda, enumObjectType.DateType)
			tmpAdresse.ADeruser = CheckDBNull(myReaderADRESSE!ADeruser)

			' These fields belong to the linked address. The alias was written Ad1adtype in the
			' query, but the reader's name lookup falls back to a case-insensitive match, so
			' AD1adtype still finds it.
			tmpAdresse._ADadtype = CheckDBNull(myReaderADRESSE!AD1adtype)
			tmpAdresse._ADsube = CheckDBNull(myReaderADRESSE!AD1sube)
			tmpAdresse._ADtelf = CheckDBNull(myReaderADRESSE!AD1telf)
			tmpAdresse._ADfaxf = CheckDBNull(myReaderADRESSE!AD1faxf)
			tmpAdresse._ADmobil2 = CheckDBNull(myReaderADRESSE!AD1mobil2)
			tmpAdresse._ADemail = CheckDBNull(myReaderADRESSE!AD1email)
			tmpAdresse._ADstrasse = CheckDBNull(myReaderADRESSE!AD1strasse)
			tmpAdresse._ADland = CheckDBNull(myReaderADRESSE!AD1land)
			tmpAdresse._ADplz = CheckDBNull(myReaderADRESSE!AD1plz)
			tmpAdresse._ADort = CheckDBNull(myReaderADRESSE!AD1ort)

		Else
			' The caller receives Nothing and must check for it before using the result.
			tmpAdresse = Nothing
		End If
		' The reader is closed before returning so the shared connection is free for its next
		' command.
		myReaderADRESSE.Close()

		Read_ADRESSE = tmpAdresse

		Exit Function

' The error is not rethrown. Read_ADRESSE was never assigned on this path, so the caller gets
' Nothing and cannot tell a failure from a missing record.
ErrorHandler:
		' The reader is still Nothing if ExecuteReader itself failed, so it is checked before
		' closing.
		If Not myReaderADRESSE Is Nothing AndAlso Not myReaderADRESSE.IsClosed Then myReaderADRESSE.Close()
		' The message box blocks the calling thread until the user dismisses it.
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ADRESSE")

	End Function

End Class
