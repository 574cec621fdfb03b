' Stores and fetches attachment rows of the WWW_ANHANG table over the shared OleDb connection
' gCnn, one row per instance of this class. A row is identified by project number, unit number,
' store id and area (WAprojektnr, WAeinheitennr, WAstoreid, WAbereich). Read fills a new instance
' from those four values, while Insert, Update and Delete take an already filled instance. In the
' SQL they build, numeric values are written into the statement text and string values are bound
' as positional ? parameters. Insert and Update first run Replace_Az on the passed object, which
' changes it in place. The four database methods show errors in a message box and signal failure
' by False or Nothing instead of throwing.
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WWW_ANHANG
    'WWW_ANHANG...:Anhäng zu Einheiten zur Verwendung auf der Website

    Private mWAprojektnr As Long
    Private mWAeinheitennr As String
    ''' <summary>
    ''' Held as text although the WAstoreid property takes and returns Long, so every get and set
    ''' converts between the two.
    ''' </summary>
    Private mWAstoreid As String
    Private mWAtext As String
    Private mWAbereich As String
    Private mWAsort As Long
    ''' <summary>
    ''' The _ST fields from here on exist only in memory: none of the database methods in this class
    ''' reads or writes them.
    ''' </summary>
    Private m_STtitel As String
    Private m_STflrid As Long
    Private m_STdescription As String
    Private m_STdatum As Date
    Private m_STfileorig As String
    Private m_STfilename As String
    Private m_STfilesize As Long
    Private m_STfiletype As String
    Private m_SThash As String
    Private m_STrevision As Long
    ''' <summary>
    ''' Held as Boolean but exposed as Int32 by _STcheckout; m_STinaktiv, m_STweb and m_STcloud are
    ''' handled the same way.
    ''' </summary>
    Private m_STcheckout As Boolean
    Private m_STstoremode As String
    Private m_STklasse As String
    Private m_STinaktiv As Boolean
    Private m_STweb As Boolean
    Private m_STcloud As Boolean
    Private m_STfreidat As Date
    Private m_STfreiusr As String
    Private mWAhomepage As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Deletes the rows whose four key values match the passed object and returns True, or False
    ''' when OleCommand reports failure or an error is raised. The parameter is untyped, so its
    ''' members are resolved at run time and any object exposing them is accepted.
    ''' </summary>
    Public Function Delete_WWW_ANHANG(ByVal mWWW_ANHANG) As Boolean
        'Satz aus Projekttabelle WWW_ANHANG löschen
        On Error GoTo Err_Delete

        Dim stSql As String
        ' WAprojektnr and WAstoreid go straight into the SQL text, while WAeinheitennr and
        ' WAbereich fill the two ? markers in the order they are added below. Replace_Az isn't
        ' applied here, so WAbereich has to be given in its stored form, in which Insert and
        ' Update have already turned double quotes into single ones.
        stSql = "DELETE FROM WWW_ANHANG " _
        & " WHERE WAprojektnr = " & mWWW_ANHANG.WAprojektnr _
        & " AND WAeinheitennr = ?" _
        & " AND WAstoreid = " & mWWW_ANHANG.WAstoreid _
        & " AND WAbereich = ?"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        ' Appending an empty string turns Nothing into an empty string, so the bound value is
        ' never null.
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.wabereich & "")
        ' Return 0 converts to False in a Boolean function.
        If Not OleCommand(cmd, "WWW_ANHANG") Then Return 0

        Return True

Err_Delete:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WWW_ANHANG")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites the row found by the object's own key values. Because the SET list and the WHERE
    ''' clause take the key columns from the same object, the keys are written back unchanged and
    ''' only WAhomepage, WAtext and WAsort can actually change.
    ''' </summary>
    Public Function Update_WWW_ANHANG(ByVal mWWW_ANHANG As WWW_ANHANG) As Boolean
        'Datensatz aktualisieren
        Dim mWWW_ANHANG_A As New WWW_ANHANG
        Dim stSql As String
        Dim cmd As OleDbCommand

        On Error GoTo Err_Update

        ' Runs first so that WAtext and WAbereich are converted both in the SET values and in the
        ' WHERE match; for example, an area value of 5"x becomes 5'x in both places.
        Call Replace_Az(mWWW_ANHANG)
        stSql = "UPDATE WWW_ANHANG set " _
        & "WAprojektnr = " & gAZ & mWWW_ANHANG.WAprojektnr & gAZ _
        & ", WAeinheitennr = ?" _
        & ", WAstoreid = " & gAZ & mWWW_ANHANG.WAstoreid & gAZ _
        & ", WAbereich = ?" _
        & ", WAhomepage = ?" _
        & ", WAtext = ?" _
        & ", WAsort = " & gAZ & mWWW_ANHANG.WAsort & gAZ _
        & "  WHERE WAprojektnr = " & mWWW_ANHANG.WAprojektnr _
        & " AND WAeinheitennr = ?" _
        & " AND WAstoreid = " & mWWW_ANHANG.WAstoreid _
        & " AND WAbereich = ?"

        cmd = New OleDbCommand(stSql, gCnn)
        ' OleDb binds ? markers by position only, so these six calls must follow the marker order
        ' in the SQL. That order is the four SET values (unit, area, homepage, text), then the
        ' unit and area of the WHERE clause. Swapping two calls would write or match the wrong
        ' column without any error.
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAbereich & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAhomepage & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAtext & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAbereich & "")
        If Not OleCommand(cmd, "WWW_ANHANG") Then Return 0
        Return True

Err_Update:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WWW_ANHANG")
        Return False
    End Function

    ''' <summary>
    ''' Adds one row from the passed object's seven table columns and returns True on success. A
    ''' duplicate key is recognized from the error text by DupKeyError and gets its own message; any
    ''' other error shows its number and description. Both error paths return False.
    ''' </summary>
    Public Function Insert_WWW_ANHANG(ByVal mWWW_ANHANG As WWW_ANHANG) As Boolean
        'Datensatz in Tabelle speichern
        On Error GoTo Err_Insert

        ' Mutates the caller's object: after this call its WAtext and WAbereich hold single quotes
        ' where they had double quotes.
        Call Replace_Az(mWWW_ANHANG)
        Dim stSql As String
        stSql = "INSERT INTO WWW_ANHANG (WAprojektnr, WAeinheitennr, WAstoreid, WAbereich, WAhomepage, WAtext, WAsort) " _
        & "VALUES (" & gAZ & mWWW_ANHANG.WAprojektnr & gAZ _
        & ", ?" _
        & ", " & gAZ & mWWW_ANHANG.WAstoreid & gAZ _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", " & gAZ & mWWW_ANHANG.WAsort & gAZ _
        & ")"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        ' Added in the order of the four ? markers in VALUES: unit, area, homepage, text.
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAbereich & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAhomepage & "")
        cmd.Parameters.AddWithValue("?", mWWW_ANHANG.WAtext & "")
        If Not OleCommand(cmd, "WWW_ANHANG") Then Return False
        Return True

Err_Insert:
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WWW_ANHANG")
            Return False
        End If

        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WWW_ANHANG")
        Return False
    End Function

    ''' <summary>
    ''' Returns a new instance filled from the row matching the four key values, or Nothing when no
    ''' row matches. Nothing is also returned after an error, in which case a message box has
    ''' already been shown. nWAstoreid arrives as text and is converted with CLng, so a non-numeric
    ''' value raises an error and ends in Err_Read.
    ''' </summary>
    Public Function Read_WWW_ANHANG(ByVal nWAstoreid As String, ByVal nWAprojektnr As Long, ByVal nWAeinheitennr As String, ByVal nWAbereich As String) As WWW_ANHANG
        'Satz aus Tabelle lesen
        Dim mWWW_ANHANG As New WWW_ANHANG()

        On Error GoTo Err_Read

        Dim stSql As String
        stSql = "SELECT * FROM WWW_ANHANG WHERE WAprojektnr = " & nWAprojektnr _
        & " AND WAeinheitennr = ?" _
        & " AND WAstoreid = " & CLng(nWAstoreid) _
        & " AND WAbereich = ?"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        cmd.Parameters.AddWithValue("?", nWAeinheitennr & "")
        cmd.Parameters.AddWithValue("?", nWAbereich & "")
        Dim DataRead As OleDbDataReader = cmd.ExecuteReader()

        ' Read moves to the first row, and HasRows then decides between filling the object and
        ' returning Nothing; only the first matching row is copied.
        DataRead.Read()
        If DataRead.HasRows Then
            mWWW_ANHANG.WAprojektnr = CheckDBNull(DataRead!WAprojektnr, enumObjectType.LongType)
            mWWW_ANHANG.WAeinheitennr = CheckDBNull(DataRead!WAeinheitennr, enumObjectType.StringType)
            mWWW_ANHANG.WAstoreid = (CheckDBNull(DataRead!WAstoreid, enumObjectType.LongType))
            mWWW_ANHANG.WAbereich = CheckDBNull(DataRead!WAbereich, enumObjectType.StringType)
            mWWW_ANHANG.WAhomepage = CheckDBNull(DataRead!WAhomepage, enumObjectType.StringType)
            mWWW_ANHANG.WAtext = CheckDBNull(DataRead!WAtext, enumObjectType.StringType)
            mWWW_ANHANG.WAsort = CheckDBNull(DataRead!WAsort, enumObjectType.LongType)
        Else
            mWWW_ANHANG = Nothing
        End If
        ' An open reader keeps the shared connection busy, so it is closed before returning.
        DataRead.Close()
        Return mWWW_ANHANG

Err_Read:
        ' DataRead is still Nothing when the error happened before ExecuteReader returned, hence
        ' the check before closing it.
        If Not DataRead Is Nothing AndAlso Not DataRead.IsClosed Then DataRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WWW_ANHANG")
        Return Nothing
    End Function

    '
    ' *** PRIVATE FUNKTIONEN ****
    '

    Private Function Replace_Az(ByVal mWWW_ANHANG As WWW_ANHANG) As WWW_ANHANG
        '" in ' umwandeln
        mWWW_ANHANG.WAtext = Replace(mWWW_ANHANG.WAtext, """", "'")
        ' Changes the passed object in place, since a class instance passed ByVal still refers to
        ' the caller's object, and also returns it; the callers here ignore that return value.
        ' Only WAtext and WAbereich are converted; WAhomepage and WAeinheitennr are left as they
        ' are.
        mWWW_ANHANG.WAbereich = Replace(mWWW_ANHANG.WAbereich, """", "'")
        Replace_Az = mWWW_ANHANG
    End Function

    '
    ' *** WEITERE FUNKTIONEN ***
    '

    Public Property WAprojektnr() As Long
        Get
            WAprojektnr = mWAprojektnr
        End Get
        Set(ByVal Value As Long)
            mWAprojektnr = Value
        End Set
    End Property

    Public Property WAeinheitennr() As String
        Get
            WAeinheitennr = mWAeinheitennr
        End Get
        Set(ByVal Value As String)
            mWAeinheitennr = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the String field mWAstoreid: setting 42 stores the text 42, and reading converts
    ''' it back to the Long 42.
    ''' </summary>
    Public Property WAstoreid() As Long
        Get
            WAstoreid = mWAstoreid
        End Get
        Set(ByVal Value As Long)
            mWAstoreid = Value
        End Set
    End Property

    Public Property WAbereich() As String
        Get
            WAbereich = mWAbereich
        End Get
        Set(ByVal Value As String)
            mWAbereich = Value
        End Set
    End Property

    Public Property WAtext() As String
        Get
            WAtext = mWAtext
        End Get
        Set(ByVal Value As String)
            mWAtext = Value
        End Set
    End Property

    Public Property WAsort() As Long
        Get
            WAsort = mWAsort
        End Get
        Set(ByVal Value As Long)
            mWAsort = Value
        End Set
    End Property

    Public Property WAhomepage() As String
        Get
            WAhomepage = mWAhomepage
        End Get
        Set(ByVal Value As String)
            mWAhomepage = Value
        End Set
    End Property

    'STORE Klasse
    Public Property _STtitel() As String
        Get
            _STtitel = m_STtitel
        End Get
        Set(ByVal Value As String)
            m_STtitel = Value
        End Set
    End Property


    Public Property _STflrid() As Long
        Get
            _STflrid = m_STflrid
        End Get
        Set(ByVal Value As Long)
            m_STflrid = Value
        End Set
    End Property


    Public Property _STdescription() As String
        Get
            _STdescription = m_STdescription
        End Get
        Set(ByVal Value As String)
            m_STdescription = Value
        End Set
    End Property


    Public Property _STdatum() As Date
        Get
            _STdatum = m_STdatum
        End Get
        Set(ByVal Value As Date)
            m_STdatum = Value
        End Set
    End Property


    Public Property _STfileorig() As String
        Get
            _STfileorig = m_STfileorig
        End Get
        Set(ByVal Value As String)
            m_STfileorig = Value
        End Set
    End Property

    Public Property _STfilename() As String
        Get
            _STfilename = m_STfilename
        End Get
        Set(ByVal Value As String)
            m_STfilename = Value
        End Set
    End Property

    Public Property _STfilesize() As Long
        Get
            _STfilesize = m_STfilesize
        End Get
        Set(ByVal Value As Long)
            m_STfilesize = Value
        End Set
    End Property

    Public Property _STfiletype() As String
        Get
            _STfiletype = m_STfiletype
        End Get
        Set(ByVal Value As String)
            m_STfiletype = Value
        End Set
    End Property

    Public Property _SThash() As String
        Get
            _SThash = m_SThash
        End Get
        Set(ByVal Value As String)
            m_SThash = Value
        End Set
    End Property

    Public Property _STrevision() As Long
        Get
            _STrevision = m_STrevision
        End Get
        Set(ByVal Value As Long)
            m_STrevision = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the Boolean field as Int32: any nonzero value that is set becomes True, and True
    ''' reads back as -1, so setting 1 and reading it again gives -1, not 1.
    ''' </summary>
    Public Property _STcheckout() As Int32
        Get
            _STcheckout = m_STcheckout
        End Get
        Set(ByVal Value As Int32)
            m_STcheckout = Value
        End Set
    End Property

    Public Property _STstoremode() As String
        Get
            _STstoremode = m_STstoremode
        End Get
        Set(ByVal Value As String)
            m_STstoremode = Value
        End Set
    End Property

    Public Property _STklasse() As String
        Get
            _STklasse = m_STklasse
        End Get
        Set(ByVal Value As String)
            m_STklasse = Value
        End Set
    End Property

    ''' <summary>
    ''' Same Boolean-to-Int32 conversion as _STcheckout, with a nonzero value stored as True and
    ''' read back as -1.
    ''' </summary>
    Public Property _STinaktiv() As Int32
        Get
            _STinaktiv = m_STinaktiv
        End Get
        Set(ByVal Value As Int32)
            m_STinaktiv = Value
        End Set
    End Property

    ''' <summary>
    ''' Same Boolean conversion as _STcheckout, here exposed as Integer; _STcloud below follows the
    ''' same rule.
    ''' </summary>
    Public Property _STweb() As Integer
        Get
            _STweb = m_STweb
        End Get
        Set(ByVal Value As Integer)
            m_STweb = Value
        End Set
    End Property

    Public Property _STcloud() As Integer
        Get
            _STcloud = m_STcloud
        End Get
        Set(ByVal Value As Integer)
            m_STcloud = Value
        End Set
    End Property

    Public Property _STfreidat() As Date
        Get
            _STfreidat = m_STfreidat
        End Get
        Set(ByVal Value As Date)
            m_STfreidat = Value
        End Set
    End Property

    Public Property _STfreiusr() As String
        Get
            _STfreiusr = m_STfreiusr
        End Get
        Set(ByVal Value As String)
            m_STfreiusr = Value
        End Set
    End Property

End Class
