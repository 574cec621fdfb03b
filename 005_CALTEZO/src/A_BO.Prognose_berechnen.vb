' Computes forecast (Prognose) values for a work contract from its deduction records, recalculates
' a trade's invoiced totals from its incoming invoices, and sums outgoing-invoice amounts from the
' AR tables. The forecast methods read the contract's deduction records in three passes by
' WVEabzugsart: 'S' picks the ordering flag, 'R' builds the Vergeber deductions and 'A' builds the
' Nachtrag deductions. They then subtract these deductions and a WVskonto1 share from the order
' value, with the order of the skonto step chosen by a program option and the 'S' record. Every
' amount passes through the private Runden, whose result depends on the shared currency code
' gPJwcd; Gewerk_FB_neu_berechnen sets that code itself, while the forecast methods use whatever
' is already set. List loaders get their where-clause through the shared gSQLwhere and gSQLlimit,
' and the AR sums run on the shared connection gCnn.
Partial Public Class A_BO

#Region "Prognose berechnen"

    ''' <summary>
    ''' Returns eight values in indices 1 to 8, with index 0 left at 0. Indices 1 and 2 hold net and
    ''' gross after all deductions, and indices 3 and 4 hold net and gross after Vergeber and
    ''' _SumVerr only, both based on the contract plus addendum value. Indices 5 to 8 hold the
    ''' matching four figures based on the addendum value alone. With nUpdate True the same values
    ''' are written to WV and saved; with False WV is not changed.
    ''' </summary>
    Public Shared Function Prognose_berechnen(ByVal WV As WVERTRAG, Optional ByVal nUpdate As Boolean = True) As Double()

        Dim lWVEAL As New WVERTRAG_EAListe
        Dim lWVEA As New WVERTRAG_EA

        Dim lCount As Long
        Dim lWVSN As Double
        Dim lWVVSN As Double
        Dim lWVST As Double
        Dim lWVVST As Double
        Dim lWVNSN As Double
        Dim lWVVSSN As Double
        Dim lWVNST As Double
        Dim lWVVSST As Double
        Dim lWVS As String

        Dim lVergeber As Double
        Dim lVergeber_Verrechnung As Double
        Dim lVergeber_Verrechnung_Brutto As Double
        Dim lVergeber_Brutto As Double
        Dim lNachtrag As Double
        Dim lNachtrag_Brutto As Double

        Dim lReturn(8) As Double

        ' The original order value is the contract sum plus the addendum sum, converted with
        ' WVwkurs and rounded to cents before Runden; for example, 9000 + 1000 at rate 1 gives
        ' 10000.00.
        lWVSN = Runden(GCON.syFunktionen.MathRound((WV.WVvs_netto + WV.WVnt_netto) * WV.WVwkurs, 2))                          'Auftragswert netto Original

        lWVST = Runden(GCON.syFunktionen.MathRound((WV.WVvs_brutto + WV.WVnt_brutto) * WV.WVwkurs, 2))                        'Auftragswert brutto Original

        lVergeber = 0

        lNachtrag = 0
        lNachtrag_Brutto = 0

        ' The addendum-only values lWVNSN and lWVNST run through the same deduction steps as the
        ' original values and produce results 5 to 8.
        lWVNSN = Runden(GCON.syFunktionen.MathRound(WV.WVnt_netto * WV.WVwkurs, 2))                                           'Auftragswert netto Nachtrag
        lVergeber_Verrechnung = 0

        lWVNST = Runden(GCON.syFunktionen.MathRound(WV.WVnt_brutto * WV.WVwkurs, 2))                                          'Auftragswert brutto Nachtrag
        lVergeber_Brutto = 0
        lVergeber_Verrechnung_Brutto = 0

        '-----------------------------------------------------------------------------------------------------------------------
        GCON.syKonstanten.gSQLlimit = ""
        ' Only the first 'S' record is used: its WVEberbassr becomes lWVS, which later decides
        ' whether the WVskonto1 share is taken before or after the Nachtrag deductions. The shared
        ' gSQLwhere and gSQLlimit are set immediately before each load because every load reads
        ' them.
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'S' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        ' With no 'S' record, Get_WVERTRAG_EA(1) gives Nothing; a new empty record takes its place
        ' and lWVS is not set here.
        lWVEA = lWVEAL.Get_WVERTRAG_EA(1)
        If lWVEA IsNot Nothing Then
            lWVS = lWVEA.WVEberbassr
        Else
            lWVEA = New WVERTRAG_EA
        End If

        '-----------------------------------------------------------------------------------------------------
        'normale Abzüge mit Bezugsgrößen:
        '         1 = Auftragssumme netto 
        'sonstige = Auftragswert abzgl. bisher berechneter EAs
        '-----------------------------------------------------------------------------------------------------
        GCON.syKonstanten.gSQLlimit = ""
        ' 'R' records build the Vergeber deductions. Ordering by WVEeanr matters because records
        ' whose base is not "1" are computed on what remains after the earlier ones.
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'R' AND WVEbezugsgroesse > '1' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        ' List indices run from 1 to Count_WVERTRAG_EA, so an empty result skips the loop and
        ' leaves the totals at 0.
        For lCount = 1 To lWVEAL.Count_WVERTRAG_EA
            lWVEA = lWVEAL.Get_WVERTRAG_EA(lCount)
            ' A non-zero WVEprozent marks a percentage record; zero means WVEbetrag is used as a
            ' fixed amount.
            If lWVEA.WVEprozent <> 0 Then
                ' Base "1" takes the percentage of the full value; any other base takes it of the
                ' value minus the Vergeber total so far. Example: lWVSN 10000, a first record with
                ' base "1" at 2% gives 200, and a second record with another base at 5% gives
                ' (10000 - 200) * 5% = 490, for a total of 690.
                If lWVEA.WVEberbassr = "1" Then
                    lVergeber = lVergeber + Runden(GCON.syFunktionen.MathRound(lWVSN * lWVEA.WVEprozent / 100, 2))              'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Original
                    lVergeber_Brutto = lVergeber_Brutto + Runden(GCON.syFunktionen.MathRound(lWVST * lWVEA.WVEprozent / 100, 2)) 'Vergebervertrag für Verrechnung % vom Auftragswert brutto laut Original

                    ' The addendum-based Verrechnung totals are built in parallel from lWVNSN and
                    ' lWVNST, using the same percentage and the same base rule.
                    lVergeber_Verrechnung = lVergeber_Verrechnung + Runden(GCON.syFunktionen.MathRound(lWVNSN * lWVEA.WVEprozent / 100, 2))                 'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Nachtrag
                    lVergeber_Verrechnung_Brutto = lVergeber_Verrechnung_Brutto + Runden(GCON.syFunktionen.MathRound(lWVNST * lWVEA.WVEprozent / 100, 2))  'Vergebervertrag für Verrechnung % vom Auftragswert brutto laut Nachtrag

                Else
                    lVergeber = lVergeber + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * lWVEA.WVEprozent / 100, 2))                'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Original minus bisheriger Vergebervertrag
                    lVergeber_Brutto = lVergeber_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * lWVEA.WVEprozent / 100, 2))   'Vergebervertrag für Verrechnung % vom Auftragswert brutto laut Original minus bisheriger Vergebervertrag

                    lVergeber_Verrechnung = lVergeber_Verrechnung + Runden(GCON.syFunktionen.MathRound((lWVNSN - lVergeber_Verrechnung) * lWVEA.WVEprozent / 100, 2))                'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Nachtrag minus bisheriger Vergebervertrag
                    lVergeber_Verrechnung_Brutto = lVergeber_Verrechnung_Brutto + Runden(GCON.syFunktionen.MathRound((lWVNST - lVergeber_Verrechnung_Brutto) * lWVEA.WVEprozent / 100, 2)) 'Vergebervertrag für Verrechnung % vom Auftragswert brutto laut Nachtrag minus bisheriger Vergebervertrag

                End If
            Else
                ' A fixed amount adds to the original-based totals only and leaves
                ' lVergeber_Verrechnung unchanged. Its gross is WVEbetrag times WVwkurs times (100
                ' + WVustproz) / 100; for example, 500 at rate 1 and 19% gives 595.00.
                lVergeber = lVergeber + Runden(GCON.syFunktionen.MathRound(lWVEA.WVEbetrag * WV.WVwkurs, 2))               'Vergebervertrag für Verrechnung Pauschalbetrag netto laut Original
                lVergeber_Brutto = lVergeber_Brutto + Runden(GCON.syFunktionen.MathRound(lWVEA.WVEbetrag * WV.WVwkurs * ((WV.WVustproz + 100) / 100), 2)) 'Vergebervertrag für Verrechnung Pauschalbetrag brutto laut Original
            End If
        Next

        '-----------------------------------------------------------------------------------------------------
        GCON.syKonstanten.gSQLlimit = ""
        ' 'A' records build the Nachtrag deductions and read the finished Vergeber totals, so this
        ' pass must run after the 'R' pass.
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'A' AND WVEbezugsgroesse > '1' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        Dim lBelassungsprozent As Double
        Dim lBelassungsprozent_Brutto As Double
        Dim lBelassungsprozent_Nachtrag As Double
        Dim lBelassungsprozent_Nachtrag_Brutto As Double
        ' These are the addendum-based counterparts of lNachtrag and lNachtrag_Brutto; they reduce
        ' lWVNSN and lWVNST at the end.
        Dim lNachtrag_Skontosumme As Double
        Dim lNachtrag_Skontosumme_Brutto As Double


        For lCount = 1 To lWVEAL.Count_WVERTRAG_EA
            lWVEA = lWVEAL.Get_WVERTRAG_EA(lCount)
            If lWVEA.WVEprozent <> 0 Then
                ' WVEberbassr values other than "1", "3", "3a" and "7" add nothing.
                Select Case lWVEA.WVEberbassr                       'Bezugsgröße..
                    Case "1"
                        '% von Auftragswert netto laut Original
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound(lWVSN * lWVEA.WVEprozent / 100, 2))
                        '% von Auftragswert brutto laut Original
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound(lWVST * lWVEA.WVEprozent / 100, 2))

                        '% von Auftragswert netto laut Nachtrag
                        lNachtrag_Skontosumme = lNachtrag_Skontosumme + Runden(GCON.syFunktionen.MathRound(lWVNSN * lWVEA.WVEprozent / 100, 2))
                        '% von Auftragswert brutto laut Nachtrag
                        lNachtrag_Skontosumme_Brutto = lNachtrag_Skontosumme_Brutto + Runden(GCON.syFunktionen.MathRound(lWVNST * lWVEA.WVEprozent / 100, 2))
                    ' Base "3" applies the percentage to the value after all Vergeber deductions;
                    ' for example, (10000 - 690) * 2% = 186.20.
                    Case "3"
                        '% von Auftragswert abzgl. Vergebervertrag
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * lWVEA.WVEprozent / 100, 2))
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * lWVEA.WVEprozent / 100, 2))

                        lNachtrag_Skontosumme = lNachtrag_Skontosumme + Runden(GCON.syFunktionen.MathRound((lWVNSN - lVergeber_Verrechnung) * lWVEA.WVEprozent / 100, 2))
                        lNachtrag_Skontosumme_Brutto = lNachtrag_Skontosumme_Brutto + Runden(GCON.syFunktionen.MathRound((lWVNST - lVergeber_Verrechnung_Brutto) * lWVEA.WVEprozent / 100, 2))

                    ' Base "3a" first takes the WVskonto1 share of the value after Vergeber, then
                    ' applies the record's own percentage to what remains. Example: 10000 - 690 =
                    ' 9310; a skonto of 3% gives 279.30, and 2% of 9030.70 gives 180.61. Each "3a"
                    ' record overwrites the Belassung variables rather than adding to them.
                    Case "3a"
                        'Belassungsprozent  netto laut Original
                        lBelassungsprozent = Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * CDbl(WV.WVskonto1) / 100, 2))
                        'Belassungsprozent  brutto laut Original
                        lBelassungsprozent_Brutto = Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * CDbl(WV.WVskonto1) / 100, 2))
                        'Vergabesumme netto laut Original minus Skontoabzug
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber - lBelassungsprozent) * lWVEA.WVEprozent / 100, 2))
                        'Vergabesumme brutto laut Original minus Skontoabzug
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto - lBelassungsprozent_Brutto) * lWVEA.WVEprozent / 100, 2))

                        'Belassungsprozent netto laut Nachtrag
                        lBelassungsprozent_Nachtrag = Runden(GCON.syFunktionen.MathRound((lWVNSN - lVergeber_Verrechnung) * CDbl(WV.WVskonto1) / 100, 2))
                        'Belassungsprozent brutto laut Nachtrag
                        lBelassungsprozent_Nachtrag_Brutto = Runden(GCON.syFunktionen.MathRound((lWVNST - lVergeber_Verrechnung_Brutto) * CDbl(WV.WVskonto1) / 100, 2))

                        'Vergabesumme netto laut Nachtrag minus Skontoabzug
                        lNachtrag_Skontosumme = lNachtrag_Skontosumme + Runden(GCON.syFunktionen.MathRound((lWVNSN - lVergeber_Verrechnung - lBelassungsprozent_Nachtrag) * lWVEA.WVEprozent / 100, 2))
                        'Vergabesumme brutto laut Nachtrag minus Skontoabzug
                        lNachtrag_Skontosumme_Brutto = lNachtrag_Skontosumme_Brutto + Runden(GCON.syFunktionen.MathRound((lWVNST - lVergeber_Verrechnung_Brutto - lBelassungsprozent_Nachtrag_Brutto) * lWVEA.WVEprozent / 100, 2))

                    ' Base "7" compounds: the percentage is taken of the value minus Vergeber and
                    ' minus the Nachtrag total accumulated so far, so records earlier in WVEeanr
                    ' order shrink the base of this one.
                    Case "7"
                        '% von Vergabesumme netto laut Original minus Vergebervertrag und Nachtragssumme
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber - lNachtrag) * lWVEA.WVEprozent / 100, 2))
                        '% von Vergabesumme brutto laut Original minus Vergebervertrag und Nachtragssumme
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto - lNachtrag_Brutto) * lWVEA.WVEprozent / 100, 2))

                        '% von Vergabesumme netto laut Nachtrag minus Vergebervertrag und Nachtragssumme
                        lNachtrag_Skontosumme = lNachtrag_Skontosumme + Runden(GCON.syFunktionen.MathRound((lWVNSN - lVergeber_Verrechnung - lNachtrag_Skontosumme) * lWVEA.WVEprozent / 100, 2))
                        '% von Vergabesumme brutto laut Nachtrag minus Vergebervertrag und Nachtragssumme
                        lNachtrag_Skontosumme_Brutto = lNachtrag_Skontosumme_Brutto + Runden(GCON.syFunktionen.MathRound((lWVNST - lVergeber_Verrechnung_Brutto - lNachtrag_Skontosumme_Brutto) * lWVEA.WVEprozent / 100, 2))

                End Select
            Else
                ' A fixed amount adds only to the original-based Nachtrag totals; the
                ' addendum-based Skontosumme totals stay unchanged.
                lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound(lWVEA.WVEbetrag * WV.WVwkurs, 2))
                lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound(lWVEA.WVEbetrag * WV.WVwkurs * ((WV.WVustproz + 100) / 100), 2))
            End If
        Next

        ' These Vergeber-only figures are captured before lWVSN and the others are reduced below,
        ' so they exclude the Nachtrag and skonto deductions.
        lWVVSN = lWVSN - lVergeber                              'Prognose netto laut Original
        lWVVST = lWVST - lVergeber_Brutto                       'Prognose brutto laut Original

        lWVVSSN = lWVNSN - lVergeber_Verrechnung                'Prognose netto laut Nachtrag
        lWVVSST = lWVNST - lVergeber_Verrechnung_Brutto         'Prognose brutto laut Nachtrag

        ' Option PARKM4.x5 "N" skips the WVskonto1 deduction entirely; any other value applies it,
        ' in an order chosen by lWVS.
        If Programmoptionen.PARKM4.x5 <> "N" Then
            ' lWVS is compared as a string, so "4", "7" and "3a" count as greater than "3", while
            ' "3" and "10" do not. When greater, skonto is taken on the value after Vergeber and
            ' Nachtrag; otherwise it is taken after Vergeber only, and Nachtrag is subtracted
            ' afterwards. Example with 10000, Vergeber 690, Nachtrag 300 and 3%: 9010 - 270.30 =
            ' 8739.70, against 9310 - 279.30 - 300 = 8730.70.
            If lWVS > "3" Then
                lWVSN = lWVSN - lVergeber - lNachtrag                                           'Auftragswert netto
                lWVSN = lWVSN - Runden(GCON.syFunktionen.MathRound(lWVSN * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag netto laut Original

                lWVST = lWVST - lVergeber_Brutto - lNachtrag_Brutto                                           'Auftragswert brutto
                lWVST = lWVST - Runden(GCON.syFunktionen.MathRound(lWVST * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag brutto laut Original


                lWVNSN = lWVNSN - lVergeber_Verrechnung - lNachtrag_Skontosumme                                           'Auftragswert netto
                lWVNSN = lWVNSN - Runden(GCON.syFunktionen.MathRound(lWVNSN * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag netto laut Nachtrag

                lWVNST = lWVNST - lVergeber_Verrechnung_Brutto - lNachtrag_Skontosumme_Brutto                                           'Auftragswert brutto
                lWVNST = lWVNST - Runden(GCON.syFunktionen.MathRound(lWVNST * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag brutto laut Nachtrag

            Else
                lWVSN = lWVSN - lVergeber                                                    'Auftragswert netto
                lWVSN = lWVSN - Runden(GCON.syFunktionen.MathRound(lWVSN * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert -  Belassungsbetrag netto laut Original
                lWVSN = lWVSN - lNachtrag                                                                        'Auftragswert -  Belassungsbetrag - Nachtrag netto laut Original

                lWVST = lWVST - lVergeber_Brutto                                                    'Auftragswert brutto
                lWVST = lWVST - Runden(GCON.syFunktionen.MathRound(lWVST * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert brutto -  Belassungsbetrag  brutto laut Original
                lWVST = lWVST - lNachtrag_Brutto                                                                        'Auftragswert brutto -  Belassungsbetrag - Nachtrag brutto laut Original

                lWVNSN = lWVNSN - lVergeber_Verrechnung                                                    'Auftragswert netto
                lWVNSN = lWVNSN - Runden(GCON.syFunktionen.MathRound(lWVNSN * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert netto -  Belassungsbetrag netto laut Nachtrag
                lWVNSN = lWVNSN - lNachtrag_Skontosumme                                                                        'Auftragswert netto -  Belassungsbetrag - Nachtrag netto laut Nachtrag

                lWVNST = lWVNST - lVergeber_Verrechnung_Brutto                                                    'Auftragswert brutto
                lWVNST = lWVNST - Runden(GCON.syFunktionen.MathRound(lWVNST * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert brutto -  Belassungsbetrag brutto laut Nachtrag
                lWVNST = lWVNST - lNachtrag_Skontosumme_Brutto                                                                        'Auftragswert brutto -  Belassungsbetrag - Nachtrag brutto laut Nachtrag

            End If
        Else
            ' Without the skonto step, only Vergeber and Nachtrag are subtracted, and Runden is
            ' applied to the difference.
            lWVSN = Runden(lWVSN - lVergeber - lNachtrag)                                    'Auftragswert netto
            lWVST = Runden(lWVST - lVergeber_Brutto - lNachtrag_Brutto)                                    'Auftragswert brutto

            lWVNSN = Runden(lWVNSN - lVergeber_Verrechnung - lNachtrag_Skontosumme)                                    'Auftragswert netto
            lWVNST = Runden(lWVNST - lVergeber_Verrechnung_Brutto - lNachtrag_Skontosumme_Brutto)                                    'Auftragswert brutto
        End If

        ' _SumVerr is subtracted from the two original-based net values only; the addendum-based
        ' values keep their amounts.
        lWVSN = lWVSN - CDbl(WV._SumVerr)                                                               'Auftragswert -  Verrechnungssumme netto
        lWVVSN = lWVVSN - CDbl(WV._SumVerr)
        ' All four gross results are rebuilt here as net plus VAT at WVustproz, replacing the
        ' gross figures accumulated above. For example, with _SumVerr 0, a net of 8739.70 at 19%
        ' gives 1660.54 VAT and 10400.24 gross.
        lWVST = lWVSN + Runden(GCON.syFunktionen.MathRound(lWVSN * CDbl(WV.WVustproz) / 100, 2))  'Auftragswert brutto -  Verrechnungssumme netto + USt.
        lWVVST = lWVVSN + Runden(GCON.syFunktionen.MathRound(lWVVSN * CDbl(WV.WVustproz) / 100, 2))  'Auftragswert brutto -  Verrechnungssumme netto + USt.

        lWVNST = lWVNSN + Runden(GCON.syFunktionen.MathRound(lWVNSN * CDbl(WV.WVustproz) / 100, 2))  'Auftragswert brutto laut Nachtrag + USt.
        lWVVSST = lWVVSSN + Runden(GCON.syFunktionen.MathRound(lWVVSSN * CDbl(WV.WVustproz) / 100, 2))  'Prognose brutto laut Nachtrag + USt.

        If nUpdate = True Then
            ' The pr fields get the fully deducted values, the vp fields the Vergeber-only ones,
            ' and the npr and nvp fields the addendum-based pair. All are converted with CDec and
            ' saved in one Update_WVERTRAG_PR call.
            WV.WVpr_netto = CDec(lWVSN)
            WV.WVpr_brutto = CDec(lWVST)
            WV.WVvp_netto = CDec(lWVVSN)
            WV.WVvp_brutto = CDec(lWVVST)
            WV.WVnpr_netto = CDec(lWVNSN)

            WV.WVnpr_brutto = CDec(lWVNST)
            WV.WVnvp_netto = CDec(lWVVSSN)
            WV.WVnvp_brutto = CDec(lWVVSST)

            WV.Update_WVERTRAG_PR(WV)

        End If

        ' The results are returned whether or not nUpdate saved them.
        lReturn(1) = lWVSN
        lReturn(2) = lWVST
        lReturn(3) = lWVVSN
        lReturn(4) = lWVVST

        lReturn(5) = lWVNSN
        lReturn(6) = lWVNST
        lReturn(7) = lWVVSSN
        lReturn(8) = lWVVSST

        Prognose_berechnen = lReturn

    End Function

    ''' <summary>
    ''' Runs the same deduction passes as Prognose_berechnen, but starts from the addendum totals
    ''' supplied by Werkvertrag_Nachträge. It computes only one net/gross pair, ignores records with
    ''' WVEprozent 0, applies neither _SumVerr nor the VAT rebuild, and writes nothing back. Indices
    ''' 1 to 4 hold net and gross after all deductions, then net and gross after Vergeber only.
    ''' </summary>
    Public Shared Function Prognose_berechnen_Nachtrag_SW(ByVal WV As WVERTRAG) As Double()

        '---------------------------------------------------------------------------------
        'berechnet die Verrechnungssumme für einen NachtragS-W Vertrag
        '---------------------------------------------------------------------------------

        Dim lWVEAL As New WVERTRAG_EAListe
        Dim lWVEA As New WVERTRAG_EA

        Dim lCount As Long
        Dim lWVSN As Double
        Dim lWVST As Double
        Dim lWVVSN As Double
        Dim lWVVST As Double
        Dim lWVS As String

        Dim lVergeber As Double
        Dim lVergeber_Brutto As Double
        Dim lNachtrag As Double
        Dim lNachtrag_Brutto As Double

        Dim lReturn(4) As Double

        ' lNT provides nt_netto and nt_brutto, which are converted with WVwkurs to give the
        ' starting values.
        Dim lNT As New Werkvertrag_Nachträge(WV.WVwvnr, False, 0, True)

        lWVSN = Runden(GCON.syFunktionen.MathRound(lNT.nt_netto * WV.WVwkurs, 2))                          'Auftragswert netto
        lWVST = Runden(GCON.syFunktionen.MathRound(lNT.nt_brutto * WV.WVwkurs, 2))                        'Auftragswert brutto

        lVergeber = 0
        lVergeber_Brutto = 0
        lNachtrag = 0
        lNachtrag_Brutto = 0

        GCON.syKonstanten.gSQLlimit = ""
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'S' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        ' As in Prognose_berechnen, the first 'S' record's WVEberbassr decides the order of the
        ' skonto step below.
        lWVEA = lWVEAL.Get_WVERTRAG_EA(1)
        If lWVEA IsNot Nothing Then
            lWVS = lWVEA.WVEberbassr
        Else
            lWVEA = New WVERTRAG_EA
        End If

        '-----------------------------------------------------------------------------------------------------
        'normale Abzüge mit Bezugsgrößen:
        '         1 = Auftragssumme netto 
        'sonstige = Auftragswert abzgl. bisher berechneter EAs
        '-----------------------------------------------------------------------------------------------------
        GCON.syKonstanten.gSQLlimit = ""
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'R' AND WVEbezugsgroesse > '1' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        For lCount = 1 To lWVEAL.Count_WVERTRAG_EA
            lWVEA = lWVEAL.Get_WVERTRAG_EA(lCount)
            ' Records with WVEprozent 0 fall through in both loops of this method, so fixed
            ' WVEbetrag amounts do not reduce the result.
            If lWVEA.WVEprozent <> 0 Then
                If lWVEA.WVEberbassr = "1" Then
                    lVergeber = lVergeber + Runden(GCON.syFunktionen.MathRound(lWVSN * lWVEA.WVEprozent / 100, 2))              'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Original
                    lVergeber_Brutto = lVergeber_Brutto + Runden(GCON.syFunktionen.MathRound(lWVST * lWVEA.WVEprozent / 100, 2))
                Else
                    lVergeber = lVergeber + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * lWVEA.WVEprozent / 100, 2))                'Vergebervertrag für Verrechnung % vom Auftragswert netto laut Original minus bisheriger Vergebervertrag
                    lVergeber_Brutto = lVergeber_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * lWVEA.WVEprozent / 100, 2))   'Vergebervertrag für Verrechnung % vom Auftragswert brutto laut Original minus bisheriger Vergebervertrag
                End If

            End If
        Next

        '-----------------------------------------------------------------------------------------------------
        GCON.syKonstanten.gSQLlimit = ""
        GCON.syKonstanten.gSQLwhere = "WHERE WVEwvnr = " & WV.WVwvnr & " AND WVEabzugsart = 'A' AND WVEbezugsgroesse > '1' ORDER BY WVEeanr"

        lWVEAL.Load_WVERTRAG_EA_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        Dim lBelassungsprozent As Double
        Dim lBelassungsprozent_Brutto As Double

        For lCount = 1 To lWVEAL.Count_WVERTRAG_EA
            lWVEA = lWVEAL.Get_WVERTRAG_EA(lCount)
            If lWVEA.WVEprozent <> 0 Then
                Select Case lWVEA.WVEberbassr                       'Bezugsgröße..
                    Case "1"
                        '% von Auftragswert netto laut Original
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound(lWVSN * lWVEA.WVEprozent / 100, 2))
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound(lWVST * lWVEA.WVEprozent / 100, 2))
                    Case "3"
                        '% von Auftragswert abzgl. Vergebervertrag
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * lWVEA.WVEprozent / 100, 2))
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * lWVEA.WVEprozent / 100, 2))

                    ' Each "3a" record recomputes the skonto share on the value after Vergeber and
                    ' applies its percentage to the rest, as in Prognose_berechnen.
                    Case "3a"
                        'Belassungsprozent  netto laut Original
                        lBelassungsprozent = Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber) * CDbl(WV.WVskonto1) / 100, 2))
                        'Belassungsprozent  brutto laut Original
                        lBelassungsprozent_Brutto = Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto) * CDbl(WV.WVskonto1) / 100, 2))
                        'Vergabesumme netto laut Original minus Skontoabzug
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber - lBelassungsprozent) * lWVEA.WVEprozent / 100, 2))
                        'Vergabesumme brutto laut Original minus Skontoabzug
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto - lBelassungsprozent_Brutto) * lWVEA.WVEprozent / 100, 2))

                    ' Base "7" takes the percentage of the value minus Vergeber and the Nachtrag
                    ' already accumulated from earlier records.
                    Case "7"
                        '% von Vergabesumme laut Original minus Vergebervertrag und Nachtragssumme
                        lNachtrag = lNachtrag + Runden(GCON.syFunktionen.MathRound((lWVSN - lVergeber - lNachtrag) * lWVEA.WVEprozent / 100, 2))
                        lNachtrag_Brutto = lNachtrag_Brutto + Runden(GCON.syFunktionen.MathRound((lWVST - lVergeber_Brutto - lNachtrag_Brutto) * lWVEA.WVEprozent / 100, 2))

                End Select
            End If
        Next

        ' The Vergeber-only figures are captured before the deductions below change lWVSN and
        ' lWVST.
        lWVVSN = lWVSN - lVergeber
        lWVVST = lWVST - lVergeber_Brutto

        ' Same option and lWVS ordering as in Prognose_berechnen; the gross values here come from
        ' deductions on lWVST rather than from net plus VAT.
        If Programmoptionen.PARKM4.x5 <> "N" Then
            If lWVS > "3" Then
                lWVSN = lWVSN - lVergeber - lNachtrag                                           'Auftragswert netto
                lWVSN = lWVSN - Runden(GCON.syFunktionen.MathRound(lWVSN * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag netto laut Original

                lWVST = lWVST - lVergeber_Brutto - lNachtrag_Brutto                                           'Auftragswert brutto
                lWVST = lWVST - Runden(GCON.syFunktionen.MathRound(lWVST * CDbl(WV.WVskonto1) / 100, 2)) 'Auftragswert -  Belassungsbetrag brutto laut Original

            Else
                lWVSN = lWVSN - lVergeber                                                    'Auftragswert netto
                lWVSN = lWVSN - Runden(GCON.syFunktionen.MathRound(lWVSN * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert -  Belassungsbetrag netto laut Original
                lWVSN = lWVSN - lNachtrag                                                                        'Auftragswert -  Belassungsbetrag - Nachtrag netto laut Original

                lWVST = lWVST - lVergeber_Brutto                                                    'Auftragswert brutto
                lWVST = lWVST - Runden(GCON.syFunktionen.MathRound(lWVST * CDbl(WV.WVskonto1) / 100, 2))   'Auftragswert -  Belassungsbetrag brutto laut Original
                lWVST = lWVST - lNachtrag_Brutto                                                                        'Auftragswert -  Belassungsbetrag - Nachtrag brutto laut Original
            End If
        Else
            lWVSN = Runden(lWVSN - lVergeber - lNachtrag)                                    'Auftragswert netto
            lWVST = Runden(lWVST - lVergeber_Brutto - lNachtrag_Brutto)                                    'Auftragswert brutto

        End If

        lReturn(1) = lWVSN
        lReturn(2) = lWVST

        lReturn(3) = lWVVSN
        lReturn(4) = lWVVST

        Prognose_berechnen_Nachtrag_SW = lReturn

    End Function

    ''' <summary>
    ''' When the shared code gPJwcd is "CHF", rounds to the nearest 0.05; for example, 12.37 * 20 =
    ''' 247.4, which rounds to 247, and 247 / 20 = 12.35. Any other currency is returned unchanged,
    ''' leaving only the callers' two-decimal MathRound. The code is read at call time, so it must
    ''' already belong to the right project.
    ''' </summary>
    Private Shared Function Runden(ByVal nWert As Double) As Double

        If GCON.syKonstanten.gPJwcd = "CHF" Then 'Schweizer Franken
            Runden = GCON.syFunktionen.MathRound(nWert * 20, 0) / 20 'Runden auf 5 Rappen
        Else
            Runden = nWert
        End If

    End Function

    ''' <summary>
    ''' Recomputes GEWfb_netto, GEWfb_ust and GEWfb_brutto by summing the trade's incoming invoices,
    ''' adds a separate VBK record if one exists, and saves through Update_GEWERKE_FB and
    ''' Update_GEWERKE_PRA.
    ''' </summary>
    Public Shared Sub Gewerk_FB_neu_berechnen(ByVal rPJ As PROJEKT, ByVal rGEW As GEWERKE)

        'Die Fakturabeträge in einem Gewerk werden durch Aufaddieren der EingangsRechnungen errechnet

        Dim WERLST As New ERListe

        ' Setting gPJwcd first makes every Runden call below use this project's currency; the
        ' value also stays set for later callers.
        GCON.syKonstanten.gPJwcd = rPJ.PJwcd

        ' The totals start from zero, so repeated calls rebuild them instead of adding to the
        ' stored amounts.
        rGEW.GEWfb_netto = 0
        rGEW.GEWfb_ust = 0
        rGEW.GEWfb_brutto = 0

        ' Single quotes in the text keys are doubled so the values stay inside their SQL string
        ' literals.
        WERLST.Load_ER_Liste("", "WHERE ERprojektnr = " & rGEW.GEWprojektnr _
                                 & "AND   ERbaulos = '" & Replace(rGEW.GEWbaulos, "'", "''") _
                                 & "'AND   ERgewgruppe = '" & Replace(rGEW.GEWgewgruppe, "'", "''") _
                                 & "'AND   ERgewerknr = '" & Replace(rGEW.GEWgewerknr, "'", "''") & "'", False)

        Dim i As Long         'Positionszähler

        For i = 1 To WERLST.Count_ER
            Dim lER As New ER           'EingangsrechnungsOBJekt

            lER = WERLST.Get_ER(i)
            ' Invoices with an ERdatbezahlt later than today are left out.
            If lER.ERdatbezahlt <= Now.Date Then

                ' PARKM1.x6 "1" counts every remaining invoice, "2" counts only those with
                ' Erbezahlt not zero, and any other value counts none.
                If Programmoptionen.PARKM1.x6 = "1" Or (Programmoptionen.PARKM1.x6 = "2" And lER.Erbezahlt <> 0) Then

                    ' For ERrechnungsart "HR" the tax rate comes from the contract (_WVustproz);
                    ' for other invoices it comes from the invoice's own ERustfikt.
                    If lER.ERrechnungsart <> "HR" Then

                        ' Without reverse charge, ERzahlbetrag is a gross amount and is split.
                        ' With ERnavs zero the net part is derived from the rate; for example,
                        ' 1190 at 19% gives 1190 / 119 * 100 = 1000.00 net and 190.00 VAT, each
                        ' then converted with ERwkurs.
                        If lER.ERrevCharge <> "J" Then
                            If lER.ERnavs = 0 Then
                                rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(GCON.syFunktionen.MathRound(lER.ERzahlbetrag / (100 + lER.ERustfikt) * 100, 2) * lER.ERwkurs)                             'abzüglich Ausgangswertsteuer
                                rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden((lER.ERzahlbetrag - GCON.syFunktionen.MathRound(lER.ERzahlbetrag / (100 + lER.ERustfikt) * 100, 2)) * lER.ERwkurs)               'abzüglich Ausgangswertsteuer
                            Else
                                ' When ERnavs is non-zero, ERust4 is taken as the VAT amount and
                                ' the rest of ERzahlbetrag as net.
                                rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(GCON.syFunktionen.MathRound(lER.ERzahlbetrag - lER.ERust4, 2) * lER.ERwkurs)                             'abzüglich Ausgangswertsteuer
                                rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden(CDbl(lER.ERust4 * lER.ERwkurs))                                                                              'abzüglich Ausgangswertsteuer
                            End If

                        Else
                            ' Under reverse charge ("J"), ERzahlbetrag is treated as net and VAT
                            ' is computed on top; for example, 1000 at 19% adds 190.00.
                            rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(CDbl(lER.ERzahlbetrag * lER.ERwkurs))
                            rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden(GCON.syFunktionen.MathRound(lER.ERzahlbetrag * lER.ERustfikt / 100, 2) * lER.ERwkurs)
                        End If

                    Else
                        ' Same splitting as the branch above, but with the contract's rate.
                        If lER.ERrevCharge <> "J" Then
                            If lER.ERnavs = 0 Then
                                rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(GCON.syFunktionen.MathRound(lER.ERzahlbetrag / (100 + lER._WVustproz) * 100, 2) * lER.ERwkurs)
                                rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden(((lER.ERzahlbetrag - GCON.syFunktionen.MathRound(lER.ERzahlbetrag / (100 + lER._WVustproz) * 100, 2)) * lER.ERwkurs))
                            Else
                                rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(GCON.syFunktionen.MathRound(lER.ERzahlbetrag - lER.ERust4, 2) * lER.ERwkurs)
                                rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden(CDbl(lER.ERust4 * lER.ERwkurs))
                            End If
                        Else
                            rGEW.GEWfb_netto = rGEW.GEWfb_netto + Runden(CDbl(lER.ERzahlbetrag * lER.ERwkurs))
                            rGEW.GEWfb_ust = rGEW.GEWfb_ust + Runden((GCON.syFunktionen.MathRound(lER.ERzahlbetrag * lER._WVustproz / 100, 2) * lER.ERwkurs))                'abzüglich Ausgangswertsteuer
                        End If

                    End If
                End If
            End If

        Next

        ' Gross is the invoices' net plus VAT. The VBK values are then added to each of the three
        ' totals separately, so the VBK record's stored brutto is used as it is.
        rGEW.GEWfb_brutto = rGEW.GEWfb_netto + rGEW.GEWfb_ust

        Try
            'ZusatzBetrag Erfassung (ins gleiche Gewerk!!)                       

            Dim GEW_VBK As New GEWERKE
            ' A Nothing result means there is no extra amount for this trade. Any exception is
            ' rethrown unchanged, so the two saves below are not reached.
            GEW_VBK = GEW_VBK.Read_GEWERKE_VBK(rGEW.GEWprojektnr, rGEW.GEWbaulos, rGEW.GEWgewgruppe, rGEW.GEWgewerknr)
            If GEW_VBK IsNot Nothing Then

                rGEW.GEWfb_netto = rGEW.GEWfb_netto + GEW_VBK.GEWfb_netto
                rGEW.GEWfb_ust = rGEW.GEWfb_ust + GEW_VBK.GEWfb_ust
                rGEW.GEWfb_brutto = rGEW.GEWfb_brutto + GEW_VBK.GEWfb_brutto

            End If

        Catch ex As Exception
            Throw
        End Try

        ' Both saves run only after every sum is complete and use the same rGEW totals.
        rGEW.Update_GEWERKE_FB(rGEW)
        rGEW.Update_GEWERKE_PRA(rGEW)

    End Sub

#End Region

#Region "Berechnung aus AR"

    ''' <summary>
    ''' Sums ARKbezahlt over the contract's outgoing invoices, leaving out ARKstatus '4'; unlike the
    ''' two brutto sums, ARKrechart 'I' is included. If the reader has no rows the result stays 0;
    ''' otherwise the sum passes through CheckDBNull.
    ''' </summary>
    Public Shared Function AR_Summe_ARKbezahlt(ByVal nProjektnr As Long, ByVal nVertragsnr As Long) As Double

        Dim CMD As OleDb.OleDbCommand
        Dim DTR As OleDb.OleDbDataReader
        Dim lSQL As String
        Dim lErgebnis As Double

        lSQL = "SELECT Sum(AR.ARKbezahlt) as Summe FROM AR WHERE ARKprojektnr = " & nProjektnr & " AND ARKvertragsnr = " & nVertragsnr & " AND ARKstatus <> '4'"

        Try
            ' The command runs on the shared connection gCnn, which must already be open; OleDb
            ' errors are rethrown unchanged.
            CMD = New OleDb.OleDbCommand(lSQL, GCON.syKonstanten.gCnn)
            DTR = CMD.ExecuteReader
        Catch ex As OleDb.OleDbException
            Throw
        End Try

        ' An aggregate query returns at most one row here, so a single Read is enough.
        If DTR.HasRows Then
            DTR.Read()
            lErgebnis = GCON.syFunktionen.CheckDBNull((DTR.Item("Summe")), GCON.syKonstanten.enumObjectType.TypeDouble)
        End If

        DTR.Close()

        AR_Summe_ARKbezahlt = lErgebnis

    End Function

    ''' <summary>
    ''' Uses the same pattern as AR_Summe_ARKbezahlt, summing ARKbrutto and leaving out both
    ''' ARKstatus '4' and ARKrechart 'I'.
    ''' </summary>
    Public Shared Function AR_Summe_ARKbrutto(ByVal nProjektnr As Long, ByVal nVertragsnr As Long) As Double

        'berechnet die Bruttosumme der Ausgangsrechnungen

        Dim CMD As OleDb.OleDbCommand
        Dim DTR As OleDb.OleDbDataReader
        Dim lSQL As String
        Dim lErgebnis As Double

        lSQL = "SELECT Sum(AR.ARKbrutto) as Summe FROM AR WHERE ARKprojektnr = " & nProjektnr & " AND ARKvertragsnr = " & nVertragsnr & " AND ARKstatus <> '4' AND ARKrechart <> 'I'"

        Try
            CMD = New OleDb.OleDbCommand(lSQL, GCON.syKonstanten.gCnn)
            DTR = CMD.ExecuteReader
        Catch ex As OleDb.OleDbException
            Throw
        End Try

        If DTR.HasRows Then
            DTR.Read()
            lErgebnis = GCON.syFunktionen.CheckDBNull((DTR.Item("Summe")), GCON.syKonstanten.enumObjectType.TypeDouble)
        End If

        DTR.Close()

        AR_Summe_ARKbrutto = lErgebnis

    End Function

    Public Shared Function AR_Summe_ARPbrutto(ByVal nProjektnr As Long, ByVal nVertragsnr As Long) As Double     'Vergebervertrag / Bezugvorhalt

        Dim CMD As OleDb.OleDbCommand
        Dim DTR As OleDb.OleDbDataReader
        Dim lSQL As String
        Dim lErgebnis As Double

        ' Only positions with a negative ARParechnungspos are summed; the join to AR supplies the
        ' project, contract, status and invoice-type filters.
        lSQL = "SELECT Sum(AR_POS.ARPbrutto) as Summe FROM AR_POS LEFT JOIN AR ON AR_POS.ARParechnungsnr = AR.ARKarechnungsnr " &
                "WHERE ARKprojektnr = " & nProjektnr & " AND ARKvertragsnr = " & nVertragsnr & " AND ARKstatus <> '4' AND ARKrechart <> 'I' AND ARParechnungspos < 0"

        Try
            CMD = New OleDb.OleDbCommand(lSQL, GCON.syKonstanten.gCnn)
            DTR = CMD.ExecuteReader
        Catch ex As OleDb.OleDbException
            Throw
        End Try

        If DTR.HasRows Then
            DTR.Read()
            lErgebnis = GCON.syFunktionen.CheckDBNull((DTR.Item("Summe")), GCON.syKonstanten.enumObjectType.TypeDouble)
        End If

        DTR.Close()


        AR_Summe_ARPbrutto = lErgebnis

    End Function


#End Region 'Berechnung aus AR

End Class
