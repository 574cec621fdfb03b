' Stores and loads rows of table MVERTRAG_BK, each identified by contract number plus position
' number, through the shared OleDb connection gCnn. MVERTRAG_BK holds one row in private fields
' and offers Read, Insert, Update and Delete, which build SQL text: the four text columns are
' bound as positional "?" parameters, and the other values are concatenated between gAZ
' delimiters. Writes run through OleCommand, and Update first re-reads the stored row so CheckAEDA
' can compare change dates. MVERTRAG_BKListe runs a SELECT built from caller text and keeps each
' row under a running counter. Errors in the database methods are shown in a message box and
' returned as False or Nothing.
Imports System.Data.OleDb
Imports GCON
Public Class MVERTRAG_BK

#Region "Felder"

    Private mMVBvertragsnr As Long 'Vertragsnummer
    Private mMVBposnr As Long 'Vertragsposition
    Private mMVBdatum As Date 'Buchungsdatum
    Private mMVBtext As String 'Überweisungstext
    Private mMVBnetto As Decimal 'Nettobetrag
    Private mMVBmwstproz As Decimal 'MWSt %
    Private mMVBmwst As Decimal 'MWSt Betrag
    Private mMVBbrutto As Decimal 'Brutto-Betrag = Netto+MWSt
    ''' <summary>
    ''' Insert and Update keep "*" and turn any other value, including Nothing, into a single space
    ''' before writing.
    ''' </summary>
    Private mMVBloek As String 'Lösch-Kz (* = logisch gelöscht)
    ''' <summary>
    ''' Insert and Update write Now() into this column and ignore the value held here; Update passes
    ''' the held value to CheckAEDA.
    ''' </summary>
    Private mMVBaeda As Date 'Datum letzte Änderung
    Private mMVBaeuser As String 'Änderungsuser
    Private mMVBerda As Date 'Datum Neuanlage
    Private mMVBeruser As String 'Anlageuser

#End Region
#Region "Public Methoden"

    ''' <summary>
    ''' Removes the physical row that matches both key parts of the given object; the object's other
    ''' fields play no part. Returns True only when OleCommand reports success.
    ''' </summary>
    Public Function Delete_MVERTRAG_BK(ByVal mMVERTRAG_BK As MVERTRAG_BK) As Boolean

        On Error GoTo ErrLabel

        Dim gSQLString As String = "DELETE FROM MVERTRAG_BK WHERE MVBvertragsnr = " & mMVERTRAG_BK.MVBvertragsnr & " AND MVBposnr = " & mMVERTRAG_BK.MVBposnr
        Dim gCMD As New OleDb.OleDbCommand(gSQLString, gCnn)

        If OleCommand(gCMD, "MVERTRAG_BK") = False Then Return False
        Return True

ErrLabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_BK")
        Return False


    End Function

    Public Function Update_MVERTRAG_BK(ByVal mMVERTRAG_BK As MVERTRAG_BK) As Boolean

        On Error GoTo ErrLabel

        ' Loads the stored version of the same key. If that row is gone, Read returns Nothing, the
        ' field access on the next step raises an error, and ErrLabel returns False.
        Dim mwMVERTRAG_BK As New MVERTRAG_BK
        mwMVERTRAG_BK = mwMVERTRAG_BK.Read_MVERTRAG_BK(mMVERTRAG_BK.MVBvertragsnr, mMVERTRAG_BK.MVBposnr)

        ' Compares the stored change date with the one the caller's object carries, so a row
        ' changed since it was read is not overwritten.
        If CheckAEDA(mwMVERTRAG_BK.mMVBaeda, mMVERTRAG_BK.MVBaeda) = False Then Return False
        If mMVERTRAG_BK.MVBloek <> "*" Then mMVERTRAG_BK.MVBloek = " "

        ' Changes the caller's object in place, so after the call its text fields hold single
        ' quotes where they had double quotes.
        Replace_Az(mMVERTRAG_BK)

        ' OleDb binds "?" by position, not by name, so the four AddWithValue calls below must stay
        ' in the order text, loek, aeuser, eruser. The key columns are set to their own values,
        ' MVBaeda gets the local clock, and MVBerda keeps the caller's value.
        Dim gSQLString As String = "UPDATE MVERTRAG_BK set " _
        & "MVBvertragsnr = " & gAZ & mMVERTRAG_BK.MVBvertragsnr & gAZ _
        & ", MVBposnr = " & gAZ & mMVERTRAG_BK.MVBposnr & gAZ _
        & ", MVBdatum = " & gAZ & mMVERTRAG_BK.MVBdatum & gAZ _
        & ", MVBtext = ?" _
        & ", MVBnetto = " & gAZ & StrFld(mMVERTRAG_BK.MVBnetto) & gAZ _
        & ", MVBmwstproz = " & gAZ & StrFld(mMVERTRAG_BK.MVBmwstproz) & gAZ _
        & ", MVBmwst = " & gAZ & StrFld(mMVERTRAG_BK.MVBmwst) & gAZ _
        & ", MVBbrutto = " & gAZ & StrFld(mMVERTRAG_BK.MVBbrutto) & gAZ _
        & ", MVBloek = ?" _
        & ", MVBaeda = " & gAZ & Now() & gAZ _
        & ", MVBaeuser = ?" _
        & ", MVBerda = " & gAZ & mMVERTRAG_BK.MVBerda & gAZ _
        & ", MVBeruser = ?" _
        & "  WHERE MVBvertragsnr = " & mMVERTRAG_BK.MVBvertragsnr & " AND MVBposnr = " & mMVERTRAG_BK.MVBposnr

        Dim gCMD As New OleDb.OleDbCommand(gSQLString, gCnn)
        ' The If operator passes an empty string when the property is Nothing.
        gCMD.Parameters.AddWithValue("?", If(mMVERTRAG_BK.MVBtext, ""))
        gCMD.Parameters.AddWithValue("?", If(mMVERTRAG_BK.MVBloek, ""))
        ' The change user comes from gWinUser, not from the object's MVBaeuser.
        gCMD.Parameters.AddWithValue("?", If(gWinUser, ""))
        gCMD.Parameters.AddWithValue("?", If(mMVERTRAG_BK.MVBeruser, ""))

        If OleCommand(gCMD, "MVERTRAG_BK") = False Then Return False
        Return True

ErrLabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_BK")
        Return False

    End Function

    ''' <summary>
    ''' Creates a row with both dates set to Now() and both user columns set to gWinUser. The
    ''' caller's aeda, aeuser, erda and eruser values are not used.
    ''' </summary>
    Public Function Insert_MVERTRAG_BK(ByVal mMVERTRAG_BK As MVERTRAG_BK) As Boolean

        On Error GoTo ErrLabel

        If mMVERTRAG_BK.MVBloek <> "*" Then mMVERTRAG_BK.MVBloek = " "
        Replace_Az(mMVERTRAG_BK)

        Dim gSQLString As String = "INSERT INTO MVERTRAG_BK (" _
        & "MVBvertragsnr, MVBposnr, MVBdatum, MVBtext, MVBnetto, MVBmwstproz, MVBmwst, MVBbrutto, MVBloek, MVBaeda, MVBaeuser, MVBerda, MVBeruser) VALUES (" _
        & gAZ & mMVERTRAG_BK.MVBvertragsnr & gAZ & ", " _
        & gAZ & mMVERTRAG_BK.MVBposnr & gAZ & ", " _
        & gAZ & mMVERTRAG_BK.MVBdatum & gAZ & ", " _
        & "?, " _
        & gAZ & StrFld(mMVERTRAG_BK.MVBnetto) & gAZ & ", " _
        & gAZ & StrFld(mMVERTRAG_BK.MVBmwstproz) & gAZ & ", " _
        & gAZ & StrFld(mMVERTRAG_BK.MVBmwst) & gAZ & ", " _
        & gAZ & StrFld(mMVERTRAG_BK.MVBbrutto) & gAZ & ", " _
        & "?, " _
        & gAZ & Now() & gAZ & ", " _
        & "?, " _
        & gAZ & Now() & gAZ & ", " _
        & "?)"

        Dim gCMD As New OleDb.OleDbCommand(gSQLString, gCnn)
        gCMD.Parameters.AddWithValue("?", If(mMVERTRAG_BK.MVBtext, ""))
        gCMD.Parameters.AddWithValue("?", If(mMVERTRAG_BK.MVBloek, ""))
        gCMD.Parameters.AddWithValue("?", If(gWinUser, ""))
        gCMD.Parameters.AddWithValue("?", If(gWinUser, ""))

        If OleCommand(gCMD, "MVERTRAG_BK") = False Then Return False
        Return True

ErrLabel:
        ' DupKeyError classifies the error text, so a key that already exists gets its own message
        ' instead of the raw error.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_BK")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_BK")
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns a new filled object, or Nothing when no row matches or an error occurs. The caller's
    ''' instance is not changed.
    ''' </summary>
    Public Function Read_MVERTRAG_BK(ByVal nMVBvertragsnr As Long, ByVal nMVBposnr As Long) As MVERTRAG_BK

        On Error GoTo ErrLabel

        Dim MVERTRAG_BK As New MVERTRAG_BK

        Dim gSQLString As String = "SELECT * FROM MVERTRAG_BK" _
        & " WHERE MVBvertragsnr = " & nMVBvertragsnr & " AND MVBposnr = " & nMVBposnr
        Dim gCMD As New OleDb.OleDbCommand(gSQLString, gCnn)
        Dim gRead As OleDb.OleDbDataReader = gCMD.ExecuteReader()
        ' The result of Read is not checked. HasRows decides instead, and when a row exists this
        ' Read has already moved onto it.
        gRead.Read()

        If gRead.HasRows Then
            ' Each column goes through CheckDBNull with a type tag. All four Decimal columns, the
            ' percentage included, use CurType.
            MVERTRAG_BK.MVBvertragsnr = CheckDBNull(gRead.Item("MVBvertragsnr"), enumObjectType.LongType)
            MVERTRAG_BK.MVBposnr = CheckDBNull(gRead.Item("MVBposnr"), enumObjectType.LongType)
            MVERTRAG_BK.MVBdatum = CheckDBNull(gRead.Item("MVBdatum"), enumObjectType.DateType)
            MVERTRAG_BK.MVBtext = CheckDBNull(gRead.Item("MVBtext"), enumObjectType.StrType)
            MVERTRAG_BK.MVBnetto = CheckDBNull(gRead.Item("MVBnetto"), enumObjectType.CurType)
            MVERTRAG_BK.MVBmwstproz = CheckDBNull(gRead.Item("MVBmwstproz"), enumObjectType.CurType)
            MVERTRAG_BK.MVBmwst = CheckDBNull(gRead.Item("MVBmwst"), enumObjectType.CurType)
            MVERTRAG_BK.MVBbrutto = CheckDBNull(gRead.Item("MVBbrutto"), enumObjectType.CurType)
            MVERTRAG_BK.MVBloek = CheckDBNull(gRead.Item("MVBloek"), enumObjectType.StrType)
            MVERTRAG_BK.MVBaeda = CheckDBNull(gRead.Item("MVBaeda"), enumObjectType.DateType)
            MVERTRAG_BK.MVBaeuser = CheckDBNull(gRead.Item("MVBaeuser"), enumObjectType.StrType)
            MVERTRAG_BK.MVBerda = CheckDBNull(gRead.Item("MVBerda"), enumObjectType.DateType)
            MVERTRAG_BK.MVBeruser = CheckDBNull(gRead.Item("MVBeruser"), enumObjectType.StrType)
        Else
            MVERTRAG_BK = Nothing
        End If

        gRead.Close()

        Return MVERTRAG_BK

ErrLabel:
        ' An error can occur before gRead is set, so the reader is closed only when it exists.
        If gRead IsNot Nothing Then gRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_BK")
        Return Nothing

    End Function

    ''' <summary>
    ''' The parameter has no declared type, so these member accesses are resolved at run time. The
    ''' same object is returned, and callers here ignore the return value.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG_BK) As MVERTRAG_BK

        mMVERTRAG_BK.MVBtext = Replace(mMVERTRAG_BK.MVBtext, """", "'")
        mMVERTRAG_BK.MVBloek = Replace(mMVERTRAG_BK.MVBloek, """", "'")
        mMVERTRAG_BK.MVBaeuser = Replace(mMVERTRAG_BK.MVBaeuser, """", "'")
        mMVERTRAG_BK.MVBeruser = Replace(mMVERTRAG_BK.MVBeruser, """", "'")

        Return mMVERTRAG_BK

    End Function

#End Region
#Region "Zugriff auf Felder"

    ''' <summary>
    ''' These properties only get and set the fields, with no checks or conversions.
    ''' </summary>
    Public Property MVBvertragsnr() As Long
        Get
            MVBvertragsnr = mMVBvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVBvertragsnr = Value
        End Set
    End Property

    Public Property MVBposnr() As Long
        Get
            MVBposnr = mMVBposnr
        End Get
        Set(ByVal Value As Long)
            mMVBposnr = Value
        End Set
    End Property

    Public Property MVBdatum() As Date
        Get
            MVBdatum = mMVBdatum
        End Get
        Set(ByVal Value As Date)
            mMVBdatum = Value
        End Set
    End Property

    Public Property MVBtext() As String
        Get
            MVBtext = mMVBtext
        End Get
        Set(ByVal Value As String)
            mMVBtext = Value
        End Set
    End Property

    Public Property MVBnetto() As Decimal
        Get
            MVBnetto = mMVBnetto
        End Get
        Set(ByVal Value As Decimal)
            mMVBnetto = Value
        End Set
    End Property

    Public Property MVBmwstproz() As Decimal
        Get
            MVBmwstproz = mMVBmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mMVBmwstproz = Value
        End Set
    End Property

    Public Property MVBmwst() As Decimal
        Get
            MVBmwst = mMVBmwst
        End Get
        Set(ByVal Value As Decimal)
            mMVBmwst = Value
        End Set
    End Property

    Public Property MVBbrutto() As Decimal
        Get
            MVBbrutto = mMVBbrutto
        End Get
        Set(ByVal Value As Decimal)
            mMVBbrutto = Value
        End Set
    End Property

    Public Property MVBloek() As String
        Get
            MVBloek = mMVBloek
        End Get
        Set(ByVal Value As String)
            mMVBloek = Value
        End Set
    End Property

    Public Property MVBaeda() As Date
        Get
            MVBaeda = mMVBaeda
        End Get
        Set(ByVal Value As Date)
            mMVBaeda = Value
        End Set
    End Property

    Public Property MVBaeuser() As String
        Get
            MVBaeuser = mMVBaeuser
        End Get
        Set(ByVal Value As String)
            mMVBaeuser = Value
        End Set
    End Property

    Public Property MVBerda() As Date
        Get
            MVBerda = mMVBerda
        End Get
        Set(ByVal Value As Date)
            mMVBerda = Value
        End Set
    End Property

    Public Property MVBeruser() As String
        Get
            MVBeruser = mMVBeruser
        End Get
        Set(ByVal Value As String)
            mMVBeruser = Value
        End Set
    End Property

#End Region
End Class
''' <summary>
''' Holds a set of MVERTRAG_BK rows in memory; each load replaces the set.
''' </summary>
Public Class MVERTRAG_BKListe
#Region "Deklaration der lokalen Listen"

    ''' <summary>
    ''' Keys are Long counters 1, 2, 3 in reader order. Because SortedList sorts by key, iteration
    ''' follows the order in which rows were read.
    ''' </summary>
    Private lstMVERTRAG_BK As New SortedList

#End Region
#Region "Public Methoden"

    ''' <summary>
    ''' gSQLlimit is placed between SELECT and *, and gSQLwhere is appended after the table name,
    ''' both as raw text. For example, "TOP 10" and "WHERE MVBvertragsnr = 5" give "SELECT TOP 10 *
    ''' FROM MVERTRAG_BK WHERE MVBvertragsnr = 5".
    ''' </summary>
    Public Sub Load_MVERTRAG_BK_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim MVERTRAG_BKZaehler As Long
        ' Clearing happens before error handling starts, so an earlier load never remains. If an
        ' error occurs mid-read, the rows added before it stay in the list.
        lstMVERTRAG_BK.Clear()

        On Error GoTo ErrLabel

        Dim gSQLString As String = "SELECT " & gSQLlimit & " * FROM MVERTRAG_BK " & gSQLwhere
        Dim gCMD As New OleDb.OleDbCommand(gSQLString, gCnn)
        Dim gRead As OleDb.OleDbDataReader = gCMD.ExecuteReader()

        Do While gRead.Read()

            ' Counts rows to make the list key; the third row read is stored under key 3.
            MVERTRAG_BKZaehler = MVERTRAG_BKZaehler + 1
            Dim MVERTRAG_BK As New MVERTRAG_BK

            MVERTRAG_BK.MVBvertragsnr = CheckDBNull(gRead.Item("MVBvertragsnr"), enumObjectType.LongType)
            MVERTRAG_BK.MVBposnr = CheckDBNull(gRead.Item("MVBposnr"), enumObjectType.LongType)
            MVERTRAG_BK.MVBdatum = CheckDBNull(gRead.Item("MVBdatum"), enumObjectType.DateType)
            MVERTRAG_BK.MVBtext = CheckDBNull(gRead.Item("MVBtext"), enumObjectType.StrType)
            MVERTRAG_BK.MVBnetto = CheckDBNull(gRead.Item("MVBnetto"), enumObjectType.CurType)
            MVERTRAG_BK.MVBmwstproz = CheckDBNull(gRead.Item("MVBmwstproz"), enumObjectType.CurType)
            MVERTRAG_BK.MVBmwst = CheckDBNull(gRead.Item("MVBmwst"), enumObjectType.CurType)
            MVERTRAG_BK.MVBbrutto = CheckDBNull(gRead.Item("MVBbrutto"), enumObjectType.CurType)
            MVERTRAG_BK.MVBloek = CheckDBNull(gRead.Item("MVBloek"), enumObjectType.StrType)
            MVERTRAG_BK.MVBaeda = CheckDBNull(gRead.Item("MVBaeda"), enumObjectType.DateType)
            MVERTRAG_BK.MVBaeuser = CheckDBNull(gRead.Item("MVBaeuser"), enumObjectType.StrType)
            MVERTRAG_BK.MVBerda = CheckDBNull(gRead.Item("MVBerda"), enumObjectType.DateType)
            MVERTRAG_BK.MVBeruser = CheckDBNull(gRead.Item("MVBeruser"), enumObjectType.StrType)

            lstMVERTRAG_BK.Add(MVERTRAG_BKZaehler, MVERTRAG_BK)

        Loop

        gRead.Close()
        Exit Sub

ErrLabel:
        If gRead IsNot Nothing Then gRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_BK")

    End Sub

    ''' <summary>
    ''' The lookup uses the row counter from Load (1 to Count), not the value of the MVBvertragsnr
    ''' column. A missing key or any failure gives Nothing.
    ''' </summary>
    Public Function Get_MVERTRAG_BK(ByVal mMVBvertragsnr As Long) As MVERTRAG_BK

        Try
            Get_MVERTRAG_BK = CType(lstMVERTRAG_BK.Item(mMVBvertragsnr), MVERTRAG_BK)
        Catch
            Get_MVERTRAG_BK = Nothing
        End Try

    End Function

#End Region
#Region "Zugriff auf Felder"

    ''' <summary>
    ''' The setter is empty, so assigning a value has no effect; the count changes only through
    ''' Load.
    ''' </summary>
    Public Property Count_MVERTRAG_BK() As Long

        Get
            Count_MVERTRAG_BK = lstMVERTRAG_BK.Count
        End Get
        Set(ByVal Value As Long)
        End Set

    End Property

#End Region
End Class
