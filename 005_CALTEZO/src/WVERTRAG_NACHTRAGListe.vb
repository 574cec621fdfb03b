Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WVERTRAG_NACHTRAGListe
    ''' <summary>
    ''' Keys are Long counters 1, 2, 3… in reader order, not contract numbers, so the sort order
    ''' equals the query's row order.
    ''' </summary>
    Private lstWVERTRAG_NACHTRAG As System.Collections.SortedList

    ''' <summary>
    ''' gSQLlimit is placed right after SELECT and gSQLwhere after the FROM/JOIN clause, both
    ''' concatenated verbatim into the SQL text; gSQLwhere may therefore also carry ORDER BY.
    ''' </summary>
    Public Sub Load_WVERTRAG_NACHTRAG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nJoin As Boolean = False)
        Dim Count As Long
        Dim sWVERTRAG_NACHTRAG As WVERTRAG_NACHTRAG
        Dim CmdWVERTRAG_NACHTRAG As OleDb.OleDbCommand
        Dim RecWVERTRAG_NACHTRAG As OleDb.OleDbDataReader
        Dim strSQL As String

        ' Clearing happens before any query, so a failed load leaves only the rows added before
        ' the error.
        lstWVERTRAG_NACHTRAG.Clear()
        On Error GoTo ErrorHandler

        If nJoin = False Then
            strSQL = "SELECT " & gSQLlimit & " * FROM WVERTRAG_NACHTRAG " & gSQLwhere
        Else
            ' The LEFT JOIN keeps addenda whose contract row is missing; the WVERTRAG columns then
            ' arrive as DBNull and pass through CheckDBNull like the rest.
            strSQL = "SELECT " & gSQLlimit & " WVERTRAG_NACHTRAG.*, WVERTRAG.WVpr_brutto, WVERTRAG.WVvs_brutto, WVERTRAG.WVnt_brutto, WVERTRAG.WVvp_brutto  " & _
                     "FROM WVERTRAG_NACHTRAG  " & _
                     "LEFT JOIN WVERTRAG on WVERTRAG_NACHTRAG.WVNwvnr = WVERTRAG.WVwvnr " & gSQLwhere
        End If

        CmdWVERTRAG_NACHTRAG = New OleDb.OleDbCommand(strSQL, gCnn)
        RecWVERTRAG_NACHTRAG = CmdWVERTRAG_NACHTRAG.ExecuteReader
        Do While RecWVERTRAG_NACHTRAG.Read = True
            ' Count starts at 0, so the first row is stored under key 1 and the last under the
            ' total row count.
            Count = Count + 1
            sWVERTRAG_NACHTRAG = New WVERTRAG_NACHTRAG
            sWVERTRAG_NACHTRAG.WVNwvnr = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNwvnr"), enumObjectType.TypeLong)
            sWVERTRAG_NACHTRAG.WVNposnr = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNposnr"), enumObjectType.TypeLong)
            sWVERTRAG_NACHTRAG.WVNnachtragsart = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNnachtragsart"))
            sWVERTRAG_NACHTRAG.WVNangebotnr = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNangebotnr"))
            sWVERTRAG_NACHTRAG.WVNangebotdat = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNangebotdat"), enumObjectType.TypeDate)
            sWVERTRAG_NACHTRAG.WVNnetto = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNnetto"), enumObjectType.TypeDecimal)
            sWVERTRAG_NACHTRAG.WVNustproz = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNustproz"), enumObjectType.TypeDecimal)
            sWVERTRAG_NACHTRAG.WVNbrutto = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNbrutto"), enumObjectType.TypeDecimal)
            sWVERTRAG_NACHTRAG.WVNtext = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNtext"))
            sWVERTRAG_NACHTRAG.WVNgrundlage = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNgrundlage"))
            sWVERTRAG_NACHTRAG.WVNprognose = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNprognose"))
            sWVERTRAG_NACHTRAG.WVNgfnummer = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNgfnummer"), enumObjectType.TypeLong)
            sWVERTRAG_NACHTRAG.WVNgfnrpos = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNgfnrpos"), enumObjectType.TypeLong)
            sWVERTRAG_NACHTRAG.WVNloek = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNloek"))

            sWVERTRAG_NACHTRAG.WVNaeda = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNaeda"), enumObjectType.TypeDate)
            sWVERTRAG_NACHTRAG.WVNaeuser = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNaeuser"))
            sWVERTRAG_NACHTRAG.WVNerda = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNerda"), enumObjectType.TypeDate)
            sWVERTRAG_NACHTRAG.WVNeruser = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVNeruser"))
            '---------------------------------------------------------------------------------------------------------------------
            If nJoin = True Then
                '---------------------------------------------------------------------------------------------------------------------
                Select Case Programmoptionen.PARKM1.x2
                    ' The program option decides the factor only when the join was requested; for
                    ' any value other than N, J or A, _PrognoseFaktor keeps whatever the new
                    ' object starts with.
                    Case "N"
                        sWVERTRAG_NACHTRAG._PrognoseFaktor = 1

                    Case "J"
                        ' The zero check avoids division by zero; e.g. WVvp_brutto 1320,
                        ' WVvs_brutto 1000, WVnt_brutto 200 gives 1320 / 1200 = 1.1, while vs + nt
                        ' = 0 falls back to 1.
                        If CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVvs_brutto"), enumObjectType.TypeDecimal) + CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVnt_brutto"), enumObjectType.TypeDecimal) <> 0 Then
                            sWVERTRAG_NACHTRAG._PrognoseFaktor = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVvp_brutto"), enumObjectType.TypeDecimal) / (CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVvs_brutto"), enumObjectType.TypeDecimal) + CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVnt_brutto"), enumObjectType.TypeDecimal))
                        Else
                            sWVERTRAG_NACHTRAG._PrognoseFaktor = 1
                        End If

                    Case "A"
                        'prognp = prwert_neu / (vs_neu + nt_neu)
                        If CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVvs_brutto"), enumObjectType.TypeDecimal) + CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVnt_brutto"), enumObjectType.TypeDecimal) <> 0 Then
                            ' Same ratio as option J but with WVpr_brutto as numerator, e.g. 900 /
                            ' (800 + 100) = 1.
                            sWVERTRAG_NACHTRAG._PrognoseFaktor = CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVpr_brutto"), enumObjectType.TypeDecimal) / (CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVvs_brutto"), enumObjectType.TypeDecimal) + CheckDBNull(RecWVERTRAG_NACHTRAG.Item("WVnt_brutto"), enumObjectType.TypeDecimal))

                        Else
                            sWVERTRAG_NACHTRAG._PrognoseFaktor = 1
                        End If
                End Select
            End If
            '---------------------------------------------------------------------------------------------------------------------
            lstWVERTRAG_NACHTRAG.Add(Count, sWVERTRAG_NACHTRAG)
        Loop
        RecWVERTRAG_NACHTRAG.Close()
        Exit Sub
ErrorHandler:
        ' Errors end here: the reader is closed if still open, a message box shows the error, and
        ' the sub returns normally, so callers see only a shorter list.
        If Not RecWVERTRAG_NACHTRAG Is Nothing AndAlso Not RecWVERTRAG_NACHTRAG.IsClosed Then RecWVERTRAG_NACHTRAG.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_WVERTRAG_NACHTRAG")
    End Sub

    ''' <summary>
    ''' The setter is empty, so assigning a value has no effect; the getter reports the rows from
    ''' the last load.
    ''' </summary>
    Public Property Count_WVERTRAG_NACHTRAG() As Long
        Get
            Return lstWVERTRAG_NACHTRAG.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

    ''' <summary>
    ''' Despite the parameter name, the argument is matched against the 1-based counter keys, so
    ''' Get_WVERTRAG_NACHTRAG(1) returns the first loaded row; a key not in the list yields Nothing.
    ''' </summary>
    Public Function Get_WVERTRAG_NACHTRAG(ByVal mWVNwvnr As Long) As WVERTRAG_NACHTRAG
        Try
            Get_WVERTRAG_NACHTRAG = lstWVERTRAG_NACHTRAG.Item(mWVNwvnr)
        Catch
            Get_WVERTRAG_NACHTRAG = Nothing
        End Try
    End Function

    Public Sub New()
        lstWVERTRAG_NACHTRAG = New System.Collections.SortedList
    End Sub

End Class
