''' <summary>
''' Loads rows of the KVERTRAG_SWK table into an in-memory SortedList and serves them by key and by
''' count. Load_KVERTRAG_SWK_Liste must run first: it empties the list and stores each row it reads
''' as a new KVERTRAG_SWK under a running row number, so lookups and the count reflect only the
''' latest load.
''' </summary>
Public Class KVERTRAG_SWKListe
    ''' <summary>
    ''' Keys are Long row ordinals starting at 1, in the order the reader returned the rows.
    ''' </summary>
    Dim lstKVERTRAG_SWK As New SortedList
    Public Sub Load_KVERTRAG_SWK_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim i As Long
        Dim SQL As String
        ' The list is cleared before the error handler is set, so rows from an earlier call never
        ' survive. Rows added before a failure stay in the list.
        lstKVERTRAG_SWK.Clear()
        On Error GoTo Err_Form
        Dim tmpKVERTRAG_SWK As KVERTRAG_SWK
        Dim Cmd As OleDb.OleDbCommand
        Dim rsds As OleDb.OleDbDataReader
        ' For example, "TOP 10" and "WHERE KSKprojektnr = 5" give "SELECT TOP 10 * FROM
        ' KVERTRAG_SWK WHERE KSKprojektnr = 5". Empty strings read the whole table.
        SQL = "SELECT " & gSQLlimit & " * FROM KVERTRAG_SWK " & gSQLwhere
        Cmd = New OleDb.OleDbCommand(SQL, GCON.syKonstanten.gCnn)
        rsds = Cmd.ExecuteReader
        Do While rsds.Read()
            ' The third row read is stored under key 3.
            i = i + 1
            tmpKVERTRAG_SWK = New KVERTRAG_SWK()
            tmpKVERTRAG_SWK.KSKvertragsnr = GCON.syFunktionen.CheckDBNull(rsds("KSKvertragsnr"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKswnr = GCON.syFunktionen.CheckDBNull(rsds("KSKswnr"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKprojektnr = GCON.syFunktionen.CheckDBNull(rsds("KSKprojektnr"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKeinheitennr = GCON.syFunktionen.CheckDBNull(rsds("KSKeinheitennr"), GCON.syKonstanten.enumObjectType.tString)
            tmpKVERTRAG_SWK.KSKnetto = GCON.syFunktionen.CheckDBNull(rsds("KSKnetto"), GCON.syKonstanten.enumObjectType.tDecimal)
            tmpKVERTRAG_SWK.KSKmwstproz = GCON.syFunktionen.CheckDBNull(rsds("KSKmwstproz"), GCON.syKonstanten.enumObjectType.tDecimal)
            tmpKVERTRAG_SWK.KSKmwst = GCON.syFunktionen.CheckDBNull(rsds("KSKmwst"), GCON.syKonstanten.enumObjectType.tDecimal)
            tmpKVERTRAG_SWK.KSKbrutto = GCON.syFunktionen.CheckDBNull(rsds("KSKbrutto"), GCON.syKonstanten.enumObjectType.tDecimal)
            tmpKVERTRAG_SWK.KSKdatum = GCON.syFunktionen.CheckDBNull(rsds("KSKdatum"), GCON.syKonstanten.enumObjectType.tDate)
            tmpKVERTRAG_SWK.KSKbeschreibung = GCON.syFunktionen.CheckDBNull(rsds("KSKbeschreibung"), GCON.syKonstanten.enumObjectType.tString)
            tmpKVERTRAG_SWK.KSKgfnummer = GCON.syFunktionen.CheckDBNull(rsds("KSKgfnummer"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKgfnrpos = GCON.syFunktionen.CheckDBNull(rsds("KSKgfnrpos"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKstoreid = GCON.syFunktionen.CheckDBNull(rsds("KSKstoreid"), GCON.syKonstanten.enumObjectType.tInteger)
            tmpKVERTRAG_SWK.KSKkzth = GCON.syFunktionen.CheckDBNull(rsds("KSKkzth"), GCON.syKonstanten.enumObjectType.tString)
            tmpKVERTRAG_SWK.KSKaeda = GCON.syFunktionen.CheckDBNull(rsds("KSKaeda"), GCON.syKonstanten.enumObjectType.tDate)
            tmpKVERTRAG_SWK.KSKaeuser = GCON.syFunktionen.CheckDBNull(rsds("KSKaeuser"), GCON.syKonstanten.enumObjectType.tString)
            tmpKVERTRAG_SWK.KSKerda = GCON.syFunktionen.CheckDBNull(rsds("KSKerda"), GCON.syKonstanten.enumObjectType.tDate)
            tmpKVERTRAG_SWK.KSKeruser = GCON.syFunktionen.CheckDBNull(rsds("KSKeruser"), GCON.syKonstanten.enumObjectType.tString)
            lstKVERTRAG_SWK.Add(i, tmpKVERTRAG_SWK)
        Loop
        rsds.Close()
        Exit Sub
Err_Form:
        ' Closes a still-open reader, then reports the error number and text without rethrowing.
        If rsds IsNot Nothing AndAlso Not rsds.IsClosed Then rsds.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_SWK")
        Exit Sub
    End Sub
    Public Function Get_KVERTRAG_SWK(ByVal mKSKvertragsnr As Long) As KVERTRAG_SWK
        Try
            ' The argument is matched against the row ordinals, so 1 returns the first row read. A
            ' missing key or any exception yields Nothing.
            Get_KVERTRAG_SWK = lstKVERTRAG_SWK(mKSKvertragsnr)
        Catch
            Get_KVERTRAG_SWK = Nothing
        End Try
    End Function
    Public Property Count_KVERTRAG_SWK As Long
        Get
            Count_KVERTRAG_SWK = lstKVERTRAG_SWK.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
