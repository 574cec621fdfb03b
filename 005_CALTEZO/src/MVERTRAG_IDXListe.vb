''' <summary>
''' Loads rows of table MVERTRAG_IDX into an in-memory SortedList and hands them out one at a time.
''' Load_MVERTRAG_IDX_Liste builds a SELECT from two caller-supplied SQL fragments and runs it on
''' the shared connection GCON.syKonstanten.gCnn. It turns each row into an MVERTRAG_IDX object and
''' stores it under a running number starting at 1. Get_MVERTRAG_IDX and Count_MVERTRAG_IDX then
''' read that list, so the load must run first; Clear empties it again.
''' </summary>
Public Class MVERTRAG_IDXListe

    ''' <summary>
    ''' Holds the loaded MVERTRAG_IDX objects keyed by a Long row counter, so they are ordered by
    ''' the order the reader returned the rows, not by any column value.
    ''' </summary>
    Private lstMVERTRAG_IDX As New SortedList

#Region "Collection"


    Public Sub Load_MVERTRAG_IDX_Liste(gSQLlimit As String, gSQLwhere As String)


        Dim xMVERTRAG_IDX As MVERTRAG_IDX
        Dim MVERTRAG_IDXCmd As OleDb.OleDbCommand
        Dim MVERTRAG_IDXReader As OleDb.OleDbDataReader
        Dim lfd As Long

        ' The list is emptied before the error handler is armed, so a load never mixes old rows
        ' with new ones; rows added before an error do stay in the list.
        lstMVERTRAG_IDX.Clear()

        On Error GoTo Error_Handler

        ' gSQLlimit sits between SELECT and *, and gSQLwhere follows the table name, so each must
        ' carry its own keywords: "TOP 10" and "WHERE MVIvertragsnr = 5" give SELECT TOP 10 * FROM
        ' MVERTRAG_IDX WHERE MVIvertragsnr = 5.
        Dim strSQL As String = "SELECT " & gSQLlimit & " " &
                               "* FROM MVERTRAG_IDX " &
                               gSQLwhere

        MVERTRAG_IDXCmd = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        MVERTRAG_IDXReader = MVERTRAG_IDXCmd.ExecuteReader

        Do While MVERTRAG_IDXReader.Read()
            lfd += 1
            xMVERTRAG_IDX = New MVERTRAG_IDX
            xMVERTRAG_IDX.MVIvertragsnr = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIvertragsnr"), GCON.syKonstanten.enumObjectType.CLng)
            xMVERTRAG_IDX.MVIgueltigab = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIgueltigab"), GCON.syKonstanten.enumObjectType.CDate)
            xMVERTRAG_IDX.MVIvpi = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIvpi"), GCON.syKonstanten.enumObjectType.CStr)
            xMVERTRAG_IDX.MVImonat = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVImonat"), GCON.syKonstanten.enumObjectType.CDate)
            xMVERTRAG_IDX.MVIwert = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIwert"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVIdelta = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIdelta"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVInetto1 = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVInetto1"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVIbrutto1 = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIbrutto1"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVInetto2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVInetto2"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVIbrutto2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIbrutto2"), GCON.syKonstanten.enumObjectType.CDec)
            xMVERTRAG_IDX.MVIaeda = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIaeda"), GCON.syKonstanten.enumObjectType.CDate)
            xMVERTRAG_IDX.MVIaeuser = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIaeuser"), GCON.syKonstanten.enumObjectType.CStr)
            xMVERTRAG_IDX.MVIerda = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIerda"), GCON.syKonstanten.enumObjectType.CDate)
            xMVERTRAG_IDX.MVIeruser = GCON.syFunktionen.CheckDBNull(MVERTRAG_IDXReader("MVIeruser"), GCON.syKonstanten.enumObjectType.CStr)

            lstMVERTRAG_IDX.Add(lfd, xMVERTRAG_IDX)
        Loop

        MVERTRAG_IDXReader.Close()

        Exit Sub

Error_Handler:
        If MVERTRAG_IDXReader IsNot Nothing Then MVERTRAG_IDXReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_IDX")

    End Sub

    Public Function Get_MVERTRAG_IDX(mMVIvertragsnr As Long) As MVERTRAG_IDX
        Try
            ' The key is the row counter from Load, so the argument is matched against a 1-based
            ' position, not against the MVIvertragsnr column; the non-generic SortedList indexer
            ' yields Nothing for an absent key.
            Get_MVERTRAG_IDX = lstMVERTRAG_IDX.Item(mMVIvertragsnr)
        Catch
            Get_MVERTRAG_IDX = Nothing
        End Try
    End Function

    Public Property Count_MVERTRAG_IDX As Long
        Get
            Count_MVERTRAG_IDX = lstMVERTRAG_IDX.Count
        End Get
        Set(value As Long)
        End Set
    End Property

    Public Function Clear()
        lstMVERTRAG_IDX.Clear()
    End Function
#End Region

End Class
