Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports System.Data.OleDb

Public Class DOK_MVListe
    ''' <summary>
    ''' Keyed by load order starting at 1, not by any column value; rebuilt from scratch on every
    ''' load.
    ''' </summary>
    Private lstDOK_MV As SortedList = New SortedList

    Public Sub Load_DOK_MV_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim i As Long

        ' Emptying the list first ensures entries from an earlier load never mix with this one's
        ' results.
        lstDOK_MV.Clear()

        ' On failure control goes to errLoad, which reports the error and returns, leaving
        ' whatever rows were already read.
        On Error GoTo errLoad

        Dim DOK_MV As DOK_MV
        Dim strSQL As String

        ' gSQLlimit lands between SELECT and *, and gSQLwhere follows the join text, which already
        ' ends in a space, so "WHERE DMVstoreid = 5" reads naturally after it.
        strSQL = "SELECT " & gSQLlimit & " * FROM DOK_MV INNER JOIN SYSTORE ON DOK_MV.DMVstoreid = SYSTORE.STstoreid " &
            gSQLwhere
        Dim cmd As New OleDbCommand(strSQL, gCnn)

        Dim aReader As OleDbDataReader = cmd.ExecuteReader()

        Do While aReader.Read()
            i = i + 1
            DOK_MV = New DOK_MV
            DOK_MV.DMVvertragsnr = CheckDBNull(aReader.Item("DMVvertragsnr"), enumObjectType.clnglng)
            DOK_MV.DMVstoreid = CheckDBNull(aReader.Item("DMVstoreid"), enumObjectType.clnglng)
            DOK_MV.DMVloek = CheckDBNull(aReader.Item("DMVloek"), enumObjectType.cclstring)
            DOK_MV.DMVaeda = CheckDBNull(aReader.Item("DMVaeda"), enumObjectType.clngdate)
            DOK_MV.DMVaeuser = CheckDBNull(aReader.Item("DMVaeuser"), enumObjectType.cclstring)
            DOK_MV.DMVerda = CheckDBNull(aReader.Item("DMVerda"), enumObjectType.clngdate)
            DOK_MV.DMVeruser = CheckDBNull(aReader.Item("DMVeruser"), enumObjectType.cclstring)

            ' Only title and description are taken from SYSTORE here.
            DOK_MV._STtitel = CheckDBNull(aReader.Item("STtitel"), enumObjectType.cclstring)
            DOK_MV._STdescription = CheckDBNull(aReader.Item("STdescription"), enumObjectType.cclstring)

            ' With i incremented above, keys run 1, 2, 3 in the order the reader returns rows.
            lstDOK_MV.Add(i, DOK_MV)
            DOK_MV = Nothing
        Loop
        aReader.Close()

        Exit Sub
errLoad:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_MV")
    End Sub

    Public Function Get_DOK_MV(mDMVvertragsnr As Long) As DOK_MV
        Try
            ' Returns Nothing when no entry has this key, because SortedList yields Nothing for an
            ' absent key and the Catch covers any exception.
            Get_DOK_MV = CType((lstDOK_MV.Item(mDMVvertragsnr)), DOK_MV)
        Catch
            Get_DOK_MV = Nothing
        End Try
    End Function

    Public Property Count_DOK_MV() As Long
        Get
            Count_DOK_MV = lstDOK_MV.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
