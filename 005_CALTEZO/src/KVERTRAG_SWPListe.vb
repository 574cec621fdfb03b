Option Strict On
Option Explicit On

Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Loads rows of the KVERTRAG_SWP table through the connection gCnn from syKonstanten into an
''' in-memory SortedList, and serves them back by key or by count. Each load method first clears the
''' list, then runs its query and wraps each reader row in a KVERTRAG_SWP object keyed by a running
''' row number. One load gives full rows joined to KVERTRAG_SWK; the other gives totals per
''' position. Get_KVERTRAG_SWP and Count_KVERTRAG_SWP read whatever the most recent load left in the
''' list, so a load must run before them.
''' </summary>
Public Class KVERTRAG_SWPListe
     ''' <summary>
     ''' Holds the loaded KVERTRAG_SWP objects keyed by a Long counter starting at 1, so iteration
     ''' order follows the order in which the reader returned rows.
     ''' </summary>
     Dim lstKVERTRAG_SWP As New SortedList


    ''' <summary>
    ''' Both filter strings are spliced into the SQL text as given: gSQLlimit goes between SELECT
    ''' and the column list, and gSQLwhere goes after the join, so gSQLwhere must carry its own
    ''' WHERE keyword when it is used.
    ''' </summary>
    Public Sub Load_KVERTRAG_SWP_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim myC As Long
        ' The list is cleared before the error handler is armed, so even a failing query leaves no
        ' rows from an earlier load.
        lstKVERTRAG_SWP.Clear()
        On Error GoTo err_

        Dim KVERTRAG_SWPx As KVERTRAG_SWP

        Dim r As OleDb.OleDbDataReader

        Dim gSQL As String

        gSQL = "SELECT " & gSQLlimit & " * " & vbCrLf
        gSQL = gSQL & "FROM KVERTRAG_SWP LEFT JOIN KVERTRAG_SWK " & vbCrLf
        ' The LEFT JOIN keeps payment rows that have no matching KVERTRAG_SWK row; for those rows
        ' KSKkzth comes back null.
        gSQL = gSQL & " on KVERTRAG_SWK.KSKvertragsnr = KVERTRAG_SWP.KSPvertragsnr AND " & vbCrLf
        gSQL = gSQL & "    KVERTRAG_SWK.KSKswnr = KVERTRAG_SWP.KSPswnr " & vbCrLf
        gSQL = gSQL & gSQLwhere & vbCrLf

        Dim ocmd As OleDb.OleDbCommand
        ocmd = New OleDb.OleDbCommand(gSQL, syKonstanten.gCnn)
        r = ocmd.ExecuteReader()
        While r.Read

            ' myC starts at 0, so the first row gets key 1, the second key 2, and so on; keys
            ' never repeat, so Add cannot collide.
            myC = myC + 1

            KVERTRAG_SWPx = New KVERTRAG_SWP

            ' Every column passes through CheckDBNull with its expected type before the CType
            ' cast.
            KVERTRAG_SWPx.KSPvertragsnr = CType(CheckDBNull(r.Item("KSPvertragsnr"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSPswnr = CType(CheckDBNull(r.Item("KSPswnr"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSPposnr = CType(CheckDBNull(r.Item("KSPposnr"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSPtext = CType(CheckDBNull(r.Item("KSPtext"), enumObjectType.TYPE_STR_VALUE), String)
            KVERTRAG_SWPx.KSPzahlung = CType(CheckDBNull(r.Item("KSPzahlung"), enumObjectType.TYPE_STR_VALUE), String)
            KVERTRAG_SWPx.KSPanteilproz = CType(CheckDBNull(r.Item("KSPanteilproz"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPnetto = CType(CheckDBNull(r.Item("KSPnetto"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPmwstproz = CType(CheckDBNull(r.Item("KSPmwstproz"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPmwst = CType(CheckDBNull(r.Item("KSPmwst"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPbrutto = CType(CheckDBNull(r.Item("KSPbrutto"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPangefordert = CType(CheckDBNull(r.Item("KSPangefordert"), enumObjectType.TYPE_DateTime_VALUE), Date)
            KVERTRAG_SWPx.KSParechnungsnr = CType(CheckDBNull(r.Item("KSParechnungsnr"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSParechnungspos = CType(CheckDBNull(r.Item("KSParechnungspos"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSPaeda = CType(CheckDBNull(r.Item("KSPaeda"), enumObjectType.TYPE_DateTime_VALUE), Date)
            KVERTRAG_SWPx.KSPaeuser = CType(CheckDBNull(r.Item("KSPaeuser"), enumObjectType.TYPE_STR_VALUE), String)
            KVERTRAG_SWPx.KSPerda = CType(CheckDBNull(r.Item("KSPerda"), enumObjectType.TYPE_DateTime_VALUE), Date)
            KVERTRAG_SWPx.KSPeruser = CType(CheckDBNull(r.Item("KSPeruser"), enumObjectType.TYPE_STR_VALUE), String)

            ' The only field taken from the joined KVERTRAG_SWK table.
            KVERTRAG_SWPx._KSKkzth = CType(CheckDBNull(r.Item("KSKkzth"), enumObjectType.TYPE_STR_VALUE), String)

            lstKVERTRAG_SWP.Add(Key:=myC, Value:=KVERTRAG_SWPx)

        End While
        r.Close()

        Exit Sub
' On failure the reader is closed if it was opened, and the error is shown in a message box; rows
' added before the failure stay in the list.
err_:
        If r IsNot Nothing AndAlso Not r.IsClosed Then r.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description,
            MsgBoxStyle.Critical,
            "Fehler in Load_KVERTRAG_SWP")

    End Sub

    Public Sub Load_KVERTRAG_SWP_Liste_Sum(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim myC As Long
        lstKVERTRAG_SWP.Clear()
        On Error GoTo err_
        ' When gDBsql is "A" the method returns with the list already cleared, so callers see zero
        ' entries.
        If gDBsql = "A" Then Exit Sub
        Dim KVERTRAG_SWPx As KVERTRAG_SWP

        Dim r As OleDb.OleDbDataReader

        Dim gSQL As String

        gSQL = "SELECT " & gSQLlimit & " KSPposnr, KSPtext, " & vbCrLf
        gSQL = gSQL & " sum(KSPnetto) as Netto, sum(KSPmwst) as MwSt, sum(KSPbrutto) as Brutto " & vbCrLf
        gSQL = gSQL & " FROM KVERTRAG_SWP " & vbCrLf
        ' The fixed " and KSPposnr > 0 " follows gSQLwhere directly, so gSQLwhere must already
        ' contain a WHERE clause; rows with position 0 or below are never summed.
        gSQL = gSQL & gSQLwhere & vbCrLf
        gSQL = gSQL & " and KSPposnr > 0 "
        gSQL = gSQL & " group by KSPposnr, KSPtext "
        gSQL = gSQL & " order by KSPposnr"

        Dim ocmd As OleDb.OleDbCommand
        ocmd = New OleDb.OleDbCommand(gSQL, syKonstanten.gCnn)
        r = ocmd.ExecuteReader()
        While r.Read

            myC = myC + 1

            ' Each object holds one group (position number and text) with its summed net, tax and
            ' gross amounts; the contract number, dates and other fields keep their defaults.
            KVERTRAG_SWPx = New KVERTRAG_SWP
            KVERTRAG_SWPx.KSPposnr = CType(CheckDBNull(r.Item("KSPposnr"), enumObjectType.TYPE_LNG_VALUE), Long)
            KVERTRAG_SWPx.KSPtext = CType(CheckDBNull(r.Item("KSPtext"), enumObjectType.TYPE_STR_VALUE), String)
            KVERTRAG_SWPx.KSPnetto = CType(CheckDBNull(r.Item("Netto"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPmwst = CType(CheckDBNull(r.Item("MwSt"), enumObjectType.TYPE_DEC_VALUE), Decimal)
            KVERTRAG_SWPx.KSPbrutto = CType(CheckDBNull(r.Item("Brutto"), enumObjectType.TYPE_DEC_VALUE), Decimal)

            lstKVERTRAG_SWP.Add(Key:=myC, Value:=KVERTRAG_SWPx)

        End While
        r.Close()

        Exit Sub
err_:
        If r IsNot Nothing AndAlso Not r.IsClosed Then r.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical,
            "Fehler in Load_KVERTRAG_SWP")
    End Sub


    ''' <summary>
    ''' Looks up the entry whose list key equals the given number; the keys are the running row
    ''' counters set during loading. A key with no entry, or any exception, gives Nothing.
    ''' </summary>
    Public Function Get_KVERTRAG_SWP(ByVal mKSPvertragsnr As Long) As KVERTRAG_SWP
        Try
            Get_KVERTRAG_SWP = CType(lstKVERTRAG_SWP.Item(key:=mKSPvertragsnr), KVERTRAG_SWP)
        Catch ex As Exception
            Get_KVERTRAG_SWP = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Number of entries the most recent load placed in the list.
    ''' </summary>
    Public Property Count_KVERTRAG_SWP() As Long
        Get
            Count_KVERTRAG_SWP = lstKVERTRAG_SWP.Count()
        End Get
        Set

        End Set
    End Property

End Class
