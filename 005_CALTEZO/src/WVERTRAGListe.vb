''' <summary>
''' Loads contract rows from the WVERTRAG table, with trade, address and project columns joined in
''' and two values computed per contract, into a private sorted list. Load_WVERTRAG_Liste clears and
''' refills that list from one query, and Get_WVERTRAG and Count_WVERTRAG read it afterwards, so
''' both reflect only the most recent load. Entries are keyed by their 1-based position in the
''' result set, not by any column value. Load errors are shown in a message box and not rethrown, so
''' after a failure the list keeps only the rows read before it.
''' </summary>
Public Class WVERTRAGListe

    ''' <summary>
    ''' The non-generic SortedList stores keys as boxed Long counters and values as Object, so each
    ''' value is a WVERTRAG only because the loader adds nothing else.
    ''' </summary>
    Private lstWVERTRAG As New SortedList

    ''' <summary>
    ''' gSQLlimit is inserted right after SELECT, so it must be a clause that fits there, such as
    ''' "TOP 100". gSQLwhere is passed through A_BO.gSQLwhereComplete with the column WVprojektnr,
    ''' and the result is appended verbatim after the last join.
    ''' </summary>
    Sub Load_WVERTRAG_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim aRec As WVERTRAG, i As Long
        ' Clearing first means a reload replaces the old contents rather than merging with them,
        ' and the counter restarts at 1.
        lstWVERTRAG.Clear()
        ' From here on, any runtime error jumps to Err_, which closes the reader and shows the
        ' message, skipping the remaining rows.
        On Error GoTo Err_
        gSQLwhere = A_BO.gSQLwhereComplete("WVprojektnr", gSQLwhere)

        Dim strSQL As String
        ' The three LEFT JOINs keep every contract even when no trade, address or project row
        ' matches; the joined columns are then NULL. A trade matches only when all four of
        ' project, lot, trade group and trade number agree. Docs yields 1 if at least one DOK_WV
        ' row references the contract and NULL otherwise. SumVerr sums ERWnetto over ER_VERR rows
        ' linked through ERWwvnr2 whose ERWabgerechnet is '0', and it is NULL when no such row
        ' exists.
        strSQL = "SELECT " & gSQLlimit & " WVERTRAG.*,  " &
            "(SELECT TOP 1 1 from DOK_WV WHERE WVERTRAG.WVwvnr = DOK_WV.DWVwvnr) as Docs,  " &
            "GEWERKE.GEWbezeichnung, GEWERKE.GEWnummer,  " &
            "ADRESSE.ADsube,  " &
            "PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich,  " &
            "(SELECT SUM(ERWnetto) from ER_VERR WHERE WVERTRAG.WVwvnr = ER_VERR.ERWwvnr2 AND ERWabgerechnet = '0') as SumVerr  " &
            "FROM ((WVERTRAG LEFT JOIN GEWERKE ON (WVERTRAG.WVgewerknr = GEWERKE.GEWgewerknr) AND (WVERTRAG.WVgewgruppe = GEWERKE.GEWgewgruppe) AND (WVERTRAG.WVbaulos = GEWERKE.GEWbaulos) AND (WVERTRAG.WVprojektnr = GEWERKE.GEWprojektnr)) " &
            "LEFT JOIN ADRESSE ON WVERTRAG.WVadnr = ADRESSE.ADadnr) " &
            "LEFT JOIN PROJEKT on WVERTRAG.WVprojektnr = PROJEKT.PJprojektnr " & gSQLwhere

        ' ExecuteReader needs GCON.syKonstanten.gCnn to be open already. This method opens and
        ' closes only the command and reader, never the connection.
        Dim cmd As New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader

        While rdr.Read
            ' i counts rows in read order, so the first row gets key 1 and the third gets key 3.
            ' No key can repeat, and iterating the list follows the reader's order, which only an
            ' ORDER BY inside gSQLwhere can fix.
            i += 1
            aRec = New WVERTRAG
            ' Every column goes through CheckDBNull with the intended value type, so NULL database
            ' values become a typed value instead of DBNull before they are assigned.
            aRec.WVwvnr = GCON.syFunktionen.CheckDBNull(rdr("WVwvnr"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVprojektnr = GCON.syFunktionen.CheckDBNull(rdr("WVprojektnr"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVbaulos = GCON.syFunktionen.CheckDBNull(rdr("WVbaulos"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVgewgruppe = GCON.syFunktionen.CheckDBNull(rdr("WVgewgruppe"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVgewerknr = GCON.syFunktionen.CheckDBNull(rdr("WVgewerknr"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVadnr = GCON.syFunktionen.CheckDBNull(rdr("WVadnr"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVvertragsnr = GCON.syFunktionen.CheckDBNull(rdr("WVvertragsnr"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVvertragsdat = GCON.syFunktionen.CheckDBNull(rdr("WVvertragsdat"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVangebotnr = GCON.syFunktionen.CheckDBNull(rdr("WVangebotnr"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVangebotdat = GCON.syFunktionen.CheckDBNull(rdr("WVangebotdat"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVvs_netto = GCON.syFunktionen.CheckDBNull(rdr("WVvs_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVustproz = GCON.syFunktionen.CheckDBNull(rdr("WVustproz"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVvs_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVvs_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVreermittlung = GCON.syFunktionen.CheckDBNull(rdr("WVreermittlung"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVskontotage1 = GCON.syFunktionen.CheckDBNull(rdr("WVskontotage1"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVskonto1 = GCON.syFunktionen.CheckDBNull(rdr("WVskonto1"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVskontotage2 = GCON.syFunktionen.CheckDBNull(rdr("WVskontotage2"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVskonto2 = GCON.syFunktionen.CheckDBNull(rdr("WVskonto2"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVzahlziel = GCON.syFunktionen.CheckDBNull(rdr("WVzahlziel"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVzahlzielTR = GCON.syFunktionen.CheckDBNull(rdr("WVzahlzielTR"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVeavorlagenr = GCON.syFunktionen.CheckDBNull(rdr("WVeavorlagenr"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVabnahmedatum = GCON.syFunktionen.CheckDBNull(rdr("WVabnahmedatum"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVgarantie = GCON.syFunktionen.CheckDBNull(rdr("WVgarantie"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVnt_netto = GCON.syFunktionen.CheckDBNull(rdr("WVnt_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVnt_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVnt_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVgfnummer = GCON.syFunktionen.CheckDBNull(rdr("WVgfnummer"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVgfnrpos = GCON.syFunktionen.CheckDBNull(rdr("WVgfnrpos"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVgfnummer2 = GCON.syFunktionen.CheckDBNull(rdr("WVgfnummer2"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVgfnrpos2 = GCON.syFunktionen.CheckDBNull(rdr("WVgfnrpos2"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVstatus = GCON.syFunktionen.CheckDBNull(rdr("WVstatus"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVpr_netto = GCON.syFunktionen.CheckDBNull(rdr("WVpr_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVpr_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVpr_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVre_netto = GCON.syFunktionen.CheckDBNull(rdr("WVre_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVre_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVre_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVza_netto = GCON.syFunktionen.CheckDBNull(rdr("WVza_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVza_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVza_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVvp_netto = GCON.syFunktionen.CheckDBNull(rdr("WVvp_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVvp_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVvp_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVnpr_netto = GCON.syFunktionen.CheckDBNull(rdr("WVnpr_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVnpr_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVnpr_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVnvp_netto = GCON.syFunktionen.CheckDBNull(rdr("WVnvp_netto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVnvp_brutto = GCON.syFunktionen.CheckDBNull(rdr("WVnvp_brutto"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVbemerkung = GCON.syFunktionen.CheckDBNull(rdr("WVbemerkung"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVarbeiten = GCON.syFunktionen.CheckDBNull(rdr("WVarbeiten"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVarbeitenCode = GCON.syFunktionen.CheckDBNull(rdr("WVarbeitenCode"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVmemo1 = GCON.syFunktionen.CheckDBNull(rdr("WVmemo1"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVmemo2 = GCON.syFunktionen.CheckDBNull(rdr("WVmemo2"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVmemo3 = GCON.syFunktionen.CheckDBNull(rdr("WVmemo3"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVvergabe = GCON.syFunktionen.CheckDBNull(rdr("WVvergabe"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVtrfrist = GCON.syFunktionen.CheckDBNull(rdr("WVtrfrist"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVsrfrist = GCON.syFunktionen.CheckDBNull(rdr("WVsrfrist"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVarbbeginn = GCON.syFunktionen.CheckDBNull(rdr("WVarbbeginn"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVfertigstellung = GCON.syFunktionen.CheckDBNull(rdr("WVfertigstellung"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVbauleiter = GCON.syFunktionen.CheckDBNull(rdr("WVbauleiter"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVlaufzeitBG = GCON.syFunktionen.CheckDBNull(rdr("WVlaufzeitBG"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)
            aRec.WVhaftrl = GCON.syFunktionen.CheckDBNull(rdr("WVhaftrl"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVhaftrlbez = GCON.syFunktionen.CheckDBNull(rdr("WVhaftrlbez"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVintern = GCON.syFunktionen.CheckDBNull(rdr("WVintern"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVdgnrchk = GCON.syFunktionen.CheckDBNull(rdr("WVdgnrchk"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVwcode = GCON.syFunktionen.CheckDBNull(rdr("WVwcode"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVwkurs = GCON.syFunktionen.CheckDBNull(rdr("WVwkurs"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVeinbehalte = GCON.syFunktionen.CheckDBNull(rdr("WVeinbehalte"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            aRec.WVhaftrldat = GCON.syFunktionen.CheckDBNull(rdr("WVhaftrldat"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVrevCharge = GCON.syFunktionen.CheckDBNull(rdr("WVrevCharge"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVloek = GCON.syFunktionen.CheckDBNull(rdr("WVloek"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVaeda = GCON.syFunktionen.CheckDBNull(rdr("WVaeda"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVaeuser = GCON.syFunktionen.CheckDBNull(rdr("WVaeuser"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec.WVerda = GCON.syFunktionen.CheckDBNull(rdr("WVerda"), GCON.syKonstanten.enumObjectType.ValueTypeDate)
            aRec.WVeruser = GCON.syFunktionen.CheckDBNull(rdr("WVeruser"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            ' The underscore-prefixed fields come from the joined tables and the computed
            ' subqueries, not from WVERTRAG. They pass through the same NULL handling, so a
            ' contract without a matching address, trade or project still loads.
            aRec._ADsube = GCON.syFunktionen.CheckDBNull(rdr("ADsube"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec._GEWbezeichnung = GCON.syFunktionen.CheckDBNull(rdr("GEWbezeichnung"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec._GEWnummer = GCON.syFunktionen.CheckDBNull(rdr("GEWnummer"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec._PJname = GCON.syFunktionen.CheckDBNull(rdr("PJname"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec._PJkurzzeichen = GCON.syFunktionen.CheckDBNull(rdr("PJkurzzeichen"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            aRec._PJbereich = GCON.syFunktionen.CheckDBNull(rdr("PJbereich"), GCON.syKonstanten.enumObjectType.ValueTypeString)
            ' Docs is either 1 or CheckDBNull's integer result for NULL, which gives a per-row
            ' flag for whether documents exist without loading them.
            aRec._Docs = GCON.syFunktionen.CheckDBNull(rdr("Docs"), GCON.syKonstanten.enumObjectType.ValueTypeInteger)

            ' SumVerr reads the NULL for a contract with no matching unbilled rows through the
            ' same currency conversion as the stored amounts.
            aRec._SumVerr = GCON.syFunktionen.CheckDBNull(rdr("SumVerr"), GCON.syKonstanten.enumObjectType.ValueTypeDoubleCurrency)
            ' Keying by i rather than by WVwvnr means two rows with the same contract number both
            ' load without a duplicate-key exception.
            lstWVERTRAG.Add(i, aRec)
        End While
        ' The reader is closed before the command is disposed, and then Exit Sub keeps the normal
        ' path from falling into the error handler.
        rdr.Close()
        cmd.Dispose()
        Exit Sub
Err_:
        ' Either object may still be Nothing if the error came before it was assigned, so each one
        ' is checked before cleanup.
        If rdr IsNot Nothing Then rdr.Close()
        If cmd IsNot Nothing Then cmd.Dispose()
        ' The error is reported by message box and swallowed, so the caller continues with
        ' whatever rows were added before the failure.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_WVERTRAG")
    End Sub
    ''' <summary>
    ''' The argument is matched against the list keys, which are the 1-based load positions assigned
    ''' in Load_WVERTRAG_Liste. For example, 1 returns the first row read by the last load.
    ''' </summary>
    Function Get_WVERTRAG(mWVwvnr As Long) As WVERTRAG
        Try
            ' A non-generic SortedList returns Nothing for a key it does not hold. Any exception
            ' from the lookup is also turned into Nothing by the Catch, so callers must test for
            ' Nothing.
            Get_WVERTRAG = lstWVERTRAG(mWVwvnr)
        Catch
            Get_WVERTRAG = Nothing
        End Try
    End Function
    Public Property Count_WVERTRAG As Long
        Set(value As Long)

        End Set
        Get
            ' The count is read live from the list, so it is 0 before any load and after a load
            ' that returned no rows or failed on the first row.
            Count_WVERTRAG = lstWVERTRAG.Count
        End Get
    End Property
End Class
