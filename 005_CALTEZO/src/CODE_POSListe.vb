' Loads rows of the CODE_POS table into an in-memory sorted list and hands them back by position.
' Load_CODE_POS_Liste must run first. It empties the list, runs a SELECT built from the caller's
' SQL fragments, and stores one CODE_POS per row under a running counter. Get_CODE_POS and
' Count_CODE_POS then read that list.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class CODE_POSListe

    ''' <summary>
    ''' Keys are Long counters from 1 upward in the order the reader returned rows, so key order
    ''' follows read order rather than any column value.
    ''' </summary>
    Private lstCODE_POS As New SortedList

    Public Sub Load_CODE_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim mCODE_POS As CODE_POS
        Dim Cmd As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        Dim zCount As Long
        'Liste löschen
        lstCODE_POS.Clear()

        On Error GoTo ErrHandler

        Dim strSQL As String

        ' Both fragments are spliced in verbatim: gSQLlimit directly after SELECT, gSQLwhere after
        ' the table name. A non-empty gSQLwhere must therefore start with its own clause keyword
        ' such as WHERE.
        strSQL = "SELECT " & gSQLlimit & " * FROM CODE_POS " & gSQLwhere

        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        Reader = Cmd.ExecuteReader()

        While Reader.Read()
            zCount = zCount + 1
            mCODE_POS = New CODE_POS
            mCODE_POS.CTPcodename = CheckDBNull(Reader!CTPcodename, enumObjectType.StrType)
            mCODE_POS.CTPindex = CheckDBNull(Reader!CTPindex, enumObjectType.StrType)
            mCODE_POS.CTPcodeart = CheckDBNull(Reader!CTPcodeart, enumObjectType.StrType)
            mCODE_POS.CTPsort = CheckDBNull(Reader!CTPsort, enumObjectType.LngType)
            mCODE_POS.CTPtxt1 = CheckDBNull(Reader!CTPtxt1, enumObjectType.StrType)
            mCODE_POS.CTPtxt2 = CheckDBNull(Reader!CTPtxt2, enumObjectType.StrType)
            mCODE_POS.CTPtxt3 = CheckDBNull(Reader!CTPtxt3, enumObjectType.StrType)
            mCODE_POS.CTPtxt4 = CheckDBNull(Reader!CTPtxt4, enumObjectType.StrType)
            mCODE_POS.CTPtxt5 = CheckDBNull(Reader!CTPtxt5, enumObjectType.StrType)
            mCODE_POS.CTPtxt6 = CheckDBNull(Reader!CTPtxt6, enumObjectType.StrType)
            mCODE_POS.CTPmemo1 = CheckDBNull(Reader!CTPmemo1, enumObjectType.StrType)
            mCODE_POS.CTPnum1 = CheckDBNull(Reader!CTPnum1, enumObjectType.DecType)
            mCODE_POS.CTPnum2 = CheckDBNull(Reader!CTPnum2, enumObjectType.DecType)
            mCODE_POS.CTPdat1 = CheckDBNull(Reader!CTPdat1, enumObjectType.DatType)
            mCODE_POS.CTPdat2 = CheckDBNull(Reader!CTPdat2, enumObjectType.DatType)
            mCODE_POS.CTPbemerkung = CheckDBNull(Reader!CTPbemerkung, enumObjectType.StrType)
            mCODE_POS.CTPloek = CheckDBNull(Reader!CTPloek, enumObjectType.StrType)
            mCODE_POS.CTPaeda = CheckDBNull(Reader!CTPaeda, enumObjectType.DatType)
            mCODE_POS.CTPaeuser = CheckDBNull(Reader!CTPaeuser, enumObjectType.StrType)
            mCODE_POS.CTPerda = CheckDBNull(Reader!CTPerda, enumObjectType.DatType)
            mCODE_POS.CTPeruser = CheckDBNull(Reader!CTPeruser, enumObjectType.StrType)
            lstCODE_POS.Add(zCount, mCODE_POS)
        End While
        Reader.Close()
        Exit Sub
' The error is shown and not raised, so the caller sees a failed load only as a short or empty
' list.
ErrHandler:
        If Not Reader Is Nothing Then
            If Not Reader.IsClosed Then Reader.Close()
        End If
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_CODE_POS")
    End Sub
    ''' <summary>
    ''' The argument is a row position matched against the counter keys (1 for the first row
    ''' loaded); Nothing comes back when no entry has that key.
    ''' </summary>
    Public Function Get_CODE_POS(ByVal mCTPcodename As Long) As CODE_POS
        Try
            Get_CODE_POS = lstCODE_POS.Item(mCTPcodename)
        Catch
            Get_CODE_POS = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Gives the number of rows from the last load; the setter discards any assigned value.
    ''' </summary>
    Public Property Count_CODE_POS() As Long

        Get
            Return lstCODE_POS.Count
        End Get

        Set(ByVal Value As Long)

        End Set

    End Property

End Class
