Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class KVERTRAG_BGListe
    ''' <summary>
    ''' Holds the loaded rows, keyed by a 1-based running counter in the order the reader returned
    ''' them, not by contract number.
    ''' </summary>
    Private lstKVERTRAG_BG As SortedList

    Sub New()
        lstKVERTRAG_BG = New SortedList
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the database: gSQLlimit is placed directly after SELECT and gSQLwhere
    ''' is appended after the last join, so the caller supplies those clauses as complete SQL text.
    ''' </summary>
    Sub Load_KVERTRAG_BG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim Cnt As Long

        ' Clearing comes before the error handler, so a failed load still leaves no rows from the
        ' previous load, only those read before the error.
        lstKVERTRAG_BG.Clear()
        On Error GoTo Fehler

        Dim mSql As String
        ' The inner joins drop guarantee rows whose contract or project is missing, while the
        ' three address joins are left joins, so rows without addresses are kept with empty
        ' address columns.
        mSql = "SELECT " & gSQLlimit & " KVERTRAG_BG.*, " & _
               " KVERTRAG.KVKtops, " & _
               " PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " & _
               " ADRESSE1.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube " & _
               " FROM (((( " & _
               " KVERTRAG_BG INNER JOIN KVERTRAG ON KVERTRAG_BG.KVBvertragsnr = KVERTRAG.KVKvertragsnr) " & _
               " INNER JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) " & _
               " LEFT JOIN ADRESSE AS ADRESSE1 on KVERTRAG.KVKadnr = ADRESSE1.ADadnr) " & _
               " LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr) " & _
               " LEFT JOIN ADRESSE AS ADRESSE3 on KVERTRAG_BG.KVBadnrbank = ADRESSE3.ADadnr " & _
               gSQLwhere

        ' Runs on the shared connection gCnn, which must already be open.
        Dim KVERTRAG_BGCmd As New OleDb.OleDbCommand(mSql, gCnn)
        Dim KVERTRAG_BGRead As OleDb.OleDbDataReader = KVERTRAG_BGCmd.ExecuteReader

        Do While KVERTRAG_BGRead.Read
            ' The counter becomes the list key, so the first row gets key 1, the second key 2, and
            ' so on.
            Cnt = Cnt + 1
            Dim mKVERTRAG_BG As KVERTRAG_BG
            mKVERTRAG_BG = New KVERTRAG_BG()
            mKVERTRAG_BG.KVBvertragsnr = CheckDBNull(KVERTRAG_BGRead.Item("KVBvertragsnr"), enumObjectType.TypeLong)
            mKVERTRAG_BG.KVBposnr = CheckDBNull(KVERTRAG_BGRead.Item("KVBposnr"), enumObjectType.TypeLong)
            mKVERTRAG_BG.KVBgarantieart = CheckDBNull(KVERTRAG_BGRead.Item("KVBgarantieart"), enumObjectType.StrType)
            mKVERTRAG_BG.KVBadnrbank = CheckDBNull(KVERTRAG_BGRead.Item("KVBadnrbank"), enumObjectType.TypeLong)
            mKVERTRAG_BG.KVBadnrbankP = CheckDBNull(KVERTRAG_BGRead.Item("KVBadnrbankP"), enumObjectType.TypeLong)
            mKVERTRAG_BG.KVBbetrag = CheckDBNull(KVERTRAG_BGRead.Item("KVBbetrag"), enumObjectType.TypeDecimal)
            mKVERTRAG_BG.KVBeinmalerlag = CheckDBNull(KVERTRAG_BGRead.Item("KVBeinmalerlag"), enumObjectType.TypeDecimal)
            mKVERTRAG_BG.KVBdatausgestellt = CheckDBNull(KVERTRAG_BGRead.Item("KVBdatausgestellt"), enumObjectType.TypeDate)
            mKVERTRAG_BG.KVBdatablauf = CheckDBNull(KVERTRAG_BGRead.Item("KVBdatablauf"), enumObjectType.TypeDate)
            mKVERTRAG_BG.KVBdatrueckgabe = CheckDBNull(KVERTRAG_BGRead.Item("KVBdatrueckgabe"), enumObjectType.TypeDate)
            mKVERTRAG_BG.KVBstoreid = CheckDBNull(KVERTRAG_BGRead.Item("KVBstoreid"), enumObjectType.TypeLong)
            mKVERTRAG_BG.KVBnummer = CheckDBNull(KVERTRAG_BGRead.Item("KVBnummer"), enumObjectType.StrType)
            mKVERTRAG_BG.KVBbemerkung = CheckDBNull(KVERTRAG_BGRead.Item("KVBbemerkung"), enumObjectType.StrType)
            mKVERTRAG_BG.KVBloek = CheckDBNull(KVERTRAG_BGRead.Item("KVBloek"), enumObjectType.StrType)
            mKVERTRAG_BG.KVBaeda = CheckDBNull(KVERTRAG_BGRead.Item("KVBaeda"), enumObjectType.TypeDate)
            mKVERTRAG_BG.KVBaeuser = CheckDBNull(KVERTRAG_BGRead.Item("KVBaeuser"), enumObjectType.StrType)
            mKVERTRAG_BG.KVBerda = CheckDBNull(KVERTRAG_BGRead.Item("KVBerda"), enumObjectType.TypeDate)
            mKVERTRAG_BG.KVBeruser = CheckDBNull(KVERTRAG_BGRead.Item("KVBeruser"), enumObjectType.StrType)

            ' Combines the first and second contract address texts into one value separated by a
            ' line break.
            mKVERTRAG_BG._ADsube = CheckDBNull(KVERTRAG_BGRead.Item("AD1sube"), enumObjectType.StrType)
            mKVERTRAG_BG._ADsube = mKVERTRAG_BG._ADsube & vbNewLine & CheckDBNull(KVERTRAG_BGRead.Item("AD2sube"), enumObjectType.StrType)

            ' The third address comes from the bank address number on the guarantee row itself,
            ' not from the contract.
            mKVERTRAG_BG._ADsubeB = CheckDBNull(KVERTRAG_BGRead.Item("AD3sube"), enumObjectType.StrType)
            mKVERTRAG_BG._PJprojektnr = CheckDBNull(KVERTRAG_BGRead.Item("PJprojektnr"), enumObjectType.TypeLong)
            mKVERTRAG_BG._PJname = CheckDBNull(KVERTRAG_BGRead.Item("PJname"), enumObjectType.StrType)
            mKVERTRAG_BG._PJkurzzeichen = CheckDBNull(KVERTRAG_BGRead.Item("PJkurzzeichen"), enumObjectType.StrType)

            mKVERTRAG_BG._KVKtops = CheckDBNull(KVERTRAG_BGRead.Item("KVKtops"), enumObjectType.StrType)
            ' Keeps the full KVKtops text above and stores only its first "|"-separated part as
            ' _KVKtop1, for example "A|B|C" gives "A" and text without a pipe gives the whole
            ' string.
            Dim sSplit() As String = CheckDBNull(KVERTRAG_BGRead.Item("KVKtops"), enumObjectType.StrType).ToString.Split("|"c)
            If sSplit.Length = 0 Then
                mKVERTRAG_BG._KVKtop1 = CheckDBNull(KVERTRAG_BGRead.Item("KVKtops"), enumObjectType.StrType)
            Else
                mKVERTRAG_BG._KVKtop1 = sSplit(0)
            End If

            lstKVERTRAG_BG.Add(Cnt, mKVERTRAG_BG)

        Loop
        KVERTRAG_BGRead.Close()

        ' Leaves before the handler label so a successful load does not show the error message.
        Exit Sub
Fehler:
        ' On any error the reader is closed if it was opened, and the list keeps the rows added so
        ' far.
        If KVERTRAG_BGRead IsNot Nothing AndAlso Not KVERTRAG_BGRead.IsClosed Then KVERTRAG_BGRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_BG")
    End Sub

    ''' <summary>
    ''' Looks up the entry whose key equals the given number; since keys are load counters, this
    ''' matches by load position, and any lookup exception yields Nothing.
    ''' </summary>
    Function Get_KVERTRAG_BG(ByVal mKVBvertragsnr As Long) As KVERTRAG_BG
        Dim mKVERTRAG_BG As KVERTRAG_BG
        Try
            mKVERTRAG_BG = lstKVERTRAG_BG.Item(mKVBvertragsnr)
        Catch ex As Exception
            mKVERTRAG_BG = Nothing
        End Try

        Return mKVERTRAG_BG

    End Function

    ''' <summary>
    ''' Returns the number of rows from the last load.
    ''' </summary>
    Public Property Count_KVERTRAG_BG() As Long
        Get
            Return lstKVERTRAG_BG.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
