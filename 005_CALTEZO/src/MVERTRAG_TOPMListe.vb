Option Strict Off
Option Explicit On
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds the result of one query on MVERTRAG_TOPM as records keyed by read order; Load fills the
''' list, and Get and Count read from it.
''' </summary>
Public Class MVERTRAG_TOPMListe

    ''' <summary>
    ''' The keys are Long counters 1..n assigned in reader order, so they are positions, not
    ''' contract numbers.
    ''' </summary>
    Private lstMVERTRAG_TOPM As New SortedList   'Liste der MVERTRAG_TOPM

    ''' <summary>
    ''' The query is built as text: gSQLlimit goes between SELECT and *, and gSQLwhere follows the
    ''' table name. With both empty, the text is "SELECT  * FROM MVERTRAG_TOPM " and every row is
    ''' loaded.
    ''' </summary>
    Public Sub Load_MVERTRAG_TOPM_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lngI As Long
        ' The list is cleared before the query runs, so after an error it holds only the rows read
        ' before the failure.
        lstMVERTRAG_TOPM.Clear()

        On Error GoTo Error_Handler

        Dim strSQL As String
        Dim cmdSQL As OleDb.OleDbCommand
        Dim drSQL As OleDb.OleDbDataReader
        Dim loMVERTRAG_TOPM As MVERTRAG_TOPM

        strSQL = "SELECT " & gSQLlimit & " * FROM MVERTRAG_TOPM " & gSQLwhere
        cmdSQL = New OleDb.OleDbCommand(strSQL, gCnn)
        drSQL = cmdSQL.ExecuteReader
        Do While drSQL.Read = True
            ' lngI starts at 0, so the first record gets key 1.
            lngI = lngI + 1
            loMVERTRAG_TOPM = New MVERTRAG_TOPM
            loMVERTRAG_TOPM.MVTvertragsnr = CheckDBNull(drSQL.Item("MVTvertragsnr"), enumObjectType.ObjLong)
            loMVERTRAG_TOPM.MVTprojektnr = CheckDBNull(drSQL.Item("MVTprojektnr"), enumObjectType.ObjLong)
            loMVERTRAG_TOPM.MVTeinheitennr = CheckDBNull(drSQL.Item("MVTeinheitennr"), enumObjectType.ObjString)
            loMVERTRAG_TOPM.MVTdatum = CheckDBNull(drSQL.Item("MVTdatum"), enumObjectType.ObjDate)
            loMVERTRAG_TOPM.MVTnetto = CheckDBNull(drSQL.Item("MVTnetto"), enumObjectType.ObjDecimal)
            loMVERTRAG_TOPM.MVTmwstproz = CheckDBNull(drSQL.Item("MVTmwstproz"), enumObjectType.ObjDecimal)
            loMVERTRAG_TOPM.MVTmwst = CheckDBNull(drSQL.Item("MVTmwst"), enumObjectType.ObjDecimal)
            loMVERTRAG_TOPM.MVTbrutto = CheckDBNull(drSQL.Item("MVTbrutto"), enumObjectType.ObjDecimal)
            loMVERTRAG_TOPM.MVTloek = CheckDBNull(drSQL.Item("MVTloek"), enumObjectType.ObjString)
            loMVERTRAG_TOPM.MVTaeda = CheckDBNull(drSQL.Item("MVTaeda"), enumObjectType.ObjDate)
            loMVERTRAG_TOPM.MVTaeuser = CheckDBNull(drSQL.Item("MVTaeuser"), enumObjectType.ObjString)
            loMVERTRAG_TOPM.MVTerda = CheckDBNull(drSQL.Item("MVTerda"), enumObjectType.ObjDate)
            loMVERTRAG_TOPM.MVTeruser = CheckDBNull(drSQL.Item("MVTeruser"), enumObjectType.ObjString)
            lstMVERTRAG_TOPM.Add(lngI, loMVERTRAG_TOPM)
        Loop
        drSQL.Close()
        Exit Sub
Error_Handler:
        ' Closes the reader if it is still open, then reports the error; the sub returns without
        ' raising.
        If Not drSQL Is Nothing AndAlso Not drSQL.IsClosed Then drSQL.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_TOPM")
    End Sub

    ''' <summary>
    ''' The argument is used as a list key, i.e. a 1-based read position from Load; SortedList
    ''' returns Nothing for a key that is not present.
    ''' </summary>
    Public Function Get_MVERTRAG_TOPM(ByVal mMVTvertragsnr As Long) As MVERTRAG_TOPM

        Try
            Get_MVERTRAG_TOPM = lstMVERTRAG_TOPM.Item(mMVTvertragsnr)
        Catch
            Get_MVERTRAG_TOPM = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter is empty, so assignments are ignored and the value always comes from the list.
    ''' </summary>
    Public Property Count_MVERTRAG_TOPM() As Long
        'SICHERE Abfrage der Anzahl Einträge!!
        Get
            Return lstMVERTRAG_TOPM.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
