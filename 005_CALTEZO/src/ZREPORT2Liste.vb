''' <summary>
''' Loads rows of the ZREPORT2 table through the shared OleDb connection into an in-memory sorted
''' list, then serves single rows and the row count from that list. Each row is keyed by a running
''' row number that starts at 1 and follows the reader's order. Load_ZREPORT2_Liste must run before
''' Get_ZREPORT2 or Count_ZREPORT2 return anything, and each load clears the previous contents.
''' </summary>
Public Class ZREPORT2Liste
    Private lstZREPORT2 As New SortedList

    ''' <summary>
    ''' Both parameters are raw SQL fragments. gSQLlimit goes between SELECT and the column list,
    ''' and gSQLwhere goes after the table name, so "TOP 10" and "WHERE Sort &gt; 0" give "SELECT
    ''' TOP 10 * FROM ZREPORT2 WHERE Sort &gt; 0". Empty strings load the whole table.
    ''' </summary>
    Public Sub Load_ZREPORT2_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        lstZREPORT2.Clear()
        Dim objZREPORT2 As ZREPORT2
        Dim intZ As Long
        ' Any error after this point jumps to Errlabel and is shown in a message box, and the list
        ' keeps the rows added before the failure.
        On Error GoTo Errlabel
        Dim sqlcmd As OleDb.OleDbCommand
        Dim SQL As String
        Dim sqlreader As OleDb.OleDbDataReader
        SQL = "SELECT " & gSQLlimit & " * FROM ZREPORT2 " & gSQLwhere
        sqlcmd = New OleDb.OleDbCommand(SQL, GCON.syKonstanten.gCnn)
        sqlreader = sqlcmd.ExecuteReader
        Do While sqlreader.Read
            ' intZ starts at 0, so the first row read gets key 1, the second key 2, and so on.
            intZ = intZ + 1
            objZREPORT2 = New ZREPORT2
            objZREPORT2.Herkunft = GCON.syFunktionen.CheckDBNull(sqlreader("Herkunft"), GCON.syKonstanten.enumObjectType.StringType)
            objZREPORT2.Sort = GCON.syFunktionen.CheckDBNull(sqlreader("Sort"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V01 = GCON.syFunktionen.CheckDBNull(sqlreader("V01"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V02 = GCON.syFunktionen.CheckDBNull(sqlreader("V02"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V03 = GCON.syFunktionen.CheckDBNull(sqlreader("V03"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V04 = GCON.syFunktionen.CheckDBNull(sqlreader("V04"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V05 = GCON.syFunktionen.CheckDBNull(sqlreader("V05"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V06 = GCON.syFunktionen.CheckDBNull(sqlreader("V06"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V07 = GCON.syFunktionen.CheckDBNull(sqlreader("V07"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V08 = GCON.syFunktionen.CheckDBNull(sqlreader("V08"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V09 = GCON.syFunktionen.CheckDBNull(sqlreader("V09"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V10 = GCON.syFunktionen.CheckDBNull(sqlreader("V10"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V11 = GCON.syFunktionen.CheckDBNull(sqlreader("V11"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.V12 = GCON.syFunktionen.CheckDBNull(sqlreader("V12"), GCON.syKonstanten.enumObjectType.LongType)
            objZREPORT2.Total = GCON.syFunktionen.CheckDBNull(sqlreader("Total"), GCON.syKonstanten.enumObjectType.LongType)

            lstZREPORT2.Add(intZ, objZREPORT2)


        Loop
        sqlreader.Close()
        Exit Sub

Errlabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZREPORT2")
    End Sub
    ''' <summary>
    ''' Looks up by list key, which is the row's position in the last load (1 for the first row),
    ''' not the Herkunft column. It returns Nothing when no row has that position.
    ''' </summary>
    Public Function Get_ZREPORT2(ByVal mHerkunft As Long) As ZREPORT2
        Try
            Return lstZREPORT2.Item(mHerkunft)
        Catch

            Return Nothing
        End Try
    End Function

    Public Property Count_ZREPORT2() As Long
        Get
            ' Number of rows added by the most recent load.
            Return lstZREPORT2.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
