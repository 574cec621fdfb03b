' Maps one row of table WVERTRAG_NACHTRAG, keyed by the pair WVNwvnr and WVNposnr, onto private
' fields exposed as properties. Read builds a new instance from a SELECT, or returns Nothing when
' no row matches. Insert and Update both normalize WVNloek, swap double quotes via Replace_Az,
' stamp the change columns with the current whole second and gWinUser, and run parameterized
' commands through OleCommand on the shared connection gCnn. Update first rereads the stored row
' and passes its WVNaeda together with the caller's to CheckAEDA, writing only if that returns
' True. Errors end in a message box and a False or Nothing result.
Option Explicit On
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WVERTRAG_NACHTRAG
    ''' <summary>
    ''' Together with mWVNposnr this is the row key; Delete, Update and Read all filter on both
    ''' columns.
    ''' </summary>
    Private mWVNwvnr As Long
    Private mWVNposnr As Long
    Private mWVNnachtragsart As String
    Private mWVNangebotnr As String
    Private mWVNangebotdat As Date
    Private mWVNnetto As Decimal
    Private mWVNustproz As Decimal
    Private mWVNbrutto As Decimal
    Private mWVNtext As String
    Private mWVNgrundlage As String
    Private mWVNprognose As String
    Private mWVNgfnummer As Long
    Private mWVNgfnrpos As Long
    ''' <summary>
    ''' Insert and Update keep "*" here and turn every other value, Nothing included, into a single
    ''' space before writing.
    ''' </summary>
    Private mWVNloek As String
    ''' <summary>
    ''' WVNaeda and WVNaeuser are overwritten on every Insert and Update; WVNerda and WVNeruser are
    ''' set by Insert and written back unchanged by Update.
    ''' </summary>
    Private mWVNaeda As Date
    Private mWVNaeuser As String
    Private mWVNerda As Date
    Private mWVNeruser As String

    '   Objekt löschen
    Public Function Delete_WVERTRAG_NACHTRAG(ByVal mWVERTRAG_NACHTRAG) As Boolean
        On Error GoTo Err_Delete_WVERTRAG_NACHTRAG

        ' The two Long keys are concatenated into the SQL text as plain digits, for example wvnr
        ' 1200 and posnr 3 give "WHERE WVNwvnr = 1200 AND WVNposnr = 3".
        Dim mSQL As String = "DELETE FROM WVERTRAG_NACHTRAG " &
                "WHERE WVNwvnr = " & mWVERTRAG_NACHTRAG.WVNwvnr &
                " AND WVNposnr = " & mWVERTRAG_NACHTRAG.WVNposnr

        Dim mCMD As New OleDb.OleDbCommand(mSQL, gCnn)
        ' Success depends only on what OleCommand reports.
        If Not OleCommand(mCMD, "WVERTRAG_NACHTRAG") Then Return False

        Return True

Err_Delete_WVERTRAG_NACHTRAG:
        ' Reached only through On Error, because the normal path returns before this label.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WVERTRAG_NACHTRAG")
        Return False

    End Function

    '   Objekt updaten
    Public Function Update_WVERTRAG_NACHTRAG(ByVal mWVERTRAG_NACHTRAG As WVERTRAG_NACHTRAG) As Boolean

        Dim mWVERTRAG_NACHTRAGalt As New WVERTRAG_NACHTRAG
        Dim mSQL As String

        On Error GoTo Err_Update_WVERTRAG_NACHTRAG

        ' If no stored row exists, Read returns Nothing. Reading WVNaeda from it then raises an
        ' error, which lands in the handler below and returns False.
        mWVERTRAG_NACHTRAGalt = mWVERTRAG_NACHTRAGalt.Read_WVERTRAG_NACHTRAG(mWVERTRAG_NACHTRAG.WVNwvnr, mWVERTRAG_NACHTRAG.WVNposnr)

        '   Check on AEDA
        If Not CheckAEDA(mWVERTRAG_NACHTRAGalt.WVNaeda, mWVERTRAG_NACHTRAG.WVNaeda) Then Return False

        ' Same normalization as in Insert, so the column holds either "*" or a space.
        If mWVERTRAG_NACHTRAG.WVNloek <> "*" Then mWVERTRAG_NACHTRAG.WVNloek = " "

        ' The object is changed in place, so the discarded return value is not needed.
        Call Replace_Az(mWVERTRAG_NACHTRAG)

        ' OLE DB binds the ? placeholders by position, not by name, so the parameters below must
        ' be added in exactly this order. That is 18 SET values followed by the 2 WHERE values.
        mSQL = "UPDATE WVERTRAG_NACHTRAG set WVNwvnr = ?" &
            ", WVNposnr = ?" &
            ", WVNnachtragsart = ?" &
            ", WVNangebotnr = ?" &
            ", WVNangebotdat = ?" &
            ", WVNnetto = ?" &
            ", WVNustproz = ?" &
            ", WVNbrutto = ?" &
            ", WVNtext = ?" &
            ", WVNgrundlage = ?" &
            ", WVNprognose = ?" &
            ", WVNgfnummer = ?" &
            ", WVNgfnrpos = ?" &
            ", WVNloek = ?" &
            ", WVNaeda = ?" &
            ", WVNaeuser = ?" &
            ", WVNerda = ?" &
            ", WVNeruser = ?" &
            "  WHERE WVNwvnr = ?" &
            " AND WVNposnr = ?"


        Dim mWVERTRAG_NACHTRAGupdCom As New OleDb.OleDbCommand(mSQL, gCnn)
        ' Now() minus its sub-second ticks. For example 10:15:30.4567 becomes 10:15:30.0000, since
        ' Ticks Mod 10,000,000 removes the 4,567,000 fractional ticks.
        Dim mJetzt As Date = Now()
        mJetzt = mJetzt.AddTicks(-(mJetzt.Ticks Mod TimeSpan.TicksPerSecond))
        With mWVERTRAG_NACHTRAGupdCom.Parameters
            .AddWithValue("@WVNwvnr", mWVERTRAG_NACHTRAG.WVNwvnr)
            .AddWithValue("@WVNposnr", mWVERTRAG_NACHTRAG.WVNposnr)
            ' If(x, "") passes an empty string wherever a string property is Nothing, so no
            ' parameter is bound to Nothing.
            .AddWithValue("@WVNnachtragsart", If(mWVERTRAG_NACHTRAG.WVNnachtragsart, ""))
            .AddWithValue("@WVNangebotnr", If(mWVERTRAG_NACHTRAG.WVNangebotnr, ""))
            .AddWithValue("@WVNangebotdat", mWVERTRAG_NACHTRAG.WVNangebotdat)
            .AddWithValue("@WVNnetto", mWVERTRAG_NACHTRAG.WVNnetto)
            .AddWithValue("@WVNustproz", mWVERTRAG_NACHTRAG.WVNustproz)
            .AddWithValue("@WVNbrutto", mWVERTRAG_NACHTRAG.WVNbrutto)
            .AddWithValue("@WVNtext", If(mWVERTRAG_NACHTRAG.WVNtext, ""))
            .AddWithValue("@WVNgrundlage", If(mWVERTRAG_NACHTRAG.WVNgrundlage, ""))
            .AddWithValue("@WVNprognose", If(mWVERTRAG_NACHTRAG.WVNprognose, ""))
            .AddWithValue("@WVNgfnummer", mWVERTRAG_NACHTRAG.WVNgfnummer)
            .AddWithValue("@WVNgfnrpos", mWVERTRAG_NACHTRAG.WVNgfnrpos)
            .AddWithValue("@WVNloek", If(mWVERTRAG_NACHTRAG.WVNloek, ""))
            ' The stored change stamp becomes mJetzt, but the caller's object keeps its previous
            ' WVNaeda; a later Update with the same object sends that older value to CheckAEDA.
            .AddWithValue("@WVNaeda", mJetzt)
            .AddWithValue("@WVNaeuser", If(gWinUser, ""))
            ' The creation stamp is written back from the object, so it must still hold the value
            ' read earlier.
            .AddWithValue("@WVNerda", mWVERTRAG_NACHTRAG.WVNerda)
            .AddWithValue("@WVNeruser", If(mWVERTRAG_NACHTRAG.WVNeruser, ""))
            ' The WHERE values are the same as the SET key values, so this method cannot move a
            ' row to a different key.
            .AddWithValue("@WVNwvnrAlt", mWVERTRAG_NACHTRAG.WVNwvnr)
            .AddWithValue("@WVNposnrAlt", mWVERTRAG_NACHTRAG.WVNposnr)
        End With

        If Not OleCommand(mWVERTRAG_NACHTRAGupdCom, "WVERTRAG_NACHTRAG") Then Return False

        Return True

Err_Update_WVERTRAG_NACHTRAG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG_NACHTRAG")
        Return False
    End Function

    ''' <summary>
    ''' Adds one row. The row's position number can be generated, and both audit stamp pairs get the
    ''' same moment and user.
    ''' </summary>
    Public Function Insert_WVERTRAG_NACHTRAG(ByVal mWVERTRAG_NACHTRAG As WVERTRAG_NACHTRAG) As Boolean
        On Error GoTo Err_Insert_WVERTRAG_NACHTRAG

        If mWVERTRAG_NACHTRAG.WVNloek <> "*" Then mWVERTRAG_NACHTRAG.WVNloek = " "

        ' A position number of 0 means none was assigned yet; one is fetched for the contract
        ' number and stored back on the caller's object, so the caller sees the final key.
        If mWVERTRAG_NACHTRAG.WVNposnr = 0 Then
            mWVERTRAG_NACHTRAG.WVNposnr = A_BO.WVERTRAG_NACHTRAG_GetPosnr(mWVERTRAG_NACHTRAG.WVNwvnr)
        End If

        Call Replace_Az(mWVERTRAG_NACHTRAG)

        ' 18 columns and 18 positional placeholders; the parameter order below must match this
        ' column list.
        Dim mSQL As String = "INSERT INTO WVERTRAG_NACHTRAG (WVNwvnr, WVNposnr, WVNnachtragsart, WVNangebotnr, WVNangebotdat, WVNnetto, WVNustproz, WVNbrutto, WVNtext, WVNgrundlage, WVNprognose, WVNgfnummer, WVNgfnrpos, WVNloek, WVNaeda, WVNaeuser, WVNerda, WVNeruser) " &
        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        Dim mCMD As New OleDb.OleDbCommand(mSQL, gCnn)
        Dim mJetzt As Date = Now()
        mJetzt = mJetzt.AddTicks(-(mJetzt.Ticks Mod TimeSpan.TicksPerSecond))
        With mCMD.Parameters
            .AddWithValue("@WVNwvnr", mWVERTRAG_NACHTRAG.WVNwvnr)
            .AddWithValue("@WVNposnr", mWVERTRAG_NACHTRAG.WVNposnr)
            .AddWithValue("@WVNnachtragsart", If(mWVERTRAG_NACHTRAG.WVNnachtragsart, ""))
            .AddWithValue("@WVNangebotnr", If(mWVERTRAG_NACHTRAG.WVNangebotnr, ""))
            .AddWithValue("@WVNangebotdat", mWVERTRAG_NACHTRAG.WVNangebotdat)
            .AddWithValue("@WVNnetto", mWVERTRAG_NACHTRAG.WVNnetto)
            .AddWithValue("@WVNustproz", mWVERTRAG_NACHTRAG.WVNustproz)
            .AddWithValue("@WVNbrutto", mWVERTRAG_NACHTRAG.WVNbrutto)
            .AddWithValue("@WVNtext", If(mWVERTRAG_NACHTRAG.WVNtext, ""))
            .AddWithValue("@WVNgrundlage", If(mWVERTRAG_NACHTRAG.WVNgrundlage, ""))
            .AddWithValue("@WVNprognose", If(mWVERTRAG_NACHTRAG.WVNprognose, ""))
            .AddWithValue("@WVNgfnummer", mWVERTRAG_NACHTRAG.WVNgfnummer)
            .AddWithValue("@WVNgfnrpos", mWVERTRAG_NACHTRAG.WVNgfnrpos)
            .AddWithValue("@WVNloek", If(mWVERTRAG_NACHTRAG.WVNloek, ""))
            .AddWithValue("@WVNaeda", mJetzt)
            .AddWithValue("@WVNaeuser", If(gWinUser, ""))
            ' Creation and change stamps are the same value, so a fresh row shows identical
            ' WVNerda and WVNaeda. The object's own WVNerda and WVNeruser are ignored here.
            .AddWithValue("@WVNerda", mJetzt)
            .AddWithValue("@WVNeruser", If(gWinUser, ""))
        End With

        If Not OleCommand(mCMD, "WVERTRAG_NACHTRAG") Then Return False

        Return True

Err_Insert_WVERTRAG_NACHTRAG:
        ' DupKeyError inspects the error text. A clash on an existing WVNwvnr/WVNposnr pair gets
        ' its own message; any other error shows its number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG_NACHTRAG")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG_NACHTRAG")
            Return False
        End If

    End Function


    '   Objekt lesen
    Public Function Read_WVERTRAG_NACHTRAG(ByVal nWVNwvnr As Long, ByVal nWVNposnr As Long) As WVERTRAG_NACHTRAG
        Dim mWVERTRAG_NACHTRAG As New WVERTRAG_NACHTRAG
        Dim mSQL As String

        On Error GoTo Err_Read_WVERTRAG_NACHTRAG

        ' Keys are embedded as digits, as in Delete.
        mSQL = "SELECT * FROM WVERTRAG_NACHTRAG" &
                " WHERE WVNwvnr = " & nWVNwvnr &
                " AND WVNposnr = " & nWVNposnr

        Dim mWVERTRAG_NACHTRAGcmd As OleDb.OleDbCommand
        Dim mWVERTRAG_NACHTRAGrd As OleDb.OleDbDataReader

        mWVERTRAG_NACHTRAGcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        mWVERTRAG_NACHTRAGrd = mWVERTRAG_NACHTRAGcmd.ExecuteReader
        ' Only the first row is read; with the full key in the WHERE clause at most one is
        ' expected. HasRows is true when the result has any row.
        mWVERTRAG_NACHTRAGrd.Read()

        If mWVERTRAG_NACHTRAGrd.HasRows Then
            ' CheckDBNull converts each column by the given type, so DBNull columns do not fail
            ' the assignment.
            mWVERTRAG_NACHTRAG.WVNwvnr = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNwvnr"), enumObjectType.TypeClngInt)
            mWVERTRAG_NACHTRAG.WVNposnr = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNposnr"), enumObjectType.TypeClngInt)
            mWVERTRAG_NACHTRAG.WVNnachtragsart = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNnachtragsart"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNangebotnr = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNangebotnr"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNangebotdat = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNangebotdat"), enumObjectType.TypeDateTime)
            mWVERTRAG_NACHTRAG.WVNnetto = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNnetto"), enumObjectType.TypeDecimal)
            mWVERTRAG_NACHTRAG.WVNustproz = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNustproz"), enumObjectType.TypeDecimal)
            mWVERTRAG_NACHTRAG.WVNbrutto = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNbrutto"), enumObjectType.TypeDecimal)
            mWVERTRAG_NACHTRAG.WVNtext = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNtext"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNgrundlage = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNgrundlage"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNprognose = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNprognose"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNgfnummer = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNgfnummer"), enumObjectType.TypeClngInt)
            mWVERTRAG_NACHTRAG.WVNgfnrpos = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNgfnrpos"), enumObjectType.TypeClngInt)
            mWVERTRAG_NACHTRAG.WVNloek = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNloek"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNaeda = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNaeda"), enumObjectType.TypeDateTime)
            mWVERTRAG_NACHTRAG.WVNaeuser = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNaeuser"), enumObjectType.TypeString)
            mWVERTRAG_NACHTRAG.WVNerda = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNerda"), enumObjectType.TypeDateTime)
            mWVERTRAG_NACHTRAG.WVNeruser = CheckDBNull(mWVERTRAG_NACHTRAGrd("WVNeruser"), enumObjectType.TypeString)

        Else
            ' Callers must check for Nothing before using the result.
            mWVERTRAG_NACHTRAG = Nothing
        End If

        ' The reader is closed before returning, so the shared connection is free for the next
        ' command.
        mWVERTRAG_NACHTRAGrd.Close()

        Return mWVERTRAG_NACHTRAG

Err_Read_WVERTRAG_NACHTRAG:
        ' The reader is still Nothing if ExecuteReader itself failed, hence the check before
        ' closing.
        If Not mWVERTRAG_NACHTRAGrd Is Nothing AndAlso Not mWVERTRAG_NACHTRAGrd.IsClosed Then mWVERTRAG_NACHTRAGrd.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WVERTRAG_NACHTRAG")
        ' Nothing is returned both on error and on a missing row, so callers cannot tell the two
        ' apart by the result.
        Return Nothing

    End Function

    '   Replace " -> '
    Private Function Replace_Az(ByVal mWVERTRAG_NACHTRAG) As WVERTRAG_NACHTRAG
        mWVERTRAG_NACHTRAG.WVNnachtragsart = Replace(mWVERTRAG_NACHTRAG.WVNnachtragsart, """", "'")
        mWVERTRAG_NACHTRAG.WVNangebotnr = Replace(mWVERTRAG_NACHTRAG.WVNangebotnr, """", "'")
        mWVERTRAG_NACHTRAG.WVNtext = Replace(mWVERTRAG_NACHTRAG.WVNtext, """", "'")
        mWVERTRAG_NACHTRAG.WVNgrundlage = Replace(mWVERTRAG_NACHTRAG.WVNgrundlage, """", "'")
        mWVERTRAG_NACHTRAG.WVNprognose = Replace(mWVERTRAG_NACHTRAG.WVNprognose, """", "'")
        mWVERTRAG_NACHTRAG.WVNloek = Replace(mWVERTRAG_NACHTRAG.WVNloek, """", "'")
        mWVERTRAG_NACHTRAG.WVNaeuser = Replace(mWVERTRAG_NACHTRAG.WVNaeuser, """", "'")
        mWVERTRAG_NACHTRAG.WVNeruser = Replace(mWVERTRAG_NACHTRAG.WVNeruser, """", "'")
        Return mWVERTRAG_NACHTRAG
    End Function

    Public Property WVNwvnr() As Long
        Get
            WVNwvnr = mWVNwvnr
        End Get
        Set(ByVal Value As Long)
            mWVNwvnr = Value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 on Insert triggers automatic assignment of the next position number.
    ''' </summary>
    Public Property WVNposnr() As Long
        Get
            WVNposnr = mWVNposnr
        End Get
        Set(ByVal Value As Long)
            mWVNposnr = Value
        End Set
    End Property

    Public Property WVNnachtragsart() As String
        Get
            WVNnachtragsart = mWVNnachtragsart
        End Get
        Set(ByVal Value As String)
            mWVNnachtragsart = Value
        End Set
    End Property

    Public Property WVNangebotnr() As String
        Get
            WVNangebotnr = mWVNangebotnr
        End Get
        Set(ByVal Value As String)
            mWVNangebotnr = Value
        End Set
    End Property

    Public Property WVNangebotdat() As Date
        Get
            WVNangebotdat = mWVNangebotdat
        End Get
        Set(ByVal Value As Date)
            mWVNangebotdat = Value
        End Set
    End Property

    Public Property WVNnetto() As Decimal
        Get
            WVNnetto = mWVNnetto
        End Get
        Set(ByVal Value As Decimal)
            mWVNnetto = Value
        End Set
    End Property

    Public Property WVNustproz() As Decimal
        Get
            WVNustproz = mWVNustproz
        End Get
        Set(ByVal Value As Decimal)
            mWVNustproz = Value
        End Set
    End Property

    Public Property WVNbrutto() As Decimal
        Get
            WVNbrutto = mWVNbrutto
        End Get
        Set(ByVal Value As Decimal)
            mWVNbrutto = Value
        End Set
    End Property

    Public Property WVNtext() As String
        Get
            WVNtext = mWVNtext
        End Get
        Set(ByVal Value As String)
            mWVNtext = Value
        End Set
    End Property

    Public Property WVNgrundlage() As String
        Get
            WVNgrundlage = mWVNgrundlage
        End Get
        Set(ByVal Value As String)
            mWVNgrundlage = Value
        End Set
    End Property

    Public Property WVNprognose() As String
        Get
            WVNprognose = mWVNprognose
        End Get
        Set(ByVal Value As String)
            mWVNprognose = Value
        End Set
    End Property

    Public Property WVNgfnummer() As Long
        Get
            WVNgfnummer = mWVNgfnummer
        End Get
        Set(ByVal Value As Long)
            mWVNgfnummer = Value
        End Set
    End Property

    Public Property WVNgfnrpos() As Long
        Get
            WVNgfnrpos = mWVNgfnrpos
        End Get
        Set(ByVal Value As Long)
            mWVNgfnrpos = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds "*" or a space once Insert or Update has run.
    ''' </summary>
    Public Property WVNloek() As String
        Get
            WVNloek = mWVNloek
        End Get
        Set(ByVal Value As String)
            mWVNloek = Value
        End Set
    End Property

    Public Property WVNaeda() As Date
        Get
            WVNaeda = mWVNaeda
        End Get
        Set(ByVal Value As Date)
            mWVNaeda = Value
        End Set
    End Property

    Public Property WVNaeuser() As String
        Get
            WVNaeuser = mWVNaeuser
        End Get
        Set(ByVal Value As String)
            mWVNaeuser = Value
        End Set
    End Property

    Public Property WVNerda() As Date
        Get
            WVNerda = mWVNerda
        End Get
        Set(ByVal Value As Date)
            mWVNerda = Value
        End Set
    End Property

    Public Property WVNeruser() As String
        Get
            WVNeruser = mWVNeruser
        End Get
        Set(ByVal Value As String)
            mWVNeruser = Value
        End Set
    End Property
    Private m_PrognoseFaktor As Decimal
    ''' <summary>
    ''' Kept only in memory: none of the read, insert or update statements include this value.
    ''' </summary>
    Public Property _PrognoseFaktor As Decimal
        Get
            Return m_PrognoseFaktor
        End Get
        Set(value As Decimal)
            m_PrognoseFaktor = value
        End Set
    End Property
End Class
