Imports System.Data.OleDb
Imports GCON
Partial Public Class ER
    ''' <summary>
    ''' Writes one ER row from mER, then adds its amounts to the matching GEWERKE row, to the
    ''' WVERTRAG row when ERwvnr &gt; 0, and may write a FIBU record. mER itself is changed on the
    ''' way (ERloek, ERwkurs, ERfbStatus, ERbuchkz, ERustfikt). Returns True only on reaching the
    ''' end; any failure gives False.
    ''' </summary>
    Function Insert_ER(mER As ER) As Boolean

        ' Every runtime error from here on, including one inside the read and update calls, jumps
        ' to Err_Insert_ER, which reports it and returns False.
        On Error GoTo Err_Insert_ER

        Dim cmd As OleDbCommand
        Dim sqlstr As String
        Dim pruf As String

        ' Any ERloek other than "*" becomes a single space, so this insert only ever writes "*" or
        ' " " into that column.
        If mER.ERloek <> "*" Then
            mER.ERloek = " "
        End If

        ' Runs on mER before any of its values are read into the SQL text below.
        Replace_Az(mER)

        ' The rate between the project currency gPJwcd and ERwcode, as of EReindat, is fixed at
        ' insert time. Every GEWERKE amount added below is multiplied by it.
        mER.ERwkurs = CDec(GetWährungskurs(syKonstanten.gPJwcd, mER.ERwcode, mER.EReindat))
        ' The global PARKM6.x4 picks ERfbStatus. "N" gives "2". "J" gives "1", raised to "2" when
        ' ERfbDatum is past the 1900 cutoff. "2" or "1" starts at "0", becomes "1" with ERfbDatum2
        ' and "2" with ERfbDatum, and the later check wins. For example, only ERfbDatum2 set gives
        ' "1". Any other value leaves ERfbStatus as passed in.
        Select Case PARKM6.x4
            Case "N"
                mER.ERfbStatus = "2"        'Rechnungsdatum als Buchungsdatum verwenden
            Case "J"        'Buchungsdatum-Kopfdaten
                mER.ERfbStatus = "1"
                If mER.ERfbDatum > #1/1/1900# Then
                    mER.ERfbStatus = "2"
                End If
            Case "2", "1"
                mER.ERfbStatus = "0"
                If mER.ERfbDatum2 > #1/1/1900# Then
                    mER.ERfbStatus = "1"
                End If
                If mER.ERfbDatum > #1/1/1900# Then
                    mER.ERfbStatus = "2"
                End If
        End Select
        ' The project type's code text can override that. If it is exactly two characters long,
        ' the first follows the same rules as above, except that "1" is not matched. Any other
        ' length keeps the global result.
        pruf = LadeCodebezeichnung_2("PROJEKTART", PROJEKT.GetF_PJprojektart(mER.ERprojektnr), "A")
        If Len(pruf) = 2 Then
            p_ERpruf = pruf.Substring(0, 1)
            Select Case p_ERpruf
                Case "N"
                    mER.ERfbStatus = "2"        'Rechnungsdatum als Buchungsdatum verwenden
                Case "J"        'Buchungsdatum-Kopfdaten
                    mER.ERfbStatus = "1"
                    If mER.ERfbDatum > #1/1/1900# Then
                        mER.ERfbStatus = "2"
                    End If
                Case "2"
                    mER.ERfbStatus = "0"
                    If mER.ERfbDatum2 > #1/1/1900# Then
                        mER.ERfbStatus = "1"
                    End If
                    If mER.ERfbDatum > #1/1/1900# Then
                        mER.ERfbStatus = "2"
                    End If
            End Select
            ' ERbuchkz "9" fails the ERbuchkz < "2" string test further down, so this invoice then
            ' gets no FIBU record.
            If pruf.Substring(1, 1) = "N" Then
                mER.ERbuchkz = "9"
            End If
        End If

        ' Derives the tax rate from the second amount pair: netto 100 and brutto 119 give
        ' (119/100)*100 - 100 = 19. The step is skipped when ERnetto2 is 0.
        If mER.ERnetto2 <> 0 Then
            mER.ERustfikt = CDbl(((mER.ERbrutto2 / mER.ERnetto2) * 100) - 100)
        End If
        ' A positive ERustproz replaces the derived rate, so the derivation above only matters
        ' when no explicit percentage is given.
        If mER.ERustproz > 0 Then
            mER.ERustfikt = CDbl(mER.ERustproz)
        End If

        ' Every value except Erbezahlt is wrapped in gAZ, and numeric ones go through StrFld. Both
        ' change and creation columns get Now() and gWinUser. Adding a column means changing the
        ' column list and the VALUES list at the same position.
        sqlstr = "INSERT INTO ER " &
                 "(ERwvnr, ERposnr, ERprojektnr, ERbaulos, " &
                 "ERgewgruppe, ERgewerknr, ERprojektlfd, ERadnr, ERrechnungsart, EReavorlagennr, " &
                 "ERerechnungsnr, ERdatum, ERnetto, ERustproz, ERust, ERbrutto, " &
                 "ERskontotage1, ERskonto1, ERskontotage2, ERskonto2, ERzahlziel, ERfaellig, ERfaellig2, " &
                 "ERnetto2, ERust2, ERbrutto2, ERfbUser2, ERfbDatum2, " &
                 "ERgeprueft, ERgeprueftam, ERrueckbehalt, ERverrechnbetr, ERverrechnwv, ERverrechnad, ERverrechnBem, " &
                 "ERnetto3, ERust3, ERbrutto3, ERnetto4, ERust4, ERbrutto4, ERnetto5, ERust5, ERbrutto5, " &
                 "ERnetto6, ERust6, ERbrutto6, ERnetto7, ERust7, ERbrutto7, " &
                 "ERzahlbetrag, ERdatbezahlt, ERbemerkung, " &
                 "ERgfnummer, ERgfnrpos, ERstoreid, ERgfnummer2, ERgfnrpos2, ERstoreid2, ERstatus, EReindat, ERbuchmon, ERfreidat, ERfreivon, ERdgnrchk, " &
                 "ERwcode, ERwkurs, ERprfrist, ERebStatus, ERebDatum, ERfbStatus, ERfbDatum, ERfbUser, ERrevCharge, ERbuchkz, ERbezahlt, ERzavis, " &
                 "ER1net, ER1ust, ER2net, ER2ust, ERustfikt, " &
                 "ERnavs, ERrrBrutto, ERrlNetto, ERrlUst, ERrlBrutto, ERskNetto, ERskUst, ERskBrutto, ERhrBrutto, ERarknr, ERloek, " &
                 "ERaeda, ERaeuser, ERerda, EReruser)" &
                 " VALUES (" &
                 gAZ & mER.ERwvnr & gAZ & ", " &
                 gAZ & mER.ERposnr & gAZ & ", " &
                 gAZ & mER.ERprojektnr & gAZ & ", " &
                 gAZ & mER.ERbaulos & gAZ & ", " &
                 gAZ & mER.ERgewgruppe & gAZ & ", " &
                 gAZ & mER.ERgewerknr & gAZ & ", " &
                 gAZ & mER.ERprojektlfd & gAZ & ", " &
                 gAZ & mER.ERadnr & gAZ & ", " &
                 gAZ & mER.ERrechnungsart & gAZ & ", " &
                 gAZ & mER.EReavorlagennr & gAZ & ", " &
                 gAZ & mER.ERerechnungsnr & gAZ & ", " &
                 gAZ & mER.ERdatum & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERustproz) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto) & gAZ & ", " &
                 gAZ & mER.ERskontotage1 & gAZ & ", " &
                 gAZ & StrFld(mER.ERskonto1) & gAZ & ", " &
                 gAZ & mER.ERskontotage2 & gAZ & ", " &
                 gAZ & StrFld(mER.ERskonto2) & gAZ & ", " &
                 gAZ & mER.ERzahlziel & gAZ & ", " &
                 gAZ & mER.ERfaellig & gAZ & ", " &
                 gAZ & mER.ERfaellig2 & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto2) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust2) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto2) & gAZ & ", " &
                 gAZ & mER.ERfbUser2 & gAZ & ", " &
                 gAZ & mER.ERfbDatum2 & gAZ & ", " &
                 gAZ & mER.ERgeprueft & gAZ & ", " &
                 gAZ & mER.ERgeprueftam & gAZ & ", " &
                 gAZ & StrFld(mER.ERrueckbehalt) & gAZ & ", " &
                 gAZ & StrFld(mER.ERverrechnbetr) & gAZ & ", " &
                 gAZ & mER.ERverrechnwv & gAZ & ", " &
                 gAZ & mER.ERverrechnad & gAZ & ", " &
                 gAZ & mER.ERverrechnBem & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto3) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust3) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto3) & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto4) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust4) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto4) & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto5) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust5) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto5) & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto6) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust6) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto6) & gAZ & ", " &
                 gAZ & StrFld(mER.ERnetto7) & gAZ & ", " &
                 gAZ & StrFld(mER.ERust7) & gAZ & ", " &
                 gAZ & StrFld(mER.ERbrutto7) & gAZ & ", " &
                 gAZ & StrFld(mER.ERzahlbetrag) & gAZ & ", " &
                 gAZ & mER.ERdatbezahlt & gAZ & ", " &
                 gAZ & mER.ERbemerkung & gAZ & ", " &
                 gAZ & mER.ERgfnummer & gAZ & ", " &
                 gAZ & mER.ERgfnrpos & gAZ & ", " &
                 gAZ & mER.ERstoreid & gAZ & ", " &
                 gAZ & mER.ERgfnummer2 & gAZ & ", " &
                 gAZ & mER.ERgfnrpos2 & gAZ & ", " &
                 gAZ & mER.ERstoreid2 & gAZ & ", " &
                 gAZ & mER.ERstatus & gAZ & ", " &
                 gAZ & mER.EReindat & gAZ & ", " &
                 gAZ & mER.ERbuchmon & gAZ & ", " &
                 gAZ & mER.ERfreidat & gAZ & ", " &
                 gAZ & mER.ERfreivon & gAZ & ", " &
                 gAZ & mER.ERdgnrchk & gAZ & ", " &
                 gAZ & mER.ERwcode & gAZ & ", " &
                 gAZ & StrFld(mER.ERwkurs) & gAZ & ", " &
                 gAZ & mER.ERprfrist & gAZ & ", " &
                 gAZ & mER.ERebStatus & gAZ & ", " &
                 gAZ & mER.ERebDatum & gAZ & ", " &
                 gAZ & mER.ERfbStatus & gAZ & ", " &
                 gAZ & mER.ERfbDatum & gAZ & ", " &
                 gAZ & mER.ERfbUser & gAZ & ", " &
                 gAZ & mER.ERrevCharge & gAZ & ", " &
                 gAZ & mER.ERbuchkz & gAZ & ", " &
                 mER.Erbezahlt & ", " &
                 gAZ & mER.ERzavis & gAZ & ", " &
                 gAZ & StrFld(mER.ER1net) & gAZ & ", " &
                 gAZ & StrFld(mER.ER1ust) & gAZ & ", " &
                 gAZ & StrFld(mER.ER2net) & gAZ & ", " &
                 gAZ & StrFld(mER.ER2ust) & gAZ & ", " &
                 gAZ & StrFld(CDec(mER.ERustfikt)) & gAZ & ", " &
                 gAZ & StrFld(mER.ERnavs) & gAZ & ", " &
                 gAZ & StrFld(mER.ERrrBrutto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERrlNetto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERrlUst) & gAZ & ", " &
                 gAZ & StrFld(mER.ERrlBrutto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERskNetto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERskUst) & gAZ & ", " &
                 gAZ & StrFld(mER.ERskBrutto) & gAZ & ", " &
                 gAZ & StrFld(mER.ERhrBrutto) & gAZ & ", " &
                 gAZ & StrFld(CDec(mER.ERarknr)) & gAZ & ", " &
                 gAZ & mER.ERloek & gAZ & ", " &
                 gAZ & Now() & gAZ & ", " &
                 gAZ & gWinUser & gAZ & ", " &
                 gAZ & Now() & gAZ & ", " &
                 gAZ & gWinUser & gAZ & ")"
        ' If the command fails, the method returns False before any GEWERKE, WVERTRAG or FIBU
        ' change.
        cmd = New OleDbCommand(sqlstr, gCnn)
        If Not OleCommand(cmd, "ER") Then
            Return False
        End If

        ' Loads the GEWERKE row for project, lot, group and trade number. Its totals are raised in
        ' place and written back by Update_GEWERKE.
        Dim g As New GEWERKE
        g = g.Read_GEWERKE(mER.ERprojektnr, mER.ERbaulos, mER.ERgewgruppe,
                           mER.ERgewerknr)
        ' Invoiced totals, skipped for type "HR": ERnetto4 = 1000 at ERwkurs 1.1 adds 1100.00.
        ' Brutto is recomputed as netto + ust rather than added, so it always equals their sum.
        If mER.ERrechnungsart <> "HR" Then
            g.GEWre_netto = g.GEWre_netto + Runden(MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
            g.GEWre_ust = g.GEWre_ust + Runden(MathRound(mER.ERust4 * mER.ERwkurs, 2))
            g.GEWre_brutto = g.GEWre_netto + g.GEWre_ust
        End If
        ' Payment totals change when PARKM1.x6 is "1", or when it is "2" and Erbezahlt is nonzero.
        If PARKM1.x6 = "1" Or
           (PARKM1.x6 = "2" And mER.Erbezahlt <> 0) Then

            If mER.ERrevCharge <> "J" Then
                ' With ERnavs 0, the gross payment is split by ERustfikt. ERzahlbetrag 119 at 19
                ' and ERwkurs 1 gives netto 119/119*100 = 100.00 and ust 119 - 100.00 = 19.00.
                If mER.ERnavs = 0 Then
                    g.GEWza_netto = g.GEWza_netto +
                                    Runden(MathRound((CDbl(mER.ERzahlbetrag) /
                                                      (100 + mER.ERustfikt) * 100) *
                                                     mER.ERwkurs, 2))
                    g.GEWza_ust = g.GEWza_ust +
                                  Runden(MathRound((CDbl(mER.ERzahlbetrag) -
                                                    MathRound(CDbl(mER.ERzahlbetrag) /
                                                              (100 + mER.ERustfikt) * 100, 2)) *
                                                   mER.ERwkurs, 2))
                    g.GEWza_brutto = g.GEWza_netto + g.GEWza_ust
                Else
                    ' Otherwise ERust4 is taken as the tax and netto is brutto minus ust. No
                    ' ERwkurs conversion is applied in this branch.
                    g.GEWza_ust = g.GEWza_ust + mER.ERust4
                    g.GEWza_brutto = g.GEWza_brutto + mER.ERzahlbetrag
                    g.GEWza_netto = g.GEWza_brutto - g.GEWza_ust
                End If
            Else
                ' Reverse charge "J" treats ERzahlbetrag as net and puts the tax on top: 100 at 19
                ' gives netto 100.00 and ust 19.00.
                g.GEWza_netto = g.GEWza_netto + Runden(MathRound(mER.ERzahlbetrag * mER.ERwkurs, 2))
                g.GEWza_ust = g.GEWza_ust + Runden(MathRound((CDbl(mER.ERzahlbetrag) * mER.ERustfikt / 100) * mER.ERwkurs, 2))
                g.GEWza_brutto = g.GEWza_netto + g.GEWza_ust
            End If

        End If
        ' Only when there is no contract number do the same converted ERnetto4 and ERust4 also go
        ' into the vs, vp and pr totals. This happens regardless of the "HR" check.
        If mER.ERwvnr = 0 Then
            g.GEWvs_netto = g.GEWvs_netto + Runden(MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
            g.GEWvs_ust = g.GEWvs_ust + Runden(MathRound(mER.ERust4 * mER.ERwkurs, 2))
            g.GEWvs_brutto = g.GEWvs_netto + g.GEWvs_ust

            g.GEWvp_netto = g.GEWvp_netto + Runden(MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
            g.GEWvp_ust = g.GEWvp_ust + Runden(MathRound(mER.ERust4 * mER.ERwkurs, 2))
            g.GEWvp_brutto = g.GEWvp_netto + g.GEWvp_ust

            g.GEWpr_netto = g.GEWpr_netto + Runden(MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
            g.GEWpr_ust = g.GEWpr_ust + Runden(MathRound(mER.ERust4 * mER.ERwkurs, 2))
            g.GEWpr_brutto = g.GEWpr_netto + g.GEWpr_ust

        End If
        ' A failed update leaves through Exit Function, so the method returns the default False
        ' while the ER row inserted above stays.
        If Not g.Update_GEWERKE(g) Then
            Exit Function
        End If

        ' Contract totals get the same kind of additions as GEWERKE, but without multiplying by
        ' ERwkurs.
        If mER.ERwvnr > 0 Then
            Dim w As New WVERTRAG
            w = w.Read_WVERTRAG(mER.ERwvnr)
            If mER.ERrechnungsart <> "HR" Then
                w.WVre_netto = w.WVre_netto + mER.ERnetto4
                w.WVre_brutto = w.WVre_brutto + mER.ERnetto4 + mER.ERust4
            End If
            If PARKM1.x6 = "1" Or
               (PARKM1.x6 = "2" And mER.Erbezahlt <> 0) Then


                If mER.ERrevCharge <> "J" Then
                    If mER.ERnavs = 0 Then
                        w.WVza_netto = w.WVza_netto +
                                    Runden(MathRound((CDbl(mER.ERzahlbetrag) /
                                                      (100 + mER.ERustfikt) * 100), 2))
                        w.WVza_brutto = w.WVza_brutto + mER.ERzahlbetrag
                    Else
                        ' Here ERust4 is taken as the tax share of the payment: netto grows by
                        ' ERzahlbetrag minus ERust4, and brutto by the full payment.
                        w.WVza_netto = w.WVza_netto + mER.ERzahlbetrag - mER.ERust4
                        w.WVza_brutto = w.WVza_brutto + mER.ERzahlbetrag
                    End If
                Else
                    ' Reverse charge: brutto = payment × (1 + rate/100), so 100 at 19 adds 119.00,
                    ' while netto gets the plain payment.
                    w.WVza_brutto = w.WVza_brutto + Runden(MathRound(CDbl(mER.ERzahlbetrag) + (CDbl(mER.ERzahlbetrag) * mER.ERustfikt / 100), 2))
                    w.WVza_netto = w.WVza_netto + mER.ERzahlbetrag
                End If
            End If
            ' As with GEWERKE, a failed update returns False after the ER insert has already
            ' happened.
            If Not w.Update_WVERTRAG(w, "") Then
                Exit Function
            End If
        End If

        ' A FIBU record is written only when PARFB1.x4 is "J" and ERbuchkz sorts before "2" as a
        ' string, such as "0" or "1".
        If (PARFB1.x4 = "J" And mER.ERbuchkz < "2") Then
            Dim fib As New FIBU
            With fib
                ' Gets a new key for the FIBU record from GetNewRecordID.
                .FIBid = GetNewRecordID("FIB")
                .FIBkzEA = "E"
                .FIBprojektnr = mER.ERprojektnr
                .FIBvertragsnr = 0
                .FIBarechnungsnr = 0
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
                .FIBadnr = mER.ERadnr
                .FIBadnr2 = 0
                ' FIBgebucht becomes "1" for ERfbStatus "2", but ERgfnummer 0 forces "0" because
                ' that test runs second. If neither applies, it keeps whatever a new FIBU holds.
                If mER.ERfbStatus = "2" Then
                    .FIBgebucht = "1"
                End If
                If mER.ERgfnummer = 0 Then
                    .FIBgebucht = "0"
                End If

                ' The FIBU balance is the raw payment amount, without the ERwkurs conversion used
                ' for GEWERKE.
                .FIBsaldo = mER.ERzahlbetrag
            End With

            fib.Insert_FIBU(fib)
        End If

        Return True

' DupKeyError judges the error text to tell a duplicate key from other errors. Both branches show
' a message box and return False.
Err_Insert_ER:
        If DupKeyError(Err().Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert ER")
            Return False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, vbCritical, "Fehler in Insert ER")
            Return False
        End If

    End Function


End Class
