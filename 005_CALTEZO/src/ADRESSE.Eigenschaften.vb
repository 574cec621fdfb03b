' Loads rows of the ADRESSE table through the shared OleDb connection gCnn and exposes their
' columns as properties of the partial class ADRESSE. Read_ADRESSE_Name looks up one record by the
' ADznf1 column, skipping rows marked '*' in ADloek, and copies every column into a new instance.
' The two shared GetF_ helpers each fetch a single column by the numeric key ADadnr. The
' properties are plain get/set wrappers over backing fields: one set mirrors the table columns,
' and an underscore-prefixed set is filled by no method here. All three readers use On Error GoTo,
' close their data reader before returning, including in the error handler, and report failures in
' a message box instead of throwing.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class ADRESSE

	''' <summary>
	''' Builds a new ADRESSE from the first row whose ADznf1 equals nADznf1 and is not flagged '*';
	''' the instance it is called on is left unchanged. Returns Nothing both when no row matches and
	''' when any step fails, so a caller cannot tell the two cases apart from the result.
	''' </summary>
	Public Function Read_ADRESSE_Name(ByVal nADznf1 As String) As ADRESSE

		' Filled and returned as the result; replaced by Nothing when the query finds no row.
		Dim iAdresse As New ADRESSE
		Dim cmd As OleDbCommand
		Dim rst As OleDbDataReader
		Dim strSQL As String

		' Any runtime error below, such as a failed conversion or an unknown column name, jumps to
		' Fehler, so a half-filled object is never returned.
		On Error GoTo Fehler

		' The ? is a positional OleDb placeholder filled by the single parameter below. Rows whose
		' ADloek is NULL are also left out, because NULL <> '*' is not true in SQL.
		strSQL = "SELECT * FROM ADRESSE WHERE ADznf1 = ? and ADloek <> '*'"

		cmd = New OleDbCommand(strSQL, gCnn)
		' OleDb binds parameters by position, so the name @ADznf1 is only a label. Nothing becomes
		' an empty string, so Read_ADRESSE_Name(Nothing) matches only rows whose ADznf1 is ''
		' rather than raising an error.
		cmd.Parameters.AddWithValue("@ADznf1", If(nADznf1, ""))
		rst = cmd.ExecuteReader

		' Read moves to the first row, and HasRows then decides between filling the object and
		' returning Nothing. Any further matching rows are ignored, so with duplicate ADznf1
		' values the database's row order decides which record is returned.
		rst.Read()
		If rst.HasRows Then

			' Each column value goes through CheckDBNull with a type tag before the VB conversion.
			' The names in rst(...) must match the table's columns, because an unknown name raises
			' an error and ends in Fehler.
			iAdresse.ADadnr = CLng(CheckDBNull(rst("ADadnr"), enumObjectType.trLong))
			iAdresse.ADadtype = CStr(CheckDBNull(rst("ADadtype"), enumObjectType.StrType))
			iAdresse.ADanrede = CStr(CheckDBNull(rst("ADanrede"), enumObjectType.StrType))
			iAdresse.ADbriefa = CStr(CheckDBNull(rst("ADbriefa"), enumObjectType.StrType))
			iAdresse.ADtitel = CStr(CheckDBNull(rst("ADtitel"), enumObjectType.StrType))
			iAdresse.ADtitelB = CStr(CheckDBNull(rst("ADtitelB"), enumObjectType.StrType))

			iAdresse.ADznf1 = CStr(CheckDBNull(rst("ADznf1"), enumObjectType.StrType))
			iAdresse.ADvnf2 = CStr(CheckDBNull(rst("ADvnf2"), enumObjectType.StrType))

			iAdresse.ADsube = CStr(CheckDBNull(rst("ADsube"), enumObjectType.StrType))
			iAdresse.ADstrasse = CStr(CheckDBNull(rst("ADstrasse"), enumObjectType.StrType))
			iAdresse.ADstrobjekt = CStr(CheckDBNull(rst("ADstrobjekt"), enumObjectType.StrType))
			iAdresse.ADland = CStr(CheckDBNull(rst("ADland"), enumObjectType.StrType))
			iAdresse.ADplz = CStr(CheckDBNull(rst("ADplz"), enumObjectType.StrType))
			iAdresse.ADort = CStr(CheckDBNull(rst("ADort"), enumObjectType.StrType))
			iAdresse.ADzuskennz = CStr(CheckDBNull(rst("ADzuskennz"), enumObjectType.StrType))

			' Read as Integer with CInt, while ADadnr, ADfadnr and ADfoto are read as Long. A
			' value outside the Integer range makes CInt fail and sends control to Fehler.
			iAdresse.ADnomail = CInt(CheckDBNull(rst("ADnomail"), enumObjectType.trInteger))

			iAdresse.ADledname = CStr(CheckDBNull(rst("ADledname"), enumObjectType.StrType))
			iAdresse.ADberuf = CStr(CheckDBNull(rst("ADberuf"), enumObjectType.StrType))

			iAdresse.ADtelp = CStr(CheckDBNull(rst("ADtelp"), enumObjectType.StrType))
			iAdresse.ADfaxp = CStr(CheckDBNull(rst("ADfaxp"), enumObjectType.StrType))
			iAdresse.ADtelf = CStr(CheckDBNull(rst("ADtelf"), enumObjectType.StrType))
			iAdresse.ADfaxf = CStr(CheckDBNull(rst("ADfaxf"), enumObjectType.StrType))
			iAdresse.ADsipnr = CStr(CheckDBNull(rst("ADsipnr"), enumObjectType.StrType))
			iAdresse.ADmobil1 = CStr(CheckDBNull(rst("ADmobil1"), enumObjectType.StrType))
			iAdresse.ADmobil2 = CStr(CheckDBNull(rst("ADmobil2"), enumObjectType.StrType))

			' CDate raises an error for a value it cannot turn into a date, and the whole lookup
			' then ends in Fehler.
			iAdresse.ADgebdatum = CDate(CheckDBNull(rst("ADgebdatum"), enumObjectType.trDate))
			iAdresse.ADfamstand = CStr(CheckDBNull(rst("ADfamstand"), enumObjectType.StrType))

			iAdresse.ADstaatsb = CStr(CheckDBNull(rst("ADstaatsb"), enumObjectType.StrType))

			iAdresse.ADemail = CStr(CheckDBNull(rst("ADemail"), enumObjectType.StrType))
			iAdresse.ADinternet = CStr(CheckDBNull(rst("ADinternet"), enumObjectType.StrType))

			iAdresse.ADfadnr = CLng(CheckDBNull(rst("ADfadnr"), enumObjectType.trLong))

			iAdresse.ADbemerkung = CStr(CheckDBNull(rst("ADbemerkung"), enumObjectType.StrType))

			iAdresse.ADfoto = CLng(CheckDBNull(rst("ADfoto"), enumObjectType.trLong))
			iAdresse.ADbankblz = CStr(CheckDBNull(rst("ADbankblz"), enumObjectType.StrType))
			iAdresse.ADbank = CStr(CheckDBNull(rst("ADbank"), enumObjectType.StrType))
			iAdresse.ADbankbic = CStr(CheckDBNull(rst("ADbankbic"), enumObjectType.StrType))
			iAdresse.ADbankkonto = CStr(CheckDBNull(rst("ADbankkonto"), enumObjectType.StrType))
			iAdresse.ADbankiban = CStr(CheckDBNull(rst("ADbankiban"), enumObjectType.StrType))
			iAdresse.ADfinummer = CStr(CheckDBNull(rst("ADfinummer"), enumObjectType.StrType))

			iAdresse.ADuid = CStr(CheckDBNull(rst("ADuid"), enumObjectType.StrType))
			iAdresse.ADquelle = CStr(CheckDBNull(rst("ADquelle"), enumObjectType.StrType))
			iAdresse.ADfunktion = CStr(CheckDBNull(rst("ADfunktion"), enumObjectType.StrType))
			iAdresse.ADxid = CStr(CheckDBNull(rst("ADxid"), enumObjectType.StrType))
			iAdresse.ADxname = CStr(CheckDBNull(rst("ADxname"), enumObjectType.StrType))
			iAdresse.ADolkentryid = CStr(CheckDBNull(rst("ADolkentryid"), enumObjectType.StrType))
			iAdresse.ADzustaendig = CStr(CheckDBNull(rst("ADzustaendig"), enumObjectType.StrType))
			iAdresse.ADdoklink = CStr(CheckDBNull(rst("ADdoklink"), enumObjectType.StrType))
			iAdresse.ADkonto = CStr(CheckDBNull(rst("ADkonto"), enumObjectType.StrType))
			iAdresse.ADkontoDeb = CStr(CheckDBNull(rst("ADkontoDeb"), enumObjectType.StrType))
			iAdresse.ADdgnr = CStr(CheckDBNull(rst("ADdgnr"), enumObjectType.StrType))
			iAdresse.ADrevCharge = CStr(CheckDBNull(rst("ADrevCharge"), enumObjectType.StrType))
			iAdresse.ADgebort = CStr(CheckDBNull(rst("ADgebort"), enumObjectType.StrType))
			iAdresse.ADsvnr = CStr(CheckDBNull(rst("ADsvnr"), enumObjectType.StrType))
			iAdresse.ADsprache = CStr(CheckDBNull(rst("ADsprache"), enumObjectType.StrType))
			iAdresse.ADdsgvo = CStr(CheckDBNull(rst("ADdsgvo"), enumObjectType.StrType))

			' Copied as stored. Because of the WHERE clause, it is never '*' in an object this
			' method returns.
			iAdresse.ADloek = CStr(CheckDBNull(rst("ADloek"), enumObjectType.StrType))
			iAdresse.ADaeda = CDate(CheckDBNull(rst("ADaeda"), enumObjectType.trDate))
			iAdresse.ADaeuser = CStr(CheckDBNull(rst("ADaeuser"), enumObjectType.StrType))
			iAdresse.ADerda = CDate(CheckDBNull(rst("ADerda"), enumObjectType.trDate))
			iAdresse.ADeruser = CStr(CheckDBNull(rst("ADeruser"), enumObjectType.StrType))


		Else
			' Tells the caller that no matching record exists.
			iAdresse = Nothing
		End If

		' Closed before returning so that gCnn is not left with an open reader attached when the
		' next command runs on it.
		rst.Close()

		' Returning here keeps the normal path from falling into the error handler below.
		Return iAdresse

Fehler:
		' rst is still Nothing if ExecuteReader itself failed, so it is checked before Close.
		If rst IsNot Nothing AndAlso Not rst.IsClosed Then rst.Close()
		' The error is shown to the user and then swallowed, so the caller only sees Nothing.
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ADRESSE_kred")
		Return Nothing

	End Function

#Region "KReg + K-Ver Properties"
	''' <summary>
	''' Each property in this region reads and writes its own m-prefixed backing field, with no
	''' checks or conversion. Read_ADRESSE_Name fills every one of them from the column of the same
	''' name.
	''' </summary>
	Property ADadnr As Long
		Get
			Return mADadnr
		End Get
		Set(value As Long)
			mADadnr = value
		End Set
	End Property

	Property ADadtype As String
		Get
			Return mADadtype
		End Get
		Set(value As String)
			mADadtype = value
		End Set
	End Property

	Property ADanrede As String
		Get
			Return mADanrede
		End Get
		Set(value As String)
			mADanrede = value
		End Set
	End Property

	Property ADbriefa As String
		Get
			Return mADbriefa
		End Get
		Set(value As String)
			mADbriefa = value
		End Set
	End Property

	Property ADtitel As String
		Get
			Return mADtitel
		End Get
		Set(value As String)
			mADtitel = value
		End Set
	End Property

	Property ADtitelB As String
		Get
			Return mADtitelB
		End Get
		Set(value As String)
			mADtitelB = value
		End Set
	End Property


	Property ADznf1 As String
		Get
			Return mADznf1
		End Get
		Set(value As String)
			mADznf1 = value
		End Set
	End Property

	Property ADvnf2 As String
		Get
			Return mADvnf2
		End Get
		Set(value As String)
			mADvnf2 = value
		End Set
	End Property

	Property ADsube As String
		Get
			Return mADsube
		End Get
		Set(value As String)
			mADsube = value
		End Set
	End Property

	Property ADstrasse As String
		Get
			Return mADstrasse
		End Get
		Set(value As String)
			mADstrasse = value
		End Set
	End Property

	Property ADstrobjekt As String
		Get
			Return mADstrobjekt
		End Get
		Set(value As String)
			mADstrobjekt = value
		End Set
	End Property

	Property ADland As String
		Get
			Return mADland
		End Get
		Set(value As String)
			mADland = value
		End Set
	End Property

	Property ADplz As String
		Get
			Return mADplz
		End Get
		Set(value As String)
			mADplz = value
		End Set
	End Property

	Property ADort As String
		Get
			Return mADort
		End Get
		Set(value As String)
			mADort = value
		End Set
	End Property

	Property ADzuskennz As String
		Get
			Return mADzuskennz
		End Get
		Set(value As String)
			mADzuskennz = value
		End Set
	End Property

	''' <summary>
	''' Integer-typed, unlike the Long key fields, matching the CInt conversion in
	''' Read_ADRESSE_Name.
	''' </summary>
	Property ADnomail As Integer
		Get
			Return mADnomail
		End Get
		Set(value As Integer)
			mADnomail = value
		End Set
	End Property

	Property ADledname As String
		Get
			Return mADledname
		End Get
		Set(value As String)
			mADledname = value
		End Set
	End Property

	Property ADberuf As String
		Get
			Return mADberuf
		End Get
		Set(value As String)
			mADberuf = value
		End Set
	End Property

	Property ADtelp As String
		Get
			Return mADtelp
		End Get
		Set(value As String)
			mADtelp = value
		End Set
	End Property

	Property ADfaxp As String
		Get
			Return mADfaxp
		End Get
		Set(value As String)
			mADfaxp = value
		End Set
	End Property


	Property ADtelf As String
		Get
			Return mADtelf
		End Get
		Set(value As String)
			mADtelf = value
		End Set
	End Property

	Property ADfaxf As String
		Get
			Return mADfaxf
		End Get
		Set(value As String)
			mADfaxf = value
		End Set
	End Property

	Property ADsipnr As String
		Get
			Return mADsipnr
		End Get
		Set(value As String)
			mADsipnr = value
		End Set
	End Property

	Property ADmobil1 As String
		Get
			Return mADmobil1
		End Get
		Set(value As String)
			mADmobil1 = value
		End Set
	End Property

	Property ADmobil2 As String
		Get
			Return mADmobil2
		End Get
		Set(value As String)
			mADmobil2 = value
		End Set
	End Property


	''' <summary>
	''' Date is a value type, so unlike the String properties this one never holds Nothing.
	''' </summary>
	Property ADgebdatum As Date
		Get
			Return mADgebdatum
		End Get
		Set(value As Date)
			mADgebdatum = value
		End Set
	End Property

	Property ADfamstand As String
		Get
			Return mADfamstand
		End Get
		Set(value As String)
			mADfamstand = value
		End Set
	End Property

	Property ADstaatsb As String
		Get
			Return mADstaatsb
		End Get
		Set(value As String)
			mADstaatsb = value
		End Set
	End Property

	Property ADemail As String
		Get
			Return mADemail
		End Get
		Set(value As String)
			mADemail = value
		End Set
	End Property


	Property ADinternet As String
		Get
			Return mADinternet
		End Get
		Set(value As String)
			mADinternet = value
		End Set
	End Property

	Property ADfadnr As Long
		Get
			Return mADfadnr
		End Get
		Set(value As Long)
			mADfadnr = value
		End Set
	End Property

	Property ADbemerkung As String
		Get
			Return mADbemerkung
		End Get
		Set(value As String)
			mADbemerkung = value
		End Set
	End Property

	Property ADfoto As Long
		Get
			Return mADfoto
		End Get
		Set(value As Long)
			mADfoto = value
		End Set
	End Property

	Property ADbankblz As String
		Get
			Return mADbankblz
		End Get
		Set(value As String)
			mADbankblz = value
		End Set
	End Property

	Property ADbank As String
		Get
			Return mADbank
		End Get
		Set(value As String)
			mADbank = value
		End Set
	End Property

	Property ADbankbic As String
		Get
			Return mADbankbic
		End Get
		Set(value As String)
			mADbankbic = value
		End Set
	End Property

	Property ADbankkonto As String
		Get
			Return mADbankkonto
		End Get
		Set(value As String)
			mADbankkonto = value
		End Set
	End Property

	Property ADbankiban As String
		Get
			Return mADbankiban
		End Get
		Set(value As String)
			mADbankiban = value
		End Set
	End Property

	Property ADfinummer As String
		Get
			Return mADfinummer
		End Get
		Set(value As String)
			mADfinummer = value
		End Set
	End Property


	Property ADuid As String
		Get
			Return mADuid
		End Get
		Set(value As String)
			mADuid = value
		End Set
	End Property

	Property ADquelle As String
		Get
			Return mADquelle
		End Get
		Set(value As String)
			mADquelle = value
		End Set
	End Property

	Property ADfunktion As String
		Get
			Return mADfunktion
		End Get
		Set(value As String)
			mADfunktion = value
		End Set
	End Property

	Property ADxid As String
		Get
			Return mADxid
		End Get
		Set(value As String)
			mADxid = value
		End Set
	End Property

	Property ADxname As String
		Get
			Return mADxname
		End Get
		Set(value As String)
			mADxname = value
		End Set
	End Property

	Property ADolkentryid As String
		Get
			Return mADolkentryid
		End Get
		Set(value As String)
			mADolkentryid = value
		End Set
	End Property

	Property ADzustaendig As String
		Get
			Return mADzustaendig
		End Get
		Set(value As String)
			mADzustaendig = value
		End Set
	End Property

	Property ADdoklink As String
		Get
			Return mADdoklink
		End Get
		Set(value As String)
			mADdoklink = value
		End Set
	End Property

	Property ADkonto As String
		Get
			Return mADkonto
		End Get
		Set(value As String)
			mADkonto = value
		End Set
	End Property

	Property ADkontoDeb As String
		Get
			Return mADkontoDeb
		End Get
		Set(value As String)
			mADkontoDeb = value
		End Set
	End Property

	Property ADdgnr As String
		Get
			Return mADdgnr
		End Get
		Set(value As String)
			mADdgnr = value
		End Set
	End Property

	Property ADrevCharge As String
		Get
			Return mADrevCharge
		End Get
		Set(value As String)
			mADrevCharge = value
		End Set
	End Property

	Property ADgebort As String
		Get
			Return mADgebort
		End Get
		Set(value As String)
			mADgebort = value
		End Set
	End Property

	Property ADsvnr As String
		Get
			Return mADsvnr
		End Get
		Set(value As String)
			mADsvnr = value
		End Set
	End Property

	Property ADsprache As String
		Get
			Return mADsprache
		End Get
		Set(value As String)
			mADsprache = value
		End Set
	End Property


	Property ADdsgvo As String
		Get
			Return mADdsgvo
		End Get
		Set(value As String)
			mADdsgvo = value
		End Set
	End Property

	Property ADloek As String
		Get
			Return mADloek
		End Get
		Set(value As String)
			mADloek = value
		End Set
	End Property

	''' <summary>
	''' ADaeda, ADaeuser, ADerda and ADeruser are only copied from the table here; nothing in this
	''' class sets them on its own.
	''' </summary>
	Property ADaeda As Date
		Get
			Return mADaeda
		End Get
		Set(value As Date)
			mADaeda = value
		End Set
	End Property

	Property ADaeuser As String
		Get
			Return mADaeuser
		End Get
		Set(value As String)
			mADaeuser = value
		End Set
	End Property

	Property ADerda As Date
		Get
			Return mADerda
		End Get
		Set(value As Date)
			mADerda = value
		End Set
	End Property

	Property ADeruser As String
		Get
			Return mADeruser
		End Get
		Set(value As String)
			mADeruser = value
		End Set
	End Property

#End Region

#Region "Komaptibilitätsproperties"

	''' <summary>
	''' The underscore-prefixed properties use separate m_ fields, distinct from the like-named
	''' column properties above. Setting _ADadtype leaves ADadtype unchanged, and the reverse is
	''' also true. Read_ADRESSE_Name fills none of them, so after a lookup they still hold whatever
	''' their fields held when the object was created.
	''' </summary>
	Property _ADadtype As String
		Get
			Return m_ADadtype
		End Get
		Set(value As String)
			m_ADadtype = value
		End Set
	End Property

	Property _ADsube As String
		Get
			Return m_ADsube
		End Get
		Set(value As String)
			m_ADsube = value
		End Set
	End Property

	Property _ADtelf As String
		Get
			Return m_ADtelf
		End Get
		Set(value As String)
			m_ADtelf = value
		End Set
	End Property

	Property _ADfaxf As String
		Get
			Return m_ADfaxf
		End Get
		Set(value As String)
			m_ADfaxf = value
		End Set
	End Property


	Property _ADmobil2 As String
		Get
			Return m_ADmobil2
		End Get
		Set(value As String)
			m_ADmobil2 = value
		End Set
	End Property

	Property _ADemail As String
		Get
			Return m_ADemail
		End Get
		Set(value As String)
			m_ADemail = value
		End Set
	End Property

	Property _ADstrasse As String
		Get
			Return m_ADstrasse
		End Get
		Set(value As String)
			m_ADstrasse = value
		End Set
	End Property

	Property _ADland As String
		Get
			Return m_ADland
		End Get
		Set(value As String)
			m_ADland = value
		End Set
	End Property

	Property _ADplz As String
		Get
			Return m_ADplz
		End Get
		Set(value As String)
			m_ADplz = value
		End Set
	End Property

	Property _ADort As String
		Get
			Return m_ADort
		End Get
		Set(value As String)
			m_ADort = value
		End Set
	End Property

	''' <summary>
	''' From here on the underscore properties have no same-named column property in this class and
	''' no shown code that reads them from the database.
	''' </summary>
	Property _Kaeufer As Integer
		Get
			Return m_Kaeufer
		End Get
		Set(value As Integer)
			m_Kaeufer = value
		End Set
	End Property

	Property _Kvertrag As Long
		Get
			Return m_Kvertrag
		End Get
		Set(value As Long)
			m_Kvertrag = value
		End Set
	End Property

	Property _Kopieeintrag As Boolean
		Get
			Return m_Kopieeintrag
		End Get
		Set(value As Boolean)
			m_Kopieeintrag = value
		End Set
	End Property

	Property _Projektnr As Long
		Get
			Return m_Projektnr
		End Get
		Set(value As Long)
			m_Projektnr = value
		End Set
	End Property

	Property _Einheitennr As String
		Get
			Return m_Einheitennr
		End Get
		Set(value As String)
			m_Einheitennr = value
		End Set
	End Property


	Property _Erstkontakt As Date
		Get
			Return m_Erstkontakt
		End Get
		Set(value As Date)
			m_Erstkontakt = value
		End Set
	End Property


	Property _KopieErzeugen As Boolean
		Get
			Return m_KopieErzeugen
		End Get
		Set(value As Boolean)
			m_KopieErzeugen = value
		End Set
	End Property

	Property _KVKadnr3 As Long
		Get
			Return m_KVKadnr3
		End Get
		Set(value As Long)
			m_KVKadnr3 = value
		End Set
	End Property

	Property _Mail2 As String
		Get
			Return m_Mail2
		End Get
		Set(value As String)
			m_Mail2 = value
		End Set
	End Property

	Property _Mail3 As String
		Get
			Return m_Mail3
		End Get
		Set(value As String)
			m_Mail3 = value
		End Set
	End Property

	Property _Docs As Long
		Get
			Return m_Docs
		End Get
		Set(value As Long)
			m_Docs = value
		End Set
	End Property

	Property _GFVaeda As Date
		Get
			Return m_GFVaeda
		End Get
		Set(value As Date)
			m_GFVaeda = value
		End Set
	End Property

	Property _TSTaeda As Date
		Get
			Return m_TSTaeda
		End Get
		Set(value As Date)
			m_TSTaeda = value
		End Set
	End Property


	Property _Gruppen As String
		Get
			Return m_Gruppen
		End Get
		Set(value As String)
			m_Gruppen = value
		End Set
	End Property


	''' <summary>
	''' Shared lookup of ADsube for one ADadnr. Unlike Read_ADRESSE_Name it has no ADloek filter, so
	''' records flagged '*' are still found. Returns the first row's value, Nothing when nADadnr is
	''' 0 or no row exists, and an empty string after an error.
	''' </summary>
	Public Shared Function GetF_ADsube(ByVal nADadnr As Long, Optional ByVal nAmp As Boolean = False) As String

		Dim iSQL As String
		Dim cmd As OleDbCommand
		Dim rst As OleDbDataReader

		On Error GoTo Fehler

		' Exit Function returns the String default, Nothing, without touching the database.
		If nADadnr = 0 Then Exit Function

		' The Long is concatenated as a numeric literal: nADadnr = 1234 gives Select ADsube from
		' ADRESSE WHERE ADadnr = 1234;
		iSQL = "Select ADsube from ADRESSE WHERE ADadnr = " & nADadnr & ";"
		cmd = New OleDbCommand(iSQL, gCnn)
		rst = cmd.ExecuteReader

		' The body returns on its first pass, so at most one row is read and the loop acts as an
		' if-found check.
		While rst.Read

			Dim val As String

			val = CStr(CheckDBNull(rst("ADsube"), enumObjectType.StrType))

			' The reader is closed before Return, because the Close after the loop is skipped on
			' this path.
			rst.Close()
			Return val

		End While

		' Reached only when no row matched; Exit Function then yields Nothing.
		rst.Close()

		Exit Function

Fehler:
		If rst IsNot Nothing AndAlso Not rst.IsClosed Then rst.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_ADsube")
		' After an error the result is an empty string, unlike the Nothing returned for key 0 or a
		' missing row.
		Return ""

	End Function

	''' <summary>
	''' Same pattern as GetF_ADsube for the ADemail column, and likewise without the ADloek filter.
	''' Here a zero key, a missing row and an error all give Nothing, so callers test for Nothing
	''' rather than for an empty string.
	''' </summary>
	Public Shared Function GetF_ADemail(ByVal nADadnr As Long) As String

		Dim iSQL As String
		Dim cmd As OleDbCommand
		Dim rst As OleDbDataReader

		On Error GoTo Fehler

		If nADadnr = 0 Then Exit Function

		' For example, nADadnr = 42 produces Select ADemail from ADRESSE WHERE ADadnr = 42;
		iSQL = "Select ADemail from ADRESSE WHERE ADadnr = " & nADadnr & ";"
		cmd = New OleDbCommand(iSQL, gCnn)
		rst = cmd.ExecuteReader

		While rst.Read

			Dim val As String

			val = CStr(CheckDBNull(rst("ADemail"), enumObjectType.StrType))

			' Closing here releases the reader on gCnn before the early return skips the Close
			' below.
			rst.Close()
			Return val

		End While

		rst.Close()

		Exit Function

Fehler:
		If rst IsNot Nothing AndAlso Not rst.IsClosed Then rst.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_ADemail")
		' The message box has already reported the error, and the caller gets Nothing just as for
		' a missing row.
		Return Nothing

	End Function

#End Region

End Class
