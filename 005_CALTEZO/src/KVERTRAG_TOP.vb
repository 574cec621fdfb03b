' Maps one row of the KVERTRAG_TOP table to an object and back, using the shared OLE DB connection
' gCnn. Insert, Update and Delete each build an SQL string with the numeric key parts concatenated
' into the text and the unit number bound as a positional ? parameter. Each then hands the command
' to OleCommand and turns its outcome into True or False. Update first reads the stored row
' through the three-key Read_KVERTRAG_TOP so that CheckAEDA can compare change timestamps before
' anything is written. A successful Insert also pushes a portal record for the same project and
' unit through WWW, and every method catches its own errors, shows them in a message box and
' reports False or Nothing.
Imports System
Imports System.Data.OleDb
Imports GCON
Imports System.Runtime.InteropServices

''' <summary>
''' Each instance holds one table row in the backing fields below, and the underscore-prefixed
''' properties at the end carry extra values that no SQL statement here reads or writes.
''' </summary>
Public Class KVERTRAG_TOP
    ''' <summary>
    ''' Contract number, project number and unit number together form the key in the WHERE clause of
    ''' Delete, Update and the three-argument Read; the two-argument Read uses only the last two.
    ''' </summary>
    Private mKVTvertragsnr As Long
    Private mKVTprojektnr As Long
    Private mKVTeinheitennr As String
    ''' <summary>
    ''' The four amounts are stored exactly as the caller sets them: nothing in this class derives
    ''' KVTmwst or KVTbrutto from KVTnetto and KVTmwstproz.
    ''' </summary>
    Private mKVTmwstproz As Decimal
    Private mKVTnetto As Decimal
    Private mKVTmwst As Decimal
    Private mKVTbrutto As Decimal
    ''' <summary>
    ''' After any Insert or Update this flag holds either "*" or a single space, because both
    ''' methods normalise it before writing.
    ''' </summary>
    Private mKVTloek As String
    ''' <summary>
    ''' Overwritten with Now() on every Insert and Update, and used by CheckAEDA in Update to
    ''' compare the stored row with the caller's copy.
    ''' </summary>
    Private mKVTaeda As Date
    Private mKVTaeuser As String
    ''' <summary>
    ''' Set only by Insert; Update writes back whatever creation stamp and user the caller's object
    ''' carries.
    ''' </summary>
    Private mKVTerda As Date
    Private mKVTeruser As String

    ''' <summary>
    ''' Removes the row matching the passed object's three key parts. The parameter has no declared
    ''' type, so its members are resolved late-bound at run time, and an object without them raises
    ''' an error that lands in Fehler.
    ''' </summary>
    Public Function Delete_KVERTRAG_TOP(ByVal mKVERTRAG_TOP) As Boolean
        'löschen aus DB-Tabelle KVERTRAG_TOP
        On Error GoTo Fehler

        ' The two Long key parts are concatenated into the statement text, while the unit number
        ' string is passed as the value of the ? placeholder rather than as part of the text.
        Dim mSQLstring As String = "DELETE FROM KVERTRAG_TOP WHERE KVTvertragsnr = " & mKVERTRAG_TOP.KVTvertragsnr & " AND KVTprojektnr = " & mKVERTRAG_TOP.KVTprojektnr & " AND KVTeinheitennr = ?"
        Dim mCmd As New OleDbCommand(mSQLstring, gCnn)
        ' Appending an empty string turns a Nothing unit number into "", so the parameter always
        ' carries a string; OLE DB binds ? placeholders by position, so the name given here plays
        ' no part in matching.
        mCmd.Parameters.AddWithValue("@KVTeinheitennr", mKVERTRAG_TOP.KVTeinheitennr & "")

        ' The outcome depends only on OleCommand's return value; no affected-row count is
        ' inspected here.
        If OleCommand(mCmd, "KVERTRAG_TOP") = False Then
            Return False
        Else
            Return True
        End If
' Reached only through On Error, because both Return statements above leave the function before
' execution could fall into this label.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_KVERTRAG_TOP")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column of the row identified by the object's three key parts, but only after
    ''' CheckAEDA accepts the stored change timestamp against the one the caller's object still
    ''' holds.
    ''' </summary>
    Public Function Update_KVERTRAG_TOP(ByVal mKVERTRAG_TOP) As Boolean
        'update in Datenbank Tabelle KVERTRAG_TOP
        Dim mKVERTRAG_TOPalt As New KVERTRAG_TOP
        Dim mSQLstring As String
        On Error GoTo Fehler
        ' Re-reads the current database row by the same three key values; this stored copy is used
        ' only for its change timestamp.
        mKVERTRAG_TOPalt = mKVERTRAG_TOPalt.Read_KVERTRAG_TOP(mKVERTRAG_TOP.KVTvertragsnr, mKVERTRAG_TOP.KVTprojektnr, mKVERTRAG_TOP.KVTeinheitennr)
        ' The private field of the freshly read copy is accessible here because it belongs to the
        ' same class; when CheckAEDA returns False, the method returns False without building or
        ' running any SQL.
        If Not CheckAEDA(mKVERTRAG_TOPalt.mKVTaeda, mKVERTRAG_TOP.KVTaeda) Then Return False

        ' Normalises the deletion flag so the column only receives "*" or a single space; for
        ' example "X" or "" is written as " ".
        If mKVERTRAG_TOP.KVTloek <> "*" Then mKVERTRAG_TOP.KVTloek = " "

        ' Every value except the unit number is wrapped in the delimiter held in gAZ, and the
        ' decimals pass through StrFld first. KVTaeda and KVTaeuser are stamped from Now() and
        ' gWinUser, while KVTerda and KVTeruser come from the caller's object, so the creation
        ' stamp stays intact only if the caller loaded it from a read.
        mSQLstring = "UPDATE KVERTRAG_TOP set " _
        & "KVTvertragsnr = " & gAZ & mKVERTRAG_TOP.KVTvertragsnr & gAZ & ", " _
        & "KVTprojektnr = " & gAZ & mKVERTRAG_TOP.KVTprojektnr & gAZ & ", " _
        & "KVTeinheitennr = ?, " _
        & "KVTmwstproz = " & gAZ & StrFld(mKVERTRAG_TOP.KVTmwstproz) & gAZ & ", " _
        & "KVTnetto = " & gAZ & StrFld(mKVERTRAG_TOP.KVTnetto) & gAZ & ", " _
        & "KVTmwst = " & gAZ & StrFld(mKVERTRAG_TOP.KVTmwst) & gAZ & ", " _
        & "KVTbrutto = " & gAZ & StrFld(mKVERTRAG_TOP.KVTbrutto) & gAZ & ", " _
        & "KVTloek = " & gAZ & mKVERTRAG_TOP.KVTloek & gAZ & ", " _
        & "KVTaeda = " & gAZ & Now() & gAZ & ", " _
        & "KVTaeuser = " & gAZ & gWinUser & gAZ & ", " _
        & "KVTerda = " & gAZ & mKVERTRAG_TOP.KVTerda & gAZ & ", " _
        & "KVTeruser = " & gAZ & mKVERTRAG_TOP.KVTeruser & gAZ & " " _
         & " WHERE KVTvertragsnr = " & mKVERTRAG_TOP.KVTvertragsnr & " AND KVTprojektnr = " & mKVERTRAG_TOP.KVTprojektnr & " AND KVTeinheitennr = ?"

        Dim mCmd As New OleDbCommand(mSQLstring, gCnn)
        ' The first ? is the SET value and the second the WHERE value, so these two calls must
        ' stay in this order. Both carry the same unit number, so this method cannot move a row to
        ' a different unit number.
        mCmd.Parameters.AddWithValue("@KVTeinheitennr", mKVERTRAG_TOP.KVTeinheitennr & "")
        mCmd.Parameters.AddWithValue("@KVTeinheitennrAlt", mKVERTRAG_TOP.KVTeinheitennr & "")

        If OleCommand(mCmd, "KVERTRAG_TOP") = False Then
            Return False
        Else
            Return True
        End If
' Any runtime error, including one from the preparatory read or from CheckAEDA, ends here with a
' message box and False.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_TOP")
        Return False
    End Function

    Public Function Insert_KVERTRAG_TOP(ByVal nKVERTRAG_TOP) As Boolean
        'DB Tabelle KVERTRAG_TOP füllen

        Dim nWWWf As WWW

        On Error GoTo Fehler

        ' Same flag normalisation as in Update: anything other than "*" is stored as a single
        ' space.
        If nKVERTRAG_TOP.KVTloek <> "*" Then nKVERTRAG_TOP.KVTloek = " "

        ' Unlike Update, both the change stamp and the creation stamp are set from Now() and
        ' gWinUser here, so any KVTaeda, KVTaeuser, KVTerda or KVTeruser values on the passed
        ' object are ignored.
        Dim nSQLstring As String = "INSERT INTO KVERTRAG_TOP (" _
                & "KVTvertragsnr, " _
                & "KVTprojektnr, " _
                & "KVTeinheitennr, " _
                & "KVTmwstproz, " _
                & "KVTnetto, " _
                & "KVTmwst, " _
                & "KVTbrutto, " _
                & "KVTloek, " _
                & "KVTaeda, " _
                & "KVTaeuser, " _
                & "KVTerda, " _
                & "KVTeruser" _
                & ") VALUES (" _
                & gAZ & nKVERTRAG_TOP.KVTvertragsnr & gAZ & ", " _
                & gAZ & nKVERTRAG_TOP.KVTprojektnr & gAZ & ", " _
                & "?, " _
                & gAZ & StrFld(nKVERTRAG_TOP.KVTmwstproz) & gAZ & ", " _
                & gAZ & StrFld(nKVERTRAG_TOP.KVTnetto) & gAZ & ", " _
                & gAZ & StrFld(nKVERTRAG_TOP.KVTmwst) & gAZ & ", " _
                & gAZ & StrFld(nKVERTRAG_TOP.KVTbrutto) & gAZ & ", " _
                & gAZ & nKVERTRAG_TOP.KVTloek & gAZ & ", " _
                & gAZ & Now() & gAZ & ", " _
                & gAZ & gWinUser & gAZ & ", " _
                & gAZ & Now() & gAZ & ", " _
                & gAZ & gWinUser & gAZ _
                & ")"

        Dim nCmd As New OleDbCommand(nSQLstring, gCnn)
        ' Only the unit number is bound as a parameter; it fills the single ? in the VALUES list.
        nCmd.Parameters.AddWithValue("@KVTeinheitennr", nKVERTRAG_TOP.KVTeinheitennr & "")

        If OleCommand(nCmd, "KVERTRAG_TOP") = False Then
            Return False
        Else
            ' The lower-case member names still resolve, because Visual Basic is case-insensitive
            ' and the argument is late-bound. The portal record is built with art "T" and the
            ' twenty-character portale string given here.
            nWWWf = New WWW With {.WWprojektnr = nKVERTRAG_TOP.kvtprojektnr, _
                .WWeinheitennr = nKVERTRAG_TOP.kvteinheitennr, _
                .WWart = "T", _
                .WWportale = "00000000000000000000"}
            ' The return value of Update_WWW_Portale is not examined, so Insert reports True once
            ' the row is written. If that call raises an error, control goes to Fehler instead and
            ' the method returns False, even though the row already exists.
            nWWWf.Update_WWW_Portale(nWWWf)
            Return True
        End If

Fehler:
        ' DupKeyError inspects only the error text. A match shows the dedicated duplicate-key
        ' message, and any other error shows its number and description; both paths return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_TOP")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_TOP")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the row identified by contract, project and unit number into a new instance. It
    ''' returns Nothing when no row matches or an error occurs, so callers must test for Nothing
    ''' before using the result.
    ''' </summary>
    Public Function Read_KVERTRAG_TOP(ByVal nKVTvertragsnr As Long, ByVal nKVTprojektnr As Long, ByVal nKVTeinheitennr As String) As KVERTRAG_TOP
        ' DB Tabelle KVERTRAG_TOP auslesen

        Dim nSQLCommand As OleDbCommand
        Dim nSQLstring As String
        Dim nSQLReader As OleDbDataReader

        Dim nKVERTRAG_TOP As New KVERTRAG_TOP

        On Error GoTo Fehler

        nSQLstring = "SELECT * FROM KVERTRAG_TOP WHERE KVTvertragsnr = " & nKVTvertragsnr & " AND KVTprojektnr = " & nKVTprojektnr & " AND KVTeinheitennr = ?"

        nSQLCommand = New OleDbCommand(nSQLstring, gCnn)
        nSQLCommand.Parameters.AddWithValue("@KVTeinheitennr", nKVTeinheitennr & "")
        nSQLReader = nSQLCommand.ExecuteReader()

        ' Read advances to the first row, and HasRows then tells whether the query returned
        ' anything; only that first row is copied.
        nSQLReader.Read()


        If nSQLReader.HasRows Then
            ' CheckDBNull receives each column with a type code: TypeLng for the key numbers,
            ' TypeCur for the four amounts, TypeDatum for the two stamps and TypeStr for the
            ' texts, matching the field types declared at the top.
            nKVERTRAG_TOP.KVTvertragsnr = CheckDBNull(nSQLReader("KVTvertragsnr"), enumObjectType.TypeLng)
            nKVERTRAG_TOP.KVTprojektnr = CheckDBNull(nSQLReader("KVTprojektnr"), enumObjectType.TypeLng)
            nKVERTRAG_TOP.KVTeinheitennr = CheckDBNull(nSQLReader("KVTeinheitennr"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTmwstproz = CheckDBNull(nSQLReader("KVTmwstproz"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTnetto = CheckDBNull(nSQLReader("KVTnetto"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTmwst = CheckDBNull(nSQLReader("KVTmwst"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTbrutto = CheckDBNull(nSQLReader("KVTbrutto"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTloek = CheckDBNull(nSQLReader("KVTloek"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTaeda = CheckDBNull(nSQLReader("KVTaeda"), enumObjectType.TypeDatum)
            nKVERTRAG_TOP.KVTaeuser = CheckDBNull(nSQLReader("KVTaeuser"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTerda = CheckDBNull(nSQLReader("KVTerda"), enumObjectType.TypeDatum)
            nKVERTRAG_TOP.KVTeruser = CheckDBNull(nSQLReader("KVTeruser"), enumObjectType.TypeStr)
        Else
            nKVERTRAG_TOP = Nothing
        End If

        ' The reader is also closed on the success path, since an open data reader blocks further
        ' commands on the shared connection gCnn.
        nSQLReader.Close()

        Return nKVERTRAG_TOP

Fehler:
        ' The reader is still Nothing if the error happened before ExecuteReader, which is why it
        ' is tested before closing.
        If nSQLReader IsNot Nothing AndAlso Not nSQLReader.IsClosed Then nSQLReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KVERTRAG_TOP")
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same mapping as the three-key overload but filters only by project and unit number.
    ''' If several contracts match, the first row is returned, and because the query has no ORDER
    ''' BY, the database decides which one that is.
    ''' </summary>
    Public Function Read_KVERTRAG_TOP(ByVal nKVTprojektnr As Long, ByVal nKVTeinheitennr As String) As KVERTRAG_TOP
        ' DB Tabelle KVERTRAG_TOP auslesen

        Dim nSQLCommand As OleDbCommand
        Dim nSQLstring As String
        Dim nSQLReader As OleDbDataReader

        Dim nKVERTRAG_TOP As New KVERTRAG_TOP

        On Error GoTo Fehler

        nSQLstring = "SELECT * FROM KVERTRAG_TOP WHERE KVTprojektnr = " & nKVTprojektnr & " AND KVTeinheitennr = ?"

        nSQLCommand = New OleDbCommand(nSQLstring, gCnn)
        nSQLCommand.Parameters.AddWithValue("@KVTeinheitennr", nKVTeinheitennr & "")
        nSQLReader = nSQLCommand.ExecuteReader()

        nSQLReader.Read()


        If nSQLReader.HasRows Then
            nKVERTRAG_TOP.KVTvertragsnr = CheckDBNull(nSQLReader("KVTvertragsnr"), enumObjectType.TypeLng)
            nKVERTRAG_TOP.KVTprojektnr = CheckDBNull(nSQLReader("KVTprojektnr"), enumObjectType.TypeLng)
            nKVERTRAG_TOP.KVTeinheitennr = CheckDBNull(nSQLReader("KVTeinheitennr"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTmwstproz = CheckDBNull(nSQLReader("KVTmwstproz"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTnetto = CheckDBNull(nSQLReader("KVTnetto"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTmwst = CheckDBNull(nSQLReader("KVTmwst"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTbrutto = CheckDBNull(nSQLReader("KVTbrutto"), enumObjectType.TypeCur)
            nKVERTRAG_TOP.KVTloek = CheckDBNull(nSQLReader("KVTloek"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTaeda = CheckDBNull(nSQLReader("KVTaeda"), enumObjectType.TypeDatum)
            nKVERTRAG_TOP.KVTaeuser = CheckDBNull(nSQLReader("KVTaeuser"), enumObjectType.TypeStr)
            nKVERTRAG_TOP.KVTerda = CheckDBNull(nSQLReader("KVTerda"), enumObjectType.TypeDatum)
            nKVERTRAG_TOP.KVTeruser = CheckDBNull(nSQLReader("KVTeruser"), enumObjectType.TypeStr)
        Else
            nKVERTRAG_TOP = Nothing
        End If

        nSQLReader.Close()

        Return nKVERTRAG_TOP

Fehler:
        If nSQLReader IsNot Nothing AndAlso Not nSQLReader.IsClosed Then nSQLReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KVERTRAG_TOP")
        Return Nothing
    End Function

    ' Eigenschaft
    Public Property KVTvertragsnr() As Long
        Get
            ' This and every column property below are plain get/set pairs with no validation, so
            ' the flag and stamp rules are applied only inside Insert, Update and Read.
            Return mKVTvertragsnr
        End Get

        Set(ByVal Value As Long)
            mKVTvertragsnr = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTprojektnr() As Long
        Get
            Return mKVTprojektnr
        End Get

        Set(ByVal Value As Long)
            mKVTprojektnr = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTeinheitennr() As String
        Get
            Return mKVTeinheitennr
        End Get

        Set(ByVal Value As String)
            mKVTeinheitennr = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTmwstproz() As Decimal
        Get
            Return mKVTmwstproz
        End Get

        Set(ByVal Value As Decimal)
            mKVTmwstproz = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTnetto() As Decimal
        Get
            Return mKVTnetto
        End Get

        Set(ByVal Value As Decimal)
            mKVTnetto = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTmwst() As Decimal
        Get
            Return mKVTmwst
        End Get

        Set(ByVal Value As Decimal)
            mKVTmwst = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTbrutto() As Decimal
        Get
            Return mKVTbrutto
        End Get

        Set(ByVal Value As Decimal)
            mKVTbrutto = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTloek() As String
        Get
            Return mKVTloek
        End Get

        Set(ByVal Value As String)
            mKVTloek = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTaeda() As Date
        Get
            Return mKVTaeda
        End Get

        Set(ByVal Value As Date)
            mKVTaeda = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTaeuser() As String
        Get
            Return mKVTaeuser
        End Get

        Set(ByVal Value As String)
            mKVTaeuser = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTerda() As Date
        Get
            Return mKVTerda
        End Get

        Set(ByVal Value As Date)
            mKVTerda = Value
        End Set
    End Property

    ' Eigenschaft
    Public Property KVTeruser() As String
        Get
            Return mKVTeruser
        End Get

        Set(ByVal Value As String)
            mKVTeruser = Value
        End Set
    End Property


    'privat und wird nicht gefüllt
    ' Eigenschaft
    Private m_KVKadnr As Long
    ''' <summary>
    ''' None of the underscore-prefixed properties from here to the end appear in any SQL statement
    ''' here. Read_KVERTRAG_TOP leaves them at their type defaults (0 or Nothing), and the write
    ''' methods ignore them, so whoever needs them must fill them separately.
    ''' </summary>
    Public Property _KVKadnr() As Long
        Get
            Return m_KVKadnr
        End Get

        Set(ByVal Value As Long)
            m_KVKadnr = Value
        End Set
    End Property

    ' Eigenschaft
    Private m_KVKadnr2 As Long
    Public Property _KVKadnr2() As Long
        Get
            Return m_KVKadnr2
        End Get

        Set(ByVal Value As Long)
            m_KVKadnr2 = Value
        End Set
    End Property

    ' Eigenschaft
    Private m_KVKadnr3 As Long
    Public Property _KVKadnr3() As Long
        Get
            Return m_KVKadnr3
        End Get

        Set(ByVal Value As Long)
            m_KVKadnr3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other underscore values, the project name and short code are not checked against
    ''' KVTprojektnr anywhere in this class.
    ''' </summary>
    Private m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get

        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get

        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    ''' <summary>
    ''' Four einheitenart values are kept side by side, without a suffix and with suffixes 3, 4 and
    ''' 5, each an independent string.
    ''' </summary>
    Private m_TOPeinheitenart As String
    Public Property _TOPeinheitenart() As String
        Get
            Return m_TOPeinheitenart
        End Get

        Set(ByVal Value As String)
            m_TOPeinheitenart = Value
        End Set
    End Property

    Private m_TOPeinheitenart3 As String
    Public Property _TOPeinheitenart3() As String
        Get
            Return m_TOPeinheitenart3
        End Get

        Set(ByVal Value As String)
            m_TOPeinheitenart3 = Value
        End Set
    End Property

    Private m_TOPeinheitenart4 As String
    Public Property _TOPeinheitenart4() As String
        Get
            Return m_TOPeinheitenart4
        End Get

        Set(ByVal Value As String)
            m_TOPeinheitenart4 = Value
        End Set
    End Property

    Private m_TOPeinheitenart5 As String
    Public Property _TOPeinheitenart5() As String
        Get
            Return m_TOPeinheitenart5
        End Get

        Set(ByVal Value As String)
            m_TOPeinheitenart5 = Value
        End Set
    End Property

    Private m_TOPparifizierung As String
    Public Property _TOPparifizierung() As String
        Get
            Return m_TOPparifizierung
        End Get

        Set(ByVal Value As String)
            m_TOPparifizierung = Value
        End Set
    End Property

    Private m_TOPbaulos As String
    Public Property _TOPbaulos() As String
        Get
            Return m_TOPbaulos
        End Get

        Set(ByVal Value As String)
            m_TOPbaulos = Value
        End Set
    End Property

    Private m_TOPgeschoss As String
    Public Property _TOPgeschoss() As String
        Get
            Return m_TOPgeschoss
        End Get

        Set(ByVal Value As String)
            m_TOPgeschoss = Value
        End Set
    End Property

    ''' <summary>
    ''' The IST, Preis and MOD amount pairs each hold a gross and a net Decimal, and no code here
    ''' keeps either value of a pair consistent with the other.
    ''' </summary>
    Private m_TOPvkISTbrutto As Decimal
    Public Property _TOPvkISTbrutto() As Decimal
        Get
            Return m_TOPvkISTbrutto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkISTbrutto = Value
        End Set
    End Property

    Private m_TOPvkISTnetto As Decimal
    Public Property _TOPvkISTnetto() As Decimal
        Get
            Return m_TOPvkISTnetto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkISTnetto = Value
        End Set
    End Property

    Private m_TOPvkpreisbrutto As Decimal
    Public Property _TOPvkPreisbrutto() As Decimal
        Get
            Return m_TOPvkpreisbrutto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkpreisbrutto = Value
        End Set
    End Property

    Private m_TOPvkpreisnetto As Decimal
    Public Property _TOPvkPreisnetto() As Decimal
        Get
            Return m_TOPvkpreisnetto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkpreisnetto = Value
        End Set
    End Property

    Private m_TOPnutzflaeche As Decimal
    Public Property _TOPnutzflaeche() As Decimal
        Get
            Return m_TOPnutzflaeche
        End Get

        Set(ByVal Value As Decimal)
            m_TOPnutzflaeche = Value
        End Set
    End Property

    Private m_TOPwohnflaeche As Decimal
    Public Property _TOPwohnflaeche() As Decimal
        Get
            Return m_TOPwohnflaeche
        End Get

        Set(ByVal Value As Decimal)
            m_TOPwohnflaeche = Value
        End Set
    End Property

    Private m_TOPnutzwert As Decimal
    Public Property _TOPnutzwert() As Decimal
        Get
            Return m_TOPnutzwert
        End Get

        Set(ByVal Value As Decimal)
            m_TOPnutzwert = Value
        End Set
    End Property

    Private m_TOPgrundbuchsanteil As Decimal
    Public Property _TOPgrundbuchsanteil() As Decimal
        Get
            Return m_TOPgrundbuchsanteil
        End Get

        Set(ByVal Value As Decimal)
            m_TOPgrundbuchsanteil = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as a Long rather than a Date, so any value stored here is taken as a plain number.
    ''' </summary>
    Private m_TOPuegabe As Long
    Public Property _TOPuegabe() As Long
        Get
            Return m_TOPuegabe
        End Get

        Set(ByVal Value As Long)
            m_TOPuegabe = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the neighbouring amounts, this value is a String, so it holds text rather than a
    ''' number to calculate with.
    ''' </summary>
    Private m_TOPvkbemnetto As String
    Public Property _TOPvkbemnetto() As String
        Get
            Return m_TOPvkbemnetto
        End Get

        Set(ByVal Value As String)
            m_TOPvkbemnetto = Value
        End Set
    End Property

    ''' <summary>
    ''' The MOD pair is set and read like the IST and Preis pairs above, and nothing in this class
    ''' fills it.
    ''' </summary>
    Private m_TOPvkMODbrutto As Decimal
    Public Property _TOPvkMODbrutto() As Decimal
        Get
            Return m_TOPvkMODbrutto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkMODbrutto = Value
        End Set
    End Property

    Private m_TOPvkMODnetto As Decimal
    Public Property _TOPvkMODnetto() As Decimal
        Get
            Return m_TOPvkMODnetto
        End Get

        Set(ByVal Value As Decimal)
            m_TOPvkMODnetto = Value
        End Set
    End Property
End Class
