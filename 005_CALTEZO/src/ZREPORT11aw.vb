' Holds one row of the ZREPORT11aw table: project and unit descriptions, buyer and investor,
' areas, contract and handover dates, planned and actual revenue, tax rates and amounts, costs and
' gross profit figures. Delete removes rows by project number alone. Insert writes all 33 fields
' as one row through positional OleDb parameters on gCnn. Before binding, text fields are
' coalesced to empty strings, Decimal fields go through StrFld, and the Long and Date fields go
' through CStr.
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT11aw
    ''' <summary>
    ''' One backing field per column of ZREPORT11aw, declared in the same order as the insert's
    ''' column list, 33 in all.
    ''' </summary>
    Private mProjekt As Long
    Private mBezeichnung As String
    Private mProjektcode As String
    Private mProjektart As String
    Private mLand As String
    Private mEinheit As String
    Private mEinheitenartCode As String
    Private mEinheitenart As String
    Private mGeschoss As String
    Private mKäufer As String
    Private mFläche As Decimal
    Private mNutzwert As Decimal
    Private mDatumVertrag As Date
    Private mDatumÜbergabe As Date
    Private mAnleger As String
    Private mVerteilungsschlüssel As Decimal
    Private mErlösPlan As Decimal
    Private mErlösIst As Decimal
    Private mMehrMinderkosten As Decimal
    Private mErlösIstAnteilig As Decimal
    Private mErlösOffen As Decimal
    Private mAnteilOption As Decimal
    Private mVorsteuerProzent As Decimal
    Private mVorsteuer As Decimal
    Private mMwstProzent As Decimal
    Private mMwSt As Decimal
    Private mKorrekturAnleger As Decimal
    Private mGesamtkosten As Decimal
    Private mRohertrag As Decimal
    Private mRohertragOffen As Decimal
    Private mRohertragübergeben As Decimal
    Private mGrundanteil As Decimal
    Private mDatumAktualisierung As Date

    ''' <summary>
    ''' Removes every row with this Projekt, whatever its Einheit or other values, so all unit rows
    ''' of the project go at once.
    ''' </summary>
    Function Delete_ZREPORT11aw(mZREPORT11aw As ZREPORT11aw) As Boolean
        On Error GoTo Err_Del
        Dim Command As OleDb.OleDbCommand

        Dim sSql = "DELETE FROM ZREPORT11aw WHERE Projekt = " & mZREPORT11aw.Projekt
        Command = New OleDb.OleDbCommand(sSql, gCnn)

        If Not syFunktionen.OleCommand(Command, "ZREPORT11aw") Then
            Return False
        End If
        ' Returning here keeps success from running into the Err_Del handler below.
        Return True

Err_Del:
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Delete_ZREPORT11aw")
        Return False
    End Function

    Function Insert_ZREPORT11aw(mZREPORT11aw As ZREPORT11aw) As Boolean
        On Error GoTo Err_Insert

        Dim Command As OleDb.OleDbCommand
        ' The 33 column names match 33 placeholders, three rows of ten plus three. Adding a column
        ' means adding a name here, a ? and a parameter at the same position below.
        Dim sSql = "INSERT INTO ZREPORT11aw (Projekt, Bezeichnung, Projektcode, Projektart, Land, " &
           "Einheit, EinheitenartCode, Einheitenart, Geschoss ,Käufer, Fläche, Nutzwert, DatumVertrag, " &
           "DatumÜbergabe, Anleger, Verteilungsschlüssel, ErlösPlan, ErlösIST, " &
           "MehrMinderkosten, ErlösISTanteilig, ErlösOffen, AnteilOption, VorsteuerProzent, " &
           "Vorsteuer, MwStProzent, MwSt, KorrekturAnleger, Gesamtkosten, Rohertrag, " &
           "RohertragOffen, RohertragÜbergeben, Grundanteil, DatumAktualisierung)" & "VALUES (" &
           "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
           "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
           "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
           "?, ?, ?)"

        Command = New OleDb.OleDbCommand(sSql, gCnn)
        ' Parameter names are labels only, spelled with ae, oe and ue. OleDb binds by position, so
        ' this order must follow the column list exactly.
        With Command.Parameters
            ' Projekt is a Long and is sent as its CStr text.
            .AddWithValue("@Projekt", CStr(mZREPORT11aw.Projekt))
            .AddWithValue("@Bezeichnung", If(mZREPORT11aw.Bezeichnung, ""))
            .AddWithValue("@Projektcode", If(mZREPORT11aw.Projektcode, ""))
            .AddWithValue("@Projektart", If(mZREPORT11aw.Projektart, ""))
            .AddWithValue("@Land", If(mZREPORT11aw.Land, ""))
            .AddWithValue("@Einheit", If(mZREPORT11aw.Einheit, ""))
            .AddWithValue("@EinheitenartCode", If(mZREPORT11aw.EinheitenartCode, ""))
            .AddWithValue("@Einheitenart", If(mZREPORT11aw.Einheitenart, ""))
            .AddWithValue("@Geschoss", If(mZREPORT11aw.Geschoss, ""))
            .AddWithValue("@Kaeufer", If(mZREPORT11aw.Käufer, ""))
            ' Fläche is the 11th value. Like every Decimal here, it goes through StrFld, and If
            ' substitutes an empty string when StrFld returns Nothing.
            .AddWithValue("@Flaeche", If(StrFld(mZREPORT11aw.Fläche), ""))
            .AddWithValue("@Nutzwert", If(StrFld(mZREPORT11aw.Nutzwert), ""))
            ' Dates are sent as CStr text in the current culture's format, so an unset Date still
            ' produces text rather than NULL.
            .AddWithValue("@DatumVertrag", CStr(mZREPORT11aw.Datumvertrag))
            .AddWithValue("@DatumUebergabe", CStr(mZREPORT11aw.DatumÜbergabe))
            .AddWithValue("@Anleger", If(mZREPORT11aw.Anleger, ""))
            ' Verteilungsschlüssel is the 16th value, followed by the revenue figures at positions
            ' 17 to 21.
            .AddWithValue("@Verteilungsschluessel", If(StrFld(mZREPORT11aw.Verteilungsschlüssel), ""))
            .AddWithValue("@ErloesPlan", If(StrFld(mZREPORT11aw.ErlösPlan), ""))
            .AddWithValue("@ErloesIst", If(StrFld(mZREPORT11aw.ErlösIst), ""))
            .AddWithValue("@MehrMinderkosten", If(StrFld(mZREPORT11aw.MehrMinderkosten), ""))
            .AddWithValue("@ErloesIstAnteilig", If(StrFld(mZREPORT11aw.ErlösIstAnteilig), ""))
            .AddWithValue("@ErloesOffen", If(StrFld(mZREPORT11aw.ErlösOffen), ""))
            .AddWithValue("@AnteilOption", If(StrFld(mZREPORT11aw.AnteilOption), ""))
            ' VorsteuerProzent and MwstProzent, at positions 23 and 25, each come directly before
            ' their amounts.
            .AddWithValue("@VorsteuerProzent", If(StrFld(mZREPORT11aw.VorsteuerProzent), ""))
            .AddWithValue("@Vorsteuer", If(StrFld(mZREPORT11aw.Vorsteuer), ""))
            .AddWithValue("@MwstProzent", If(StrFld(mZREPORT11aw.MwstProzent), ""))
            .AddWithValue("@MwSt", If(StrFld(mZREPORT11aw.MwSt), ""))
            .AddWithValue("@KorrekturAnleger", If(StrFld(mZREPORT11aw.KorrekturAnleger), ""))
            .AddWithValue("@Gesamtkosten", If(StrFld(mZREPORT11aw.Gesamtkosten), ""))
            .AddWithValue("@Rohertrag", If(StrFld(mZREPORT11aw.Rohertrag), ""))
            .AddWithValue("@RohertragOffen", If(StrFld(mZREPORT11aw.RohertragOffen), ""))
            .AddWithValue("@RohertragUebergeben", If(StrFld(mZREPORT11aw.RohertragÜbergeben), ""))
            .AddWithValue("@Grundanteil", If(StrFld(mZREPORT11aw.Grundanteil), ""))
            ' The last of the 33 values reads the DatumAktualsiierung property, which holds the
            ' DatumAktualisierung column.
            .AddWithValue("@DatumAktualisierung", CStr(mZREPORT11aw.DatumAktualsiierung))
        End With

        If Not syFunktionen.OleCommand(Command, "ZREPORT11aw") Then
            Return False
        End If
        Return True

Err_Insert:
        ' DupKeyError recognises a duplicate key from the message text, and that case gets a
        ' specific message. Any other error shows number and description. Both paths return False.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Insert ZREPORT11aw")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description,
               vbOKOnly + vbCritical +
               vbApplicationModal + vbDefaultButton1, "Fehler in Insert ZREPORT11aw")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Project number: the only column Delete filters on and the first insert value.
    ''' </summary>
    Property Projekt As Long
        Get
            Return mProjekt
        End Get
        Set(value As Long)
            mProjekt = value
        End Set
    End Property

    Property Bezeichnung As String
        Get
            Return mBezeichnung
        End Get
        Set(value As String)
            mBezeichnung = value
        End Set
    End Property

    Property Projektcode As String
        Get
            Return mProjektcode
        End Get
        Set(value As String)
            mProjektcode = value
        End Set
    End Property

    Property Projektart As String
        Get
            Return mProjektart
        End Get
        Set(value As String)
            mProjektart = value
        End Set
    End Property

    Property Land As String
        Get
            Return mLand
        End Get
        Set(value As String)
            mLand = value
        End Set
    End Property

    Property Einheit As String
        Get
            Return mEinheit
        End Get
        Set(value As String)
            mEinheit = value
        End Set
    End Property

    Property EinheitenartCode As String
        Get
            Return mEinheitenartCode
        End Get
        Set(value As String)
            mEinheitenartCode = value
        End Set
    End Property

    Property Einheitenart As String
        Get
            Return mEinheitenart
        End Get
        Set(value As String)
            mEinheitenart = value
        End Set
    End Property

    Property Geschoss As String
        Get
            Return mGeschoss
        End Get
        Set(value As String)
            mGeschoss = value
        End Set
    End Property

    ''' <summary>
    ''' Buyer text, the tenth insert value, coalesced to an empty string when Nothing.
    ''' </summary>
    Property Käufer As String
        Get
            Return mKäufer
        End Get
        Set(value As String)
            mKäufer = value
        End Set
    End Property

    ''' <summary>
    ''' Area value; with Nutzwert, one of the two Decimal values inserted right after Käufer.
    ''' </summary>
    Property Fläche As Decimal
        Get
            Return mFläche
        End Get
        Set(value As Decimal)
            mFläche = value
        End Set
    End Property

    Property Nutzwert As Decimal
        Get
            Return mNutzwert
        End Get
        Set(value As Decimal)
            mNutzwert = value
        End Set
    End Property

    ''' <summary>
    ''' The property is cased differently from mDatumVertrag, but VB names are case-insensitive.
    ''' Insert reads Datumvertrag for the 13th value.
    ''' </summary>
    Property Datumvertrag As Date
        Get
            Return mDatumVertrag
        End Get
        Set(value As Date)
            mDatumVertrag = value
        End Set
    End Property

    ''' <summary>
    ''' Handover date, the 14th value, sent as CStr text like the other dates.
    ''' </summary>
    Property DatumÜbergabe As Date
        Get
            Return mDatumÜbergabe
        End Get
        Set(value As Date)
            mDatumÜbergabe = value
        End Set
    End Property

    Property Anleger As String
        Get
            Return mAnleger
        End Get
        Set(value As String)
            mAnleger = value
        End Set
    End Property

    Property Verteilungsschlüssel As Decimal
        Get
            Return mVerteilungsschlüssel
        End Get
        Set(value As Decimal)
            mVerteilungsschlüssel = value
        End Set
    End Property

    ''' <summary>
    ''' ErlösPlan, ErlösIst, MehrMinderkosten, ErlösIstAnteilig and ErlösOffen fill positions 17 to
    ''' 21 in that order.
    ''' </summary>
    Property ErlösPlan As Decimal
        Get
            Return mErlösPlan
        End Get
        Set(value As Decimal)
            mErlösPlan = value
        End Set
    End Property

    Property ErlösIst As Decimal
        Get
            Return mErlösIst
        End Get
        Set(value As Decimal)
            mErlösIst = value
        End Set
    End Property

    Property MehrMinderkosten As Decimal
        Get
            Return mMehrMinderkosten
        End Get
        Set(value As Decimal)
            mMehrMinderkosten = value
        End Set
    End Property

    Property ErlösIstAnteilig As Decimal
        Get
            Return mErlösIstAnteilig
        End Get
        Set(value As Decimal)
            mErlösIstAnteilig = value
        End Set
    End Property

    Property ErlösOffen As Decimal
        Get
            Return mErlösOffen
        End Get
        Set(value As Decimal)
            mErlösOffen = value
        End Set
    End Property

    Property AnteilOption As Decimal
        Get
            Return mAnteilOption
        End Get
        Set(value As Decimal)
            mAnteilOption = value
        End Set
    End Property

    Property VorsteuerProzent As Decimal
        Get
            Return mVorsteuerProzent
        End Get
        Set(value As Decimal)
            mVorsteuerProzent = value
        End Set
    End Property

    Property Vorsteuer As Decimal
        Get
            Return mVorsteuer
        End Get
        Set(value As Decimal)
            mVorsteuer = value
        End Set
    End Property

    Property MwstProzent As Decimal
        Get
            Return mMwstProzent
        End Get
        Set(value As Decimal)
            mMwstProzent = value
        End Set
    End Property

    ''' <summary>
    ''' MwSt amount, the 26th value, directly after MwstProzent.
    ''' </summary>
    Property MwSt As Decimal
        Get
            Return mMwSt
        End Get
        Set(value As Decimal)
            mMwSt = value
        End Set
    End Property

    Property KorrekturAnleger As Decimal
        Get
            Return mKorrekturAnleger
        End Get
        Set(value As Decimal)
            mKorrekturAnleger = value
        End Set
    End Property

    ''' <summary>
    ''' Gesamtkosten and Rohertrag are the 28th and 29th values.
    ''' </summary>
    Property Gesamtkosten As Decimal
        Get
            Return mGesamtkosten
        End Get
        Set(value As Decimal)
            mGesamtkosten = value
        End Set
    End Property

    Property Rohertrag As Decimal
        Get
            Return mRohertrag
        End Get
        Set(value As Decimal)
            mRohertrag = value
        End Set
    End Property

    Property RohertragOffen As Decimal
        Get
            Return mRohertragOffen
        End Get
        Set(value As Decimal)
            mRohertragOffen = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mRohertragübergeben; this is the 31st insert value.
    ''' </summary>
    Property RohertragÜbergeben As Decimal
        Get
            Return mRohertragübergeben
        End Get
        Set(value As Decimal)
            mRohertragübergeben = value
        End Set
    End Property

    Property Grundanteil As Decimal
        Get
            Return mGrundanteil
        End Get
        Set(value As Decimal)
            mGrundanteil = value
        End Set
    End Property

    ''' <summary>
    ''' Spelled DatumAktualsiierung, but it stores mDatumAktualisierung and feeds the
    ''' DatumAktualisierung column. Insert uses this spelling, so a rename must change both places.
    ''' </summary>
    Property DatumAktualsiierung As Date
        Get
            Return mDatumAktualisierung
        End Get
        Set(value As Date)
            mDatumAktualisierung = value
        End Set
    End Property

End Class
