' Collects one flat record of merge data and writes it as a row of the MISCHEN table over the
' shared connection gCnnT, optionally copying part of it into the I3 table. The record is an
' instance of this class. Its properties fall into groups: the underscore-prefixed user, _GF, _KV
' and _TST values, and the AD address values, each backed by a private field of the same stem.
' Delete_MISCHEN removes the rows whose miUSER equals gWinUser and, when gI3misch is set, empties
' I3. Insert_MISCHEN reads every property of the instance it is given and binds them by position
' into one INSERT. When gI3misch is set, it also builds an I3 object from some of the address
' fields and calls its Insert_I3. Both methods report failure with a message box and a False
' result instead of throwing.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Every property is a plain get/set over its private field, with no validation or conversion, so
''' whatever the caller assigns, including Nothing for strings, reaches the insert as it is.
''' Insert_MISCHEN is an instance method but reads only its argument, so one instance can be used to
''' save another, or itself.
''' </summary>
Public Class MISCHEN
    ''' <summary>
    ''' Backing fields for the underscore-prefixed address, fax, Anrede and Benutzer properties; any
    ''' string left unset stays Nothing and Insert_MISCHEN writes it as an empty string.
    ''' </summary>
    Private m_Adresse As String
    Private m_AdresseFax As String
    Private m_NameFirma As String
    Private m_Faxnr As String
    Private m_Anrede As String
    Private m_Benutzer As String
    Private m_BenutzerKurz As String
    Private m_BenutzerSignatur As String
    Private m_BenutzerFür As String
    Private m_BenutzerFürKurz As String
    Private m_BenutzerFürSignatur As String

    ''' <summary>
    ''' All _KV backing fields are String, including m_KVdatum and m_KVübergabeZeit, so they are
    ''' bound through AddWithValue as text and never get the explicit date typing that Date values
    ''' receive.
    ''' </summary>
    Private m_KVvertragsart As String
    Private m_KVdatum As String
    Private m_KVgrundbuch As String
    Private m_KVübergabe As String
    Private m_KVübergabeZeit As String
    Private m_KVtops As String
    Private m_KVtop1 As String
    Private m_KVtop2 As String
    Private m_KVtop3 As String
    Private m_KVtop4 As String
    Private m_KVtop1art As String
    Private m_KVtop2art As String
    Private m_KVtop3art As String
    Private m_KVtop4art As String
    Private m_KVkäufer As String
    Private m_KVanschrift As String
    Private m_KVtelefon As String
    Private m_KVqrcode As String

    ''' <summary>
    ''' The _GF and _TST fields mix Long, Date and String; a Long never assigned is 0 and a Date
    ''' never assigned is Date.MinValue (1 January 0001), and both defaults are inserted as they
    ''' are, because Insert_MISCHEN only replaces Nothing.
    ''' </summary>
    Private m_GFnummer As Long
    Private m_GFdatum As Date
    Private m_GFbezeichnung As String
    Private m_GFsort As String
    Private m_GFprojektnummer As Long
    Private m_GFprojektcode As String
    Private m_GFprojekt As String
    Private m_GFprojektStrasse As String
    Private m_GFprojektOrt As String
    Private m_TSTprojektnummer As Long
    Private m_TSTeinheitennr As String
    Private m_TSTerstkontakt As Date
    Private m_TSTbemerkung As String
    Private m_TSTdatum As Date

    ''' <summary>
    ''' Backing fields for the AD properties, whose names match the AD column names in the INSERT
    ''' one to one; the fields ending in Text are stored next to the fields of the same stem, e.g.
    ''' ADanrede and ADanredeText are two separate columns.
    ''' </summary>
    Private mADanredeText As String
    Private mADtitelText As String
    Private mADtitelVor As String
    Private mADtitelNach As String
    Private mADtitelBText As String
    Private mADfamstandText As String
    Private mADstaatsbText As String
    Private mADfunktionText As String
    Private mADquelleText As String
    Private mADadnr As Long
    Private mADadtype As String
    Private mADanrede As String
    Private mADtitel As String
    Private mADtitelB As String
    Private mADznf1 As String
    Private mADvnf2 As String
    Private mADsube As String
    Private mADstrasse As String
    Private mADstrobjekt As String
    Private mADland As String
    Private mADplz As String
    Private mADort As String
    Private mADzuskennz As String
    ''' <summary>
    ''' Boolean, so it defaults to False and is bound as a Boolean value, never replaced by an empty
    ''' string.
    ''' </summary>
    Private mADnomail As Boolean
    Private mADfunktion As String
    Private mADquelle As String
    Private mADledname As String
    Private mADberuf As String
    Private mADtelp As String
    Private mADfaxp As String
    Private mADtelf As String
    Private mADfaxf As String
    Private mADsipnr As String
    Private mADmobil1 As String
    Private mADmobil2 As String
    Private mADgebdatum As Date
    Private mADfamstand As String
    Private mADstaatsb As String
    Private mADemail As String
    Private mADinternet As String
    Private mADfadnr As Long
    Private mADbemerkung As String
    Private mADbankblz As String
    Private mADbank As String
    Private mADbankbic As String
    Private mADbankkonto As String
    Private mADbankiban As String
    Private mADfinummer As String
    Private mADuid As String
    Private mADloek As String
    Private mADaeda As Date
    Private mADaeuser As String
    Private mADerda As Date
    Private mADeruser As String

    ''' <summary>
    ''' Value for the miUSER column, the only column Delete_MISCHEN filters on.
    ''' </summary>
    Private _miUSER As String

    ''' <summary>
    ''' Clears the stored merge rows: first the MISCHEN rows whose miUSER equals gWinUser, then,
    ''' only if gI3misch is True, every row of I3. The two deletes are separate commands with no
    ''' transaction in this method, so if the I3 delete fails, MISCHEN has already been cleared and
    ''' the method still returns False.
    ''' </summary>
    Public Function Delete_MISCHEN() As Boolean

        ' Any runtime error, including one raised inside OleCommand, jumps to L0, which shows the
        ' message and returns False.
        On Error GoTo L0

        Dim CMD As OleDbCommand
        Dim strSQL As String

        strSQL = "DELETE FROM MISCHEN where miUSER = ?"

        CMD = New OleDbCommand(strSQL, gCnnT)
        ' OleDb binds ? placeholders by position, so the parameter name does not matter; with
        ' gWinUser Nothing the value becomes an empty string, which removes only rows whose miUSER
        ' is an empty string and not rows where it is NULL.
        CMD.Parameters.AddWithValue("?", If(gWinUser, ""))

        ' A False result from OleCommand stops here, so the I3 delete is not attempted.
        If Not OleCommand(CMD, "MISCHEN") Then Return False

        ' With gI3misch False, the MISCHEN delete alone counts as success.
        If Not gI3misch Then Return True

        ' Unlike the MISCHEN delete, this statement has no user filter and removes every I3 row.
        strSQL = "DELETE FROM I3"

        CMD = New OleDbCommand(strSQL, gCnnT)

        If Not OleCommand(CMD, "I3") Then Return False

        Return True

L0:

        ' The caption names this method so the message can be told apart from the one
        ' Insert_MISCHEN shows.
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Delete_MISCHEN")
        Return False
    End Function

    ''' <summary>
    ''' Writes one MISCHEN row from the properties of mMISCHEN (not of Me) and, when gI3misch is
    ''' True, one I3 row built from it. Returns False if OleCommand reports failure or any runtime
    ''' error occurs. Otherwise returns True once the MISCHEN row is written and, if enabled,
    ''' Insert_I3 has been called.
    ''' </summary>
    Public Function Insert_MISCHEN(mMISCHEN As MISCHEN) As Boolean

        ' Errors anywhere below, including in the I3 mapping, land at L0; an error after the
        ' MISCHEN insert succeeded therefore returns False although the row already exists.
        On Error GoTo L0

        Dim CMD As OleDbCommand
        Dim strSQL As String

        ' The column list names 97 columns over 14 lines, and VALUES has 97 placeholders in the
        ' same grouping (5, 6, 7, 2, 12, 6, 5, 7, 7, 7, 10, 7, 3, 13). To add or move a column,
        ' change the column list, the placeholders and the values array at the same position,
        ' because nothing matches them by name.
        strSQL = "INSERT INTO MISCHEN (_Adresse, _AdresseFax, _NameFirma, _Faxnr, _Anrede, " &
            "_Benutzer, _BenutzerKurz, _BenutzerSignatur, _BenutzerFür, _BenutzerFürKurz, _BenutzerFürSignatur, " &
            "_GFnummer, _GFdatum, _GFbezeichnung, _GFsort,_GFprojektnummer,_GFprojektcode,_GFprojekt, " &
            "_GFprojektStrasse, _GFprojektOrt, " &
            "_KVvertragsart, _KVtops, _KVtop1, _KVtop2, _KVtop3, _KVtop4, _KVtop1art, _KVtop2art, _KVtop3art, _KVtop4art, _KVdatum, _KVübergabe, " &
            "_KVübergabezeit, _KVgrundbuch, _KVkäufer, _KVanschrift, _KVtelefon, _KVqrcode, " &
            "_TSTprojektnummer, _TSTeinheitennr, _TSTerstkontakt, _TSTbemerkung, _TSTdatum, " &
            "ADadnr, ADadtype, ADanrede, ADanredeText, ADtitel, ADtitelText, ADtitelVor, " &
            "ADtitelNach, ADtitelB, ADtitelBText, ADznf1, ADvnf2, ADsube, ADstrasse, " &
            "ADstrobjekt, ADland, ADplz, ADort, ADzuskennz, ADfunktion, ADfunktionText, " &
            "ADquelle, ADquelleText, ADnomail, ADledname, ADberuf, ADtelp, ADfaxp, ADtelf, ADfaxf, ADsipnr, " &
            "ADmobil1, ADmobil2, ADgebdatum, ADfamstand, ADfamstandText, ADstaatsb, ADstaatsbText, " &
            "ADemail, ADinternet, ADfadnr, " &
            "ADbemerkung, ADbankblz, ADbank, ADbankbic, ADbankkonto, ADbankiban, ADfinummer, ADuid, ADaeda, ADaeuser, ADerda, ADeruser, miUSER) " &
            "VALUES (" &
            "?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        ' The array order is the binding order. The 12th element, mMISCHEN._GFnummer, fills the
        ' 12th ? and so the 12th column, _GFnummer. Reading the properties boxes Long, Boolean and
        ' Date values, so those elements are never Nothing; only String elements can be.
        Dim values As Object() = {
            mMISCHEN._Adresse, mMISCHEN._AdresseFax, mMISCHEN._NameFirma, mMISCHEN._Faxnr, mMISCHEN._Anrede,
            mMISCHEN._Benutzer, mMISCHEN._BenutzerKurz, mMISCHEN._BenutzerSignatur, mMISCHEN._BenutzerFür, mMISCHEN._BenutzerFürKurz, mMISCHEN._BenutzerFürSignatur,
            mMISCHEN._GFnummer, mMISCHEN._GFdatum, mMISCHEN._GFbezeichnung, mMISCHEN._GFsort, mMISCHEN._GFprojektnummer, mMISCHEN._GFprojektcode, mMISCHEN._GFprojekt,
            mMISCHEN._GFprojektStrasse, mMISCHEN._GFprojektOrt,
            mMISCHEN._KVvertragsart, mMISCHEN._KVtops, mMISCHEN._KVtop1, mMISCHEN._KVtop2, mMISCHEN._KVtop3, mMISCHEN._KVtop4, mMISCHEN._KVtop1art, mMISCHEN._KVtop2art, mMISCHEN._KVtop3art, mMISCHEN._KVtop4art, mMISCHEN._KVdatum, mMISCHEN._KVübergabe,
            mMISCHEN._KVübergabezeit, mMISCHEN._KVgrundbuch, mMISCHEN._KVkäufer, mMISCHEN._KVanschrift, mMISCHEN._KVtelefon, mMISCHEN._KVqrcode,
            mMISCHEN._TSTprojektnummer, mMISCHEN._TSTeinheitennr, mMISCHEN._TSTerstkontakt, mMISCHEN._TSTbemerkung, mMISCHEN._TSTdatum,
            mMISCHEN.ADadnr, mMISCHEN.ADadtype, mMISCHEN.ADanrede, mMISCHEN.ADanredeText, mMISCHEN.ADtitel, mMISCHEN.ADtitelText, mMISCHEN.ADtitelVor,
            mMISCHEN.ADtitelNach, mMISCHEN.ADtitelB, mMISCHEN.ADtitelBText, mMISCHEN.ADznf1, mMISCHEN.ADvnf2, mMISCHEN.ADsube, mMISCHEN.ADstrasse,
            mMISCHEN.ADstrobjekt, mMISCHEN.ADland, mMISCHEN.ADplz, mMISCHEN.ADort, mMISCHEN.ADzuskennz, mMISCHEN.ADfunktion, mMISCHEN.ADfunktionText,
            mMISCHEN.ADquelle, mMISCHEN.ADquelleText, mMISCHEN.ADnomail, mMISCHEN.ADledname, mMISCHEN.ADberuf, mMISCHEN.ADtelp, mMISCHEN.ADfaxp, mMISCHEN.ADtelf, mMISCHEN.ADfaxf, mMISCHEN.ADsipnr,
            mMISCHEN.ADmobil1, mMISCHEN.ADmobil2, mMISCHEN.ADgebdatum, mMISCHEN.ADfamstand, mMISCHEN.ADfamstandText, mMISCHEN.ADstaatsb, mMISCHEN.ADstaatsbText,
            mMISCHEN.ADemail, mMISCHEN.ADinternet, mMISCHEN.ADfadnr,
            mMISCHEN.ADbemerkung, mMISCHEN.ADbankblz, mMISCHEN.ADbank, mMISCHEN.ADbankbic, mMISCHEN.ADbankkonto, mMISCHEN.ADbankiban, mMISCHEN.ADfinummer, mMISCHEN.ADuid, mMISCHEN.ADaeda, mMISCHEN.ADaeuser, mMISCHEN.ADerda, mMISCHEN.ADeruser,
            mMISCHEN.miUSER}

        CMD = New OleDbCommand(strSQL, gCnnT)
        ' Each element adds exactly one parameter in array order, which keeps the count at 97 to
        ' match the placeholders.
        For Each value As Object In values
            ' Boxed Date values get a parameter explicitly typed OleDbType.Date instead of the
            ' type AddWithValue would infer; an unassigned Date property arrives here as
            ' Date.MinValue and is bound as that date, not as NULL.
            If TypeOf value Is Date Then
                CMD.Parameters.Add("?", OleDbType.Date).Value = value
            Else
                ' If(value, "") turns Nothing, meaning an unset String, into an empty string. Long
                ' and Boolean values pass through unchanged: ADnomail False is bound as False and
                ' ADfadnr 0 as 0.
                CMD.Parameters.AddWithValue("?", If(value, ""))
            End If
        Next
        ' If the MISCHEN insert fails, no I3 row is built.
        If Not OleCommand(CMD, "MISCHEN") Then Return False

        If Not gI3misch Then Return True

        ' Only the ADRESSEN_ fields assigned below are set on the I3 object.
        Dim mI3 As New I3
        ' CStr turns the Long ADadnr into text, e.g. 4711 becomes "4711", and 0 when ADadnr was
        ' never set.
        mI3.ADRESSEN_KEY = CStr(mMISCHEN.ADadnr)
        mI3.ADRESSEN_ANR1 = mMISCHEN.ADanredeText
        mI3.ADRESSEN_ANR2 = ""   'wird eigt. nur bei den Geburtstagen genutzt.

        ' Len of Nothing is 0 in VB, so an unset ADstrobjekt takes the Else branch. With
        ' ADstrobjekt "X" and ADstrasse "Y", ANSP gets "Y" and STRA gets "X"; with ADstrobjekt
        ' empty, ANSP is "" and STRA gets "Y".
        If Len(mMISCHEN.ADstrobjekt) > 0 Then
            mI3.ADRESSEN_ANSP = mMISCHEN.ADstrasse
            mI3.ADRESSEN_STRA = mMISCHEN.ADstrobjekt
        Else
            mI3.ADRESSEN_ANSP = ""
            mI3.ADRESSEN_STRA = mMISCHEN.ADstrasse
        End If
        ' BANR and FAX come from the record-level _Anrede and _Faxnr, not from ADanrede, ADfaxf or
        ' ADfaxp, so I3 gets whatever the caller put into those underscore-prefixed properties.
        mI3.ADRESSEN_BANR = mMISCHEN._Anrede
        mI3.ADRESSEN_FAX = mMISCHEN._Faxnr
        mI3.ADRESSEN_LAND = mMISCHEN.ADland
        mI3.ADRESSEN_NAM1 = mMISCHEN.ADznf1
        mI3.ADRESSEN_NAM2 = mMISCHEN.ADvnf2
        mI3.ADRESSEN_ORT = mMISCHEN.ADort
        mI3.ADRESSEN_PLZ = mMISCHEN.ADplz
        ' ADtelf feeds the TELFIR field and ADtelp the TELPRI field; the two are not
        ' interchangeable here.
        mI3.ADRESSEN_TELFIR = mMISCHEN.ADtelf
        mI3.ADRESSEN_TELPRI = mMISCHEN.ADtelp
        ' Only ADmobil2 is passed on; ADmobil1 does not reach I3.
        mI3.ADRESSEN_TELMOB = mMISCHEN.ADmobil2
        ' ADRESSEN_TITEL, like ADRESSEN_ANR1, takes the Text variant of the AD value rather than
        ' ADtitel or ADanrede.
        mI3.ADRESSEN_TITEL = mMISCHEN.ADtitelText
        ' The Boolean result of Insert_I3 is not examined, so the method returns True once that
        ' call returns; an error that escapes Insert_I3 still jumps to L0.
        mI3.Insert_I3(mI3)
        Return True

L0:

        ' DupKeyError checks the error description to choose between the two messages; both
        ' branches return False, so the result alone does not show whether the key was a
        ' duplicate.
        If DupKeyError(Err().Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert MISCHEN")
            Return False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, vbCritical, "Fehler in Insert MISCHEN")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Written to the miUSER column by Insert_MISCHEN. Delete_MISCHEN matches on gWinUser, not on
    ''' this property, so it removes a row only if the value set here equals gWinUser.
    ''' </summary>
    Public Property miUSER() As String
        Get
            Return _miUSER
        End Get
        Set(value As String)
            _miUSER = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in the MISCHEN row only; neither _Adresse nor _AdresseFax is copied to I3.
    ''' </summary>
    Public Property _Adresse() As String
        Get
            Return m_Adresse
        End Get
        Set(value As String)
            m_Adresse = value
        End Set
    End Property

    Public Property _AdresseFax() As String
        Get
            Return m_AdresseFax
        End Get
        Set(value As String)
            m_AdresseFax = value
        End Set
    End Property

    Public Property _NameFirma() As String
        Get
            Return m_NameFirma
        End Get
        Set(value As String)
            m_NameFirma = value
        End Set
    End Property

    ''' <summary>
    ''' Besides its MISCHEN column, this value becomes ADRESSEN_FAX of the I3 row when gI3misch is
    ''' set.
    ''' </summary>
    Public Property _Faxnr() As String
        Get
            Return m_Faxnr
        End Get
        Set(value As String)
            m_Faxnr = value
        End Set
    End Property

    ''' <summary>
    ''' Besides its MISCHEN column, this value becomes ADRESSEN_BANR of the I3 row when gI3misch is
    ''' set.
    ''' </summary>
    Public Property _Anrede() As String
        Get
            Return m_Anrede
        End Get
        Set(value As String)
            m_Anrede = value
        End Set
    End Property

    ''' <summary>
    ''' The six _Benutzer properties fill positions 6 to 11 of the insert: _Benutzer, _BenutzerKurz,
    ''' _BenutzerSignatur, then the three Für variants in the same order.
    ''' </summary>
    Public Property _Benutzer() As String
        Get
            Return m_Benutzer
        End Get
        Set(value As String)
            m_Benutzer = value
        End Set
    End Property

    Public Property _BenutzerKurz() As String
        Get
            Return m_BenutzerKurz
        End Get
        Set(value As String)
            m_BenutzerKurz = value
        End Set
    End Property

    Public Property _BenutzerSignatur() As String
        Get
            Return m_BenutzerSignatur
        End Get
        Set(value As String)
            m_BenutzerSignatur = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from _Benutzer; each of the Für values has its own column and none is derived
    ''' from the plain _Benutzer values.
    ''' </summary>
    Public Property _BenutzerFür() As String
        Get
            Return m_BenutzerFür
        End Get
        Set(value As String)
            m_BenutzerFür = value
        End Set
    End Property

    Public Property _BenutzerFürKurz() As String
        Get
            Return m_BenutzerFürKurz
        End Get
        Set(value As String)
            m_BenutzerFürKurz = value
        End Set
    End Property

    Public Property _BenutzerFürSignatur() As String
        Get
            Return m_BenutzerFürSignatur
        End Get
        Set(value As String)
            m_BenutzerFürSignatur = value
        End Set
    End Property

    ''' <summary>
    ''' Long; bound as a number in MISCHEN and converted with CStr into ADRESSEN_KEY for I3.
    ''' </summary>
    Public Property ADadnr() As Long
        Get
            Return mADadnr
        End Get
        Set(value As Long)
            mADadnr = value
        End Set
    End Property

    Public Property ADadtype() As String
        Get
            Return mADadtype
        End Get
        Set(value As String)
            mADadtype = value
        End Set
    End Property

    Public Property ADanrede() As String
        Get
            Return mADanrede
        End Get
        Set(value As String)
            mADanrede = value
        End Set
    End Property

    ''' <summary>
    ''' Feeds ADRESSEN_ANR1 of the I3 row, while ADanrede itself goes only to MISCHEN.
    ''' </summary>
    Public Property ADanredeText() As String
        Get
            Return mADanredeText
        End Get
        Set(value As String)
            mADanredeText = value
        End Set
    End Property

    Public Property ADtitel() As String
        Get
            Return mADtitel
        End Get
        Set(value As String)
            mADtitel = value
        End Set
    End Property

    ''' <summary>
    ''' Feeds ADRESSEN_TITEL of the I3 row; ADtitel, ADtitelVor and ADtitelNach go only to MISCHEN.
    ''' </summary>
    Public Property ADtitelText() As String
        Get
            Return mADtitelText
        End Get
        Set(value As String)
            mADtitelText = value
        End Set
    End Property

    Public Property ADtitelVor() As String
        Get
            Return mADtitelVor
        End Get
        Set(value As String)
            mADtitelVor = value
        End Set
    End Property

    Public Property ADtitelNach() As String
        Get
            Return mADtitelNach
        End Get
        Set(value As String)
            mADtitelNach = value
        End Set
    End Property

    Public Property ADtitelB() As String
        Get
            Return mADtitelB
        End Get
        Set(value As String)
            mADtitelB = value
        End Set
    End Property

    Public Property ADtitelBText() As String
        Get
            Return mADtitelBText
        End Get
        Set(value As String)
            mADtitelBText = value
        End Set
    End Property

    ''' <summary>
    ''' Becomes ADRESSEN_NAM1 of the I3 row, as ADvnf2 becomes ADRESSEN_NAM2.
    ''' </summary>
    Public Property ADznf1() As String
        Get
            Return mADznf1
        End Get
        Set(value As String)
            mADznf1 = value
        End Set
    End Property

    Public Property ADvnf2() As String
        Get
            Return mADvnf2
        End Get
        Set(value As String)
            mADvnf2 = value
        End Set
    End Property

    Public Property ADsube() As String
        Get
            Return mADsube
        End Get
        Set(value As String)
            mADsube = value
        End Set
    End Property

    ''' <summary>
    ''' Where this value lands in I3 depends on ADstrobjekt: it goes to ADRESSEN_STRA when
    ''' ADstrobjekt is empty or Nothing, otherwise to ADRESSEN_ANSP.
    ''' </summary>
    Public Property ADstrasse() As String
        Get
            Return mADstrasse
        End Get
        Set(value As String)
            mADstrasse = value
        End Set
    End Property

    ''' <summary>
    ''' Only a non-empty value changes the I3 mapping: it then becomes ADRESSEN_STRA and pushes
    ''' ADstrasse into ADRESSEN_ANSP.
    ''' </summary>
    Public Property ADstrobjekt() As String
        Get
            Return mADstrobjekt
        End Get
        Set(value As String)
            mADstrobjekt = value
        End Set
    End Property

    Public Property ADland() As String
        Get
            Return mADland
        End Get
        Set(value As String)
            mADland = value
        End Set
    End Property

    ''' <summary>
    ''' String, so leading zeros are kept when it is written to MISCHEN and copied to ADRESSEN_PLZ.
    ''' </summary>
    Public Property ADplz() As String
        Get
            Return mADplz
        End Get
        Set(value As String)
            mADplz = value
        End Set
    End Property

    Public Property ADort() As String
        Get
            Return mADort
        End Get
        Set(value As String)
            mADort = value
        End Set
    End Property

    Public Property ADzuskennz() As String
        Get
            Return mADzuskennz
        End Get
        Set(value As String)
            mADzuskennz = value
        End Set
    End Property

    ''' <summary>
    ''' Bound as a Boolean through AddWithValue; since a Boolean is never Nothing, the empty-string
    ''' replacement never applies to it.
    ''' </summary>
    Public Property ADnomail() As Boolean
        Get
            Return mADnomail
        End Get
        Set(value As Boolean)
            mADnomail = value
        End Set
    End Property

    Public Property ADledname() As String
        Get
            Return mADledname
        End Get
        Set(value As String)
            mADledname = value
        End Set
    End Property

    Public Property ADberuf() As String
        Get
            Return mADberuf
        End Get
        Set(value As String)
            mADberuf = value
        End Set
    End Property

    Public Property ADtelp() As String
        Get
            Return mADtelp
        End Get
        Set(value As String)
            mADtelp = value
        End Set
    End Property

    Public Property ADfaxp() As String
        Get
            Return mADfaxp
        End Get
        Set(value As String)
            mADfaxp = value
        End Set
    End Property

    Public Property ADtelf() As String
        Get
            Return mADtelf
        End Get
        Set(value As String)
            mADtelf = value
        End Set
    End Property

    Public Property ADfaxf() As String
        Get
            Return mADfaxf
        End Get
        Set(value As String)
            mADfaxf = value
        End Set
    End Property

    Public Property ADsipnr() As String
        Get
            Return mADsipnr
        End Get
        Set(value As String)
            mADsipnr = value
        End Set
    End Property

    Public Property ADmobil1() As String
        Get
            Return mADmobil1
        End Get
        Set(value As String)
            mADmobil1 = value
        End Set
    End Property

    ''' <summary>
    ''' The only mobile number copied to I3, as ADRESSEN_TELMOB.
    ''' </summary>
    Public Property ADmobil2() As String
        Get
            Return mADmobil2
        End Get
        Set(value As String)
            mADmobil2 = value
        End Set
    End Property

    ''' <summary>
    ''' Date; when never set it holds Date.MinValue, and Insert_MISCHEN binds that value with
    ''' OleDbType.Date.
    ''' </summary>
    Public Property ADgebdatum() As Date
        Get
            Return mADgebdatum
        End Get
        Set(value As Date)
            mADgebdatum = value
        End Set
    End Property

    Public Property ADfamstand() As String
        Get
            Return mADfamstand
        End Get
        Set(value As String)
            mADfamstand = value
        End Set
    End Property

    Public Property ADfamstandText() As String
        Get
            Return mADfamstandText
        End Get
        Set(value As String)
            mADfamstandText = value
        End Set
    End Property

    Public Property ADstaatsb() As String
        Get
            Return mADstaatsb
        End Get
        Set(value As String)
            mADstaatsb = value
        End Set
    End Property

    Public Property ADstaatsbText() As String
        Get
            Return mADstaatsbText
        End Get
        Set(value As String)
            mADstaatsbText = value
        End Set
    End Property

    Public Property ADemail() As String
        Get
            Return mADemail
        End Get
        Set(value As String)
            mADemail = value
        End Set
    End Property

    Public Property ADinternet() As String
        Get
            Return mADinternet
        End Get
        Set(value As String)
            mADinternet = value
        End Set
    End Property

    ''' <summary>
    ''' Long, bound as a number; 0 when never set.
    ''' </summary>
    Public Property ADfadnr() As Long
        Get
            Return mADfadnr
        End Get
        Set(value As Long)
            mADfadnr = value
        End Set
    End Property

    Public Property ADbemerkung() As String
        Get
            Return mADbemerkung
        End Get
        Set(value As String)
            mADbemerkung = value
        End Set
    End Property

    Public Property ADbankblz() As String
        Get
            Return mADbankblz
        End Get
        Set(value As String)
            mADbankblz = value
        End Set
    End Property

    Public Property ADbank() As String
        Get
            Return mADbank
        End Get
        Set(value As String)
            mADbank = value
        End Set
    End Property

    Public Property ADbankbic() As String
        Get
            Return mADbankbic
        End Get
        Set(value As String)
            mADbankbic = value
        End Set
    End Property

    Public Property ADbankkonto() As String
        Get
            Return mADbankkonto
        End Get
        Set(value As String)
            mADbankkonto = value
        End Set
    End Property

    Public Property ADbankiban() As String
        Get
            Return mADbankiban
        End Get
        Set(value As String)
            mADbankiban = value
        End Set
    End Property

    Public Property ADfinummer() As String
        Get
            Return mADfinummer
        End Get
        Set(value As String)
            mADfinummer = value
        End Set
    End Property

    Public Property ADuid() As String
        Get
            Return mADuid
        End Get
        Set(value As String)
            mADuid = value
        End Set
    End Property

    Public Property ADquelle() As String
        Get
            Return mADquelle
        End Get
        Set(value As String)
            mADquelle = value
        End Set
    End Property

    Public Property ADquelleText() As String
        Get
            Return mADquelleText
        End Get
        Set(value As String)
            mADquelleText = value
        End Set
    End Property

    Public Property ADfunktion() As String
        Get
            Return mADfunktion
        End Get
        Set(value As String)
            mADfunktion = value
        End Set
    End Property

    Public Property ADfunktionText() As String
        Get
            Return mADfunktionText
        End Get
        Set(value As String)
            mADfunktionText = value
        End Set
    End Property

    Public Property ADloek() As String
        Get
            Return mADloek
        End Get
        Set(value As String)
            mADloek = value
        End Set
    End Property

    ''' <summary>
    ''' Date, like ADerda; both get the explicit OleDbType.Date binding in Insert_MISCHEN.
    ''' </summary>
    Public Property ADaeda() As Date
        Get
            Return mADaeda
        End Get
        Set(value As Date)
            mADaeda = value
        End Set
    End Property

    Public Property ADaeuser() As String
        Get
            Return mADaeuser
        End Get
        Set(value As String)
            mADaeuser = value
        End Set
    End Property

    Public Property ADerda() As Date
        Get
            Return mADerda
        End Get
        Set(value As Date)
            mADerda = value
        End Set
    End Property

    Public Property ADeruser() As String
        Get
            Return mADeruser
        End Get
        Set(value As String)
            mADeruser = value
        End Set
    End Property

    ''' <summary>
    ''' Long in the 12th position of the insert, the first of the _GF group.
    ''' </summary>
    Public Property _GFnummer() As Long
        Get
            Return m_GFnummer
        End Get
        Set(value As Long)
            m_GFnummer = value
        End Set
    End Property

    ''' <summary>
    ''' Date, so Insert_MISCHEN binds it with OleDbType.Date.
    ''' </summary>
    Public Property _GFdatum() As Date
        Get
            Return m_GFdatum
        End Get
        Set(value As Date)
            m_GFdatum = value
        End Set
    End Property

    Public Property _GFbezeichnung() As String
        Get
            Return m_GFbezeichnung
        End Get
        Set(value As String)
            m_GFbezeichnung = value
        End Set
    End Property

    Public Property _GFsort() As String
        Get
            Return m_GFsort
        End Get
        Set(value As String)
            m_GFsort = value
        End Set
    End Property

    Public Property _GFprojektnummer() As Long
        Get
            Return m_GFprojektnummer
        End Get
        Set(value As Long)
            m_GFprojektnummer = value
        End Set
    End Property

    Public Property _GFprojektcode() As String
        Get
            Return m_GFprojektcode
        End Get
        Set(value As String)
            m_GFprojektcode = value
        End Set
    End Property

    Public Property _GFprojekt() As String
        Get
            Return m_GFprojekt
        End Get
        Set(value As String)
            m_GFprojekt = value
        End Set
    End Property

    Public Property _GFprojektStrasse() As String
        Get
            Return m_GFprojektStrasse
        End Get
        Set(value As String)
            m_GFprojektStrasse = value
        End Set
    End Property

    Public Property _GFprojektOrt() As String
        Get
            Return m_GFprojektOrt
        End Get
        Set(value As String)
            m_GFprojektOrt = value
        End Set
    End Property

    Public Property _KVvertragsart() As String
        Get
            Return m_KVvertragsart
        End Get
        Set(value As String)
            m_KVvertragsart = value
        End Set
    End Property

    ''' <summary>
    ''' Although it holds a date by name, this is a String and is bound as text, unlike _GFdatum and
    ''' the _TST dates.
    ''' </summary>
    Public Property _KVdatum() As String
        Get
            Return m_KVdatum
        End Get
        Set(value As String)
            m_KVdatum = value
        End Set
    End Property

    Public Property _KVübergabe() As String
        Get
            Return m_KVübergabe
        End Get
        Set(value As String)
            m_KVübergabe = value
        End Set
    End Property

    ''' <summary>
    ''' VB identifiers ignore case, so m_KVübergabeZeit here is the same field declared with that
    ''' spelling; the column is _KVübergabezeit.
    ''' </summary>
    Public Property _KVübergabezeit() As String
        Get
            Return m_KVübergabeZeit
        End Get
        Set(value As String)
            m_KVübergabeZeit = value
        End Set
    End Property

    Public Property _KVgrundbuch() As String
        Get
            Return m_KVgrundbuch
        End Get
        Set(value As String)
            m_KVgrundbuch = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in its own column, independent of _KVtop1 to _KVtop4; nothing here builds one from
    ''' the others.
    ''' </summary>
    Public Property _KVtops() As String
        Get
            Return m_KVtops
        End Get
        Set(value As String)
            m_KVtops = value
        End Set
    End Property

    Public Property _KVtop1() As String
        Get
            Return m_KVtop1
        End Get
        Set(value As String)
            m_KVtop1 = value
        End Set
    End Property

    Public Property _KVtop2() As String
        Get
            Return m_KVtop2
        End Get
        Set(value As String)
            m_KVtop2 = value
        End Set
    End Property

    Public Property _KVtop3() As String
        Get
            Return m_KVtop3
        End Get
        Set(value As String)
            m_KVtop3 = value
        End Set
    End Property

    Public Property _KVtop4() As String
        Get
            Return m_KVtop4
        End Get
        Set(value As String)
            m_KVtop4 = value
        End Set
    End Property

    Public Property _KVtop1art() As String
        Get
            Return m_KVtop1art
        End Get
        Set(value As String)
            m_KVtop1art = value
        End Set
    End Property

    Public Property _KVtop2art() As String
        Get
            Return m_KVtop2art
        End Get
        Set(value As String)
            m_KVtop2art = value
        End Set
    End Property

    Public Property _KVtop3art() As String
        Get
            Return m_KVtop3art
        End Get
        Set(value As String)
            m_KVtop3art = value
        End Set
    End Property

    Public Property _KVtop4art() As String
        Get
            Return m_KVtop4art
        End Get
        Set(value As String)
            m_KVtop4art = value
        End Set
    End Property

    Public Property _KVkäufer() As String
        Get
            Return m_KVkäufer
        End Get
        Set(value As String)
            m_KVkäufer = value
        End Set
    End Property

    Public Property _KVanschrift() As String
        Get
            Return m_KVanschrift
        End Get
        Set(value As String)
            m_KVanschrift = value
        End Set
    End Property

    Public Property _KVtelefon() As String
        Get
            Return m_KVtelefon
        End Get
        Set(value As String)
            m_KVtelefon = value
        End Set
    End Property

    Public Property _KVqrcode() As String
        Get
            Return m_KVqrcode
        End Get
        Set(value As String)
            m_KVqrcode = value
        End Set
    End Property

    ''' <summary>
    ''' Long, bound as a number; 0 when never set.
    ''' </summary>
    Public Property _TSTprojektnummer() As Long
        Get
            Return m_TSTprojektnummer
        End Get
        Set(value As Long)
            m_TSTprojektnummer = value
        End Set
    End Property

    Public Property _TSTeinheitennr() As String
        Get
            Return m_TSTeinheitennr
        End Get
        Set(value As String)
            m_TSTeinheitennr = value
        End Set
    End Property

    ''' <summary>
    ''' Date, so Insert_MISCHEN binds it with OleDbType.Date, and Date.MinValue when never set.
    ''' </summary>
    Public Property _TSTerstkontakt() As Date
        Get
            Return m_TSTerstkontakt
        End Get
        Set(value As Date)
            m_TSTerstkontakt = value
        End Set
    End Property

    Public Property _TSTbemerkung() As String
        Get
            Return m_TSTbemerkung
        End Get
        Set(value As String)
            m_TSTbemerkung = value
        End Set
    End Property

    ''' <summary>
    ''' Date, the last value of the _TST group at position 43 of the insert, bound with
    ''' OleDbType.Date.
    ''' </summary>
    Public Property _TSTdatum() As Date
        Get
            Return m_TSTdatum
        End Get
        Set(value As Date)
            m_TSTdatum = value
        End Set
    End Property

End Class
