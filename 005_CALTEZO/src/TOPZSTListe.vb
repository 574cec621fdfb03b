Imports GCON

Public Class TOPZSTListe
    ''' <summary>
    ''' Holds the loaded rows, keyed by a Long counter that starts at 1 and follows the reader's row
    ''' order.
    ''' </summary>
    Private lstTOPZST As New SortedList

    Public Sub Load_TOPZST_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim xTOPZST As CALTEZO.TOPZST
        Dim i As Long
        Dim sSQL As String
        Dim gDBCmd As OleDb.OleDbCommand
        Dim gDBRead As OleDb.OleDbDataReader

        ' The list is cleared first, so a failed load leaves only the rows read before the error.
        lstTOPZST.Clear()

        On Error GoTo DBErrorHandler
        ' Both arguments go into the SQL text as given: "TOP 10" and "WHERE TZSloek = ''" give
        ' "SELECT TOP 10 * FROM TOPZST WHERE TZSloek = ''".
        sSQL = "SELECT " & gSQLlimit & " * FROM TOPZST " & gSQLwhere
        gDBCmd = New OleDb.OleDbCommand(sSQL, gCnn)

        gDBRead = gDBCmd.ExecuteReader()
        While gDBRead.Read
            i = i + 1
            xTOPZST = New CALTEZO.TOPZST
            xTOPZST.TZSprojektnr = CheckDBNull(gDBRead.Item("TZSprojektnr"), enumObjectType.longInteger)
            xTOPZST.TZSeinheitennr = CheckDBNull(gDBRead.Item("TZSeinheitennr"))
            xTOPZST.TZSart = CheckDBNull(gDBRead.Item("TZSart"))
            xTOPZST.TZSdatum = CheckDBNull(gDBRead.Item("TZSdatum"), enumObjectType.Datum)
            xTOPZST.TZSwert = CheckDBNull(gDBRead.Item("TZSwert"), enumObjectType.dblSingle)
            xTOPZST.TZSloek = CheckDBNull(gDBRead.Item("TZSloek"))
            xTOPZST.TZSaeda = CheckDBNull(gDBRead.Item("TZSaeda"), enumObjectType.Datum)
            xTOPZST.TZSaeuser = CheckDBNull(gDBRead.Item("TZSaeuser"))
            xTOPZST.TZSerda = CheckDBNull(gDBRead.Item("TZSerda"), enumObjectType.Datum)
            xTOPZST.TZSeruser = CheckDBNull(gDBRead.Item("TZSeruser"))
            ' The key is the row position, not TZSprojektnr.
            lstTOPZST.Add(i, xTOPZST)
        End While
        gDBRead.Close()
        Exit Sub

        DBErrorHandler:
        If Not gDBRead Is Nothing Then gDBRead.Close()
        ' Errors are shown to the user and the sub returns, so callers never get an exception.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_TOPZST")
        Exit Sub
    End Sub

    Public Function Get_TOPZST(ByVal mTZSprojektnr As Long) As CALTEZO.TOPZST
        Try
            ' The argument is matched against the row counters assigned during loading; an absent
            ' key returns Nothing.
            Return lstTOPZST(mTZSprojektnr)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes are ignored because the setter is empty.
    ''' </summary>
    Public Property Count_TOPZST() As Long
        Get
            Count_TOPZST = lstTOPZST.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
