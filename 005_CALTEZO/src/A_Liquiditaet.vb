' Builds a project's quarterly liquidity plan from its stored quarter records.
' Liquidität_Berechnen first checks the project's start data and totals, and appends any problems
' to xMsg. It then books actual sales, tenant sales and paid invoices into their quarters, and
' turns those amounts into percentages of total revenue and total cost. It spreads the remaining
' revenue and cost over the current and future quarters, and places the planned revenue into the
' quarters of the construction milestones. GetQuartal, SetQuartal and LastDayQuartal do the
' quarter arithmetic, and GetQuartal reads milestone dates from the project held in rPJ. Every
' amount goes to the database through Read_PROJEKT_LQ and Update_PROJEKT_LQ on separately read
' records.
Imports GCON.syFunktionen
Public Class Liquidität
    'Klasse zur Berechnung der Planung der Liquidität
    'Vertragseinnahme, WE-Create
    '------------------------------------------------
    'Property
    Private rPJ As PROJEKT
    '-------------------------------------------------
    Public xMsg As String

    ''' <summary>
    ''' Returns False when the project has no quarter records and no usable start date or duration,
    ''' or when nPruef is set and any message was collected; otherwise it updates the quarter
    ''' records and returns True. It stores nPJ in rPJ first, because GetQuartal reads the milestone
    ''' dates and the maximum term from that field. xMsg is only ever appended to here, so any text
    ''' already in it on entry also counts at the abort check.
    ''' </summary>
    Public Function Liquidität_Berechnen(ByVal nPJ As PROJEKT, ByVal nPruef As Boolean) As Boolean
        Dim mStr As String
        Dim mDBl1 As Double
        Dim mDbl2 As Double
        Dim PKmax As Decimal
        Dim PEmax As Decimal
        Dim mLng1 As Long
        Dim mLng2 As Long
        Dim mDat1 As DateTime
        Dim mSumEH As Long
        Dim mSumEinheit As Double
        Dim rPQ As PROJEKT_LQ
        Dim pVKS As Boolean
        Dim pAbMieterverkauf As Boolean

        Dim rPQ0 As New PROJEKT_LQ
        'PROPERTY zuweisen
        rPJ = nPJ
        ' All passes below work on this project's quarter records; the list is reloaded before
        ' each pass that depends on values written earlier.
        Dim PQListe As New PROJEKT_LQListe
        PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
        ' With no quarter records and a start date below the threshold, nothing can be computed,
        ' so the method stops before any message is written.
        If PQListe.Count_PROJEKT_LQ = 0 And rPJ.PJliquid < #1/1/1901# Then
            Liquidität_Berechnen = False
            Exit Function
        End If
        ' pVKS selects the source of the totals below: the unit summary values when the flag is
        ' "J", otherwise the revenue and cost entered on the project.
        If rPJ.PJvksperre = "J" Then pVKS = True
        pAbMieterverkauf = False
        ' For GU projects, and for projects in IT or CH, the sales cost is taken from the forecast
        ' as is; otherwise the investor share of VAT is removed from it.
        If A_BO.LadeCodebezeichnung_3("PROJEKTART", rPJ.PJprojektart, "A") = "GU" Or rPJ.PJland = "IT" Or rPJ.PJland = "CH" Then pAbMieterverkauf = True
        '==========================================================================================================================================================================
        'XML-Meldungen
        If rPJ.PJlq = 0 And PQListe.Count_PROJEKT_LQ = 0 Then
            ' A term of zero quarters with no quarter records leaves nothing to plan, so the
            ' method ends without messages.
            Liquidität_Berechnen = False
            Exit Function
        End If
        '---------------------------
        If PQListe.Count_PROJEKT_LQ = 0 Or rPJ.PJliquid < #1/1/1901# Then xMsg &= "- Startdatum fehlt." & vbNewLine
        '----------------------------
        If rPJ.PJland Is Nothing Then
            xMsg &= "- Land ungültig" & vbNewLine
        End If
        If rPJ.PJland2 Is Nothing Then
            ' Each failed check only appends a line to xMsg; nothing stops until the check at the
            ' end of the validation block.
            xMsg &= "- Verkaufssterung ungültig" & vbNewLine
        End If
        '--------------------------------------
        If rPJ.PJzahlplan Is Nothing Then
            xMsg &= "- Standard-Zahlplan ist nicht angegeben" & vbNewLine
        Else
            If rPJ.PJzahlplan = " " Then
                xMsg &= "- Standard-Zahlplan ist nicht angegeben" & vbNewLine
            End If
        End If
        '-----------------------------------------------------------
        'Summen WE/GS 
        Dim mSum As New Einheiten_Summen(rPJ.PJprojektnr, rPJ.PJland3, rPJ.PJprojektart, "2", "", "Brutto", True)
        ' mAnzahlWEGS is the total of residential and commercial units, mAnzahlWEGSem the sold
        ' part, and mAnzahlWEGSNoch the units still to sell.
        Dim mAnzahlWEGS As Long = mSum.xxAnzahlWE + mSum.xxAnzahlGS
        Dim mAnzahlWEGSem As Long = mSum.xxAnzahlWEverkauft + mSum.xxAnzahlGSverkauft
        Dim mAnzahlWEGSNoch As Long = mAnzahlWEGS - mAnzahlWEGSem
        '----------------------------------------------------
        'FEHLER für Prognoserechner (Planeinnahmen broker/Vertriebsauftrag kleiner Anzahl EH Gesamt und alle anderen leer )
        '------------------------------------------------------------------------------------------------------------------
        Dim i As Long, k As Long, s As Long
        Dim mSumIST As Double
        Dim mSumPROZ As Double
        Dim mDatE As Date
        Dim rPJQ As PROJEKT_LQ
        Dim mSumErlös As Double
        Dim mSummeErlVerKauf As Double
        Dim mSumKosten As Double
        Dim mSummekostVerkauf As Double
        Dim mKostVVKneu As Double
        '--------------------------------------------------------------
        If PQListe.Count_PROJEKT_LQ > 0 Then
            ' Only when PJlqbbf is -1 must the stored actual and planned units match the unit
            ' total, and the actual and planned cost percentages add up to 100.
            If rPJ.PJlqbbf = -1 Then
                mSumEH = 0
                mSumIST = 0.0
                For s = 1 To PQListe.Count_PROJEKT_LQ
                    rPJQ = PQListe.Get_PROJEKT_LQ(s)
                    ' Adds actual and planned units, and actual and planned cost percentages, over
                    ' all quarters.
                    mSumEH = mSumEH + rPJQ.PQistEH + rPJQ.PQplanEH
                    mSumIST = mSumIST + rPJQ.PQistkostproz + rPJQ.PQplankostproz
                Next
                '----------------------------------
                If mSumEH = mAnzahlWEGS Then
                Else
                    xMsg &= "- Anzahl EH Plan+Ist ist ungleich Anzahl EH Gesamt" & vbNewLine
                End If
                '------------------------------------------
                If MathRound(mSumIST, 2) >= 99.96 And MathRound(mSumIST, 2) <= 100.04 Then
                Else
                    xMsg &= "- Summe Plankosten ist nicht 100%" & vbNewLine
                End If

            End If

        End If
        '------------------------------------------------------------------
        If pVKS Then
            ' mSummeErlVerKauf always comes from the unit summary; only the revenue total that is
            ' used when pVKS is off comes from the project record.
            mSumErlös = mSum.xxErlösPlan
            mSummeErlVerKauf = mSum.xxErlösLiq
        Else
            mSumErlös = rPJ.PJerloesRE
            mSummeErlVerKauf = mSum.xxErlösLiq
        End If
        'KOSTEN
        If Not pAbMieterverkauf Then
            ' Removes the investor share of VAT from the forecast: with a forecast of 1000, VAT of
            ' 190 and a share of 50, this gives -(−1000 + 95) = 905.
            mSummekostVerkauf = MathRound(mSum.xxPrognose * -1 + (mSum.xxPRust * mSum.xxAnteilAnleger) / 100, 2) * -1
        Else
            mSummekostVerkauf = mSum.xxPrognose
        End If
        If pVKS Then
            mSumKosten = mSum.xxKostenschaetzung
        Else
            ' Without pVKS, the cost total is the project's cost plus its separate cost field
            ' PJkostenREvvk.
            mSumKosten = rPJ.PJkostenRE + rPJ.PJkostenREvvk
        End If
        '---------------------------------------------------------------------------------- 
        If pVKS = False And mSumErlös = 0 Or pVKS = True And mSummeErlVerKauf = 0 Then
            xMsg &= "- Gesamt Erlös fehlt" & vbNewLine
        End If
        If pVKS = False And mSumKosten = 0 Or pVKS = True And mSummekostVerkauf = 0 Then
            xMsg &= "- Gesamt Kosten fehlen" & vbNewLine
        End If
        '------------------------------------------------------------------------------------
        'wenn FEHLER, Abbruch
        If Len(xMsg) > 0 And nPruef Then
            ' Without nPruef the collected messages don't stop the calculation; the caller can
            ' still read xMsg afterwards.
            Liquidität_Berechnen = False
            Exit Function
        End If
        '******************************************************************************************************************
        If PQListe.Count_PROJEKT_LQ = 0 Then

        Else
            '----------------------------------
            Dim rPQKop As New PROJEKT_LQ
            ' Runs before this branch reads or updates any quarter record, with the manual flag
            ' PJlqman passed along.
            rPQKop.Update_PROJEKT_LQ_plan(rPJ.PJprojektnr, rPJ.PJlqman)
            '----------------------------------------
            'RECHNUNGEN einlesen Eigentümer EINHEIT SUMEN 
            '---------------------------------------------
            Dim rVListe As New KVERTRAGListe
            Dim rPQ2 As PROJEKT_LQ
            'Kaufverträge
            rVListe.Load_KVERTRAG_Liste("", "WHERE KVKprojektnr = " & rPJ.PJprojektnr & " AND KVKvertragsart='1'")
            ' Type-1 contracts are counted once signed, or regardless of signature when program
            ' option x3 is not "U".
            For i = 1 To rVListe.Count_KVERTRAG
                Dim rV As New KVERTRAG
                rV = rVListe.Get_KVERTRAG(i)
                If rV.KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Then ' normaer Kaufvertrag
                    ' Tax type "2" uses net prices and every other type uses gross; the _Top value
                    ' adds the contract's unit lines to the main price.
                    If rV.KVKsteuertyp <> "2" Then
                        mDbl2 = rV.KVKbruttoMP + rV._TopBrutto
                    Else
                        mDbl2 = rV.KVKnettoMP + rV._TopNetto
                    End If
                    mLng2 = 0    '# sweiheinheiten (zu verkaufen)
                    '----------------------------------
                    Dim rTopListe1 As New KVERTRAG_TOPListe
                    ' Counts the contract lines whose unit kind is W or G and whose gross price is
                    ' positive; these are the units this sale removes from stock.
                    rTopListe1.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & rV.KVKvertragsnr, True)
                    For k = 1 To rTopListe1.Count_KVERTRAG_TOP
                        If (rTopListe1.Get_KVERTRAG_TOP(k)._TOPeinheitenart5 = "W" Or rTopListe1.Get_KVERTRAG_TOP(k)._TOPeinheitenart5 = "G") And rTopListe1.Get_KVERTRAG_TOP(k).KVTbrutto > 0 Then
                            mLng2 = mLng2 + 1
                        End If
                    Next
                    '---------------------
                    'Datum 
                    If rV.KVKunterschrift > #1/1/1900# Then
                        ' The signature date decides the quarter; if the contract is unsigned, the
                        ' contract date is used instead.
                        mDat1 = SetQuartal(rV.KVKunterschrift)
                    Else
                        mDat1 = SetQuartal(rV.KVKdatum)
                    End If
                    ' Keeps the quarter within range: no earlier than the quarter of the list's
                    ' first record, and no later than the last quarter of the term (the start plus
                    ' PJlq−1 quarters); with PJlq = 8, the cap is the seventh quarter after the
                    ' start.
                    If mDat1 < PQListe.Get_PROJEKT_LQ(1).PQquartal Then mDat1 = PQListe.Get_PROJEKT_LQ(1).PQquartal
                    If mDat1 > DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid) Then  'letzes Quartal falls über der Maximalen Laufzeit
                        mDat1 = DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid)
                    End If
                    '---------------------------------------------
                    rPQ2 = New PROJEKT_LQ
                    ' Read_PROJEKT_LQ replaces the new object; a sale whose quarter has no record
                    ' is skipped.
                    rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, mDat1)
                    If Not rPQ2 Is Nothing Then
                        rPQ2.PQistverkauft = rPQ2.PQistverkauft + mDbl2
                        rPQ2.PQistEH = rPQ2.PQistEH + mLng2
                        rPQ2.Update_PROJEKT_LQ(rPQ2)
                    End If
                End If
            Next
            '-----------------------------
            'Mieterverkäufe
            rVListe.Load_KVERTRAG_Liste("", "WHERE KVKprojektnr = " & rPJ.PJprojektnr & " AND KVKvertragsart='2'")
            ' Type-2 contracts are tenant sales; they are booked per position rather than per
            ' contract, always at the net amount.
            For i = 1 To rVListe.Count_KVERTRAG
                Dim rV As New KVERTRAG
                rV = rVListe.Get_KVERTRAG(i)
                'POS
                Dim rPosListe As New KVERTRAG_POSListe
                rPosListe.Load_KVERTRAG_POS_Liste("", "WHERE KVPvertragsnr = " & rV.KVKvertragsnr)
                For k = 1 To rPosListe.Count_KVERTRAG_POS
                    Dim rVpos As New KVERTRAG_POS
                    rVpos = rPosListe.Get_KVERTRAG_POS(k)
                    ' Only positions with a request date count, each in the quarter of that date,
                    ' capped the same way as the contracts above.
                    If rVpos.KVPangefordert > #1/1/1900# Then
                        mDbl2 = rVpos.KVPnetto
                        mDat1 = SetQuartal(rVpos.KVPangefordert)
                        If mDat1 < PQListe.Get_PROJEKT_LQ(1).PQquartal Then mDat1 = PQListe.Get_PROJEKT_LQ(1).PQquartal
                        If mDat1 > DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid) Then  'letzes Quartal falls über der Maximalen Laufzeit
                            mDat1 = DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid)
                        End If
                        rPQ2 = New PROJEKT_LQ
                        rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, mDat1)
                        If Not rPQ2 Is Nothing Then
                            rPQ2.PQistverkauft = rPQ2.PQistverkauft + mDbl2
                            rPQ2.Update_PROJEKT_LQ(rPQ2)
                        End If
                    End If
                Next
            Next
            '-------------------------------------------------
            'PROZENTE ERLOES POS Ist-Verkaäufe/Summe Ihst-Verkäufe
            '-----------------------------------------------------
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            ' Reloaded so that the sums written through separately read records are visible; each
            ' quarter's actual sales become a percentage of the revenue total that pVKS selects.
            For i = 1 To PQListe.Count_PROJEKT_LQ
                rPQ = PQListe.Get_PROJEKT_LQ(i)
                If Not pVKS Then
                    rPQ.PQisteinnproz = rPQ.PQistverkauft / mSumErlös * 100
                Else
                    rPQ.PQisteinnproz = rPQ.PQistverkauft / mSummeErlVerKauf * 100
                End If
                '------------------------------------------------
                rPQ.Update_PROJEKT_LQ(rPQ)
            Next
            'RECHNUNGEN einlesen Kosten 
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            Dim rERListe As New ERListe
            ' Paid invoices of the project, except those in group SF, become actual costs.
            rERListe.Load_ER_Liste("", "WHERE ERprojektnr = " & rPJ.PJprojektnr & " AND ERgewgruppe <> 'SF'", False)
            For i = 1 To rERListe.Count_ER
                Dim rER As New ER
                rER = rERListe.Get_ER(i)
                If rER.ERdatbezahlt > #1/1/1900# Then
                    ' Removes the investor share of the fictitious VAT from the paid amount: for
                    ' 1190 at 19 and a share of 50, VAT is 226.10 and the share is 113.05, so the
                    ' cost is 1076.95.
                    mDbl2 = MathRound((rER.ERzahlbetrag * -1) + (MathRound(rER.ERzahlbetrag / 100 * rER.ERustfikt, 2) * mSum.xxAnteilAnleger) / 100, 2) * -1
                    mDat1 = SetQuartal(rER.ERdatbezahlt)
                    If mDat1 < PQListe.Get_PROJEKT_LQ(1).PQquartal Then mDat1 = PQListe.Get_PROJEKT_LQ(1).PQquartal
                    If mDat1 > DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid) Then  'letzes Quartal falls über der Maximalen Laufzeit
                        mDat1 = DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid)
                    End If
                    rPQ2 = New PROJEKT_LQ
                    rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, mDat1)
                    ' When the invoice quarter has no record, the amount is booked to the record
                    ' read with key 1 instead, so that it is not lost.
                    If Not rPQ2 Is Nothing Then
                        rPQ2.PQistkost = rPQ2.PQistkost + mDbl2
                        rPQ2.Update_PROJEKT_LQ(rPQ2)
                    Else
                        rPQ2 = New PROJEKT_LQ
                        rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, 1)
                        If Not rPQ2 Is Nothing Then
                            rPQ2.PQistkost = rPQ2.PQistkost + mDbl2
                            rPQ2.Update_PROJEKT_LQ(rPQ2)
                        End If
                    End If
                End If
            Next
            '----------------------------------------------------------------------
            'PROZENTE KOSTEN
            '-------------------------------------------------
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            ' PKmax adds up the actual cost percentages of all quarters; together with the planned
            ' percentages it is used later to cap the total at 100.
            For i = 1 To PQListe.Count_PROJEKT_LQ
                rPQ = PQListe.Get_PROJEKT_LQ(i)
                If Not pVKS Then
                    rPQ.PQistkostproz = rPQ.PQistkost / mSumKosten * 100
                Else
                    rPQ.PQistkostproz = rPQ.PQistkost / mSummekostVerkauf * 100
                End If
                '------------------------------------------------
                PKmax = PKmax + rPQ.PQistkostproz
                '------------------------------------------------
                rPQ.Update_PROJEKT_LQ(rPQ)
            Next
            '----------------------------------------------------------------------
            ' WERTE in den Projektquartalen IST platzieren (DevelopersErlöse)
            ' ---------------------------------------------------------------
            '----------------------------------------------------------------------
            'RECHNUNGEN einlesen Kaufverträge
            '----------------------------------
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            ' Second pass over the same type-1 contracts, now placing the actual income by payment
            ' schedule instead of the sale volume.
            rVListe.Load_KVERTRAG_Liste("", "WHERE KVKprojektnr = " & rPJ.PJprojektnr & " AND KVKvertragsart='1'")
            For i = 1 To rVListe.Count_KVERTRAG
                Dim rV As New KVERTRAG
                rV = rVListe.Get_KVERTRAG(i)
                If rV.KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Then
                    ' Outside Italy, income follows the contract's own payment positions and SWP
                    ' entries; for IT, the net total is split by the project's milestone
                    ' percentages.
                    If rPJ.PJland <> "IT" Then
                        'POS
                        Dim rPosListe As New KVERTRAG_POSListe
                        rPosListe.Load_KVERTRAG_POS_Liste("", "WHERE KVPvertragsnr = " & rV.KVKvertragsnr)
                        For k = 1 To rPosListe.Count_KVERTRAG_POS
                            Dim rVpos As New KVERTRAG_POS
                            rVpos = rPosListe.Get_KVERTRAG_POS(k)
                            ' Position 1 is left out; every later position is booked gross or net
                            ' by tax type, like the contract total.
                            If rVpos.KVPposnr > 1 Then
                                If rV.KVKsteuertyp <> "2" Then
                                    mDbl2 = rVpos.KVPbrutto
                                Else
                                    mDbl2 = rVpos.KVPnetto
                                End If
                                ' The position's payment code gives a milestone quarter; the
                                ' contract quarter is its lower bound, so a milestone before the
                                ' sale is booked in the sale quarter.
                                mDat1 = GetQuartal(SetQuartal(rV.KVKdatum), rVpos.KVPzahlung, rV._PJland)
                                rPQ2 = New PROJEKT_LQ
                                rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, mDat1)
                                If Not rPQ2 Is Nothing Then
                                    rPQ2.PQisteinn = rPQ2.PQisteinn + mDbl2
                                    rPQ2.Update_PROJEKT_LQ(rPQ2)
                                Else
                                    rPQ2 = New PROJEKT_LQ
                                    rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, 1) 'in erstes Quartal schreiben
                                    '-----------------------------
                                    If Not rPQ2 Is Nothing Then
                                        rPQ2.PQisteinn = rPQ2.PQisteinn + mDbl2
                                        rPQ2.Update_PROJEKT_LQ(rPQ2)
                                    End If
                                End If
                            End If
                        Next
                        '-------------------------------
                        'SWP
                        Dim rSWPListe As New KVERTRAG_SWPListe
                        ' The SWP entries are placed with the same rules as the positions,
                        ' including the fallback to the first record.
                        rSWPListe.Load_KVERTRAG_SWP_Liste("", "WHERE KSPvertragsnr = " & rV.KVKvertragsnr)
                        For k = 1 To rSWPListe.Count_KVERTRAG_SWP
                            Dim rVswp As New KVERTRAG_SWP
                            rVswp = rSWPListe.Get_KVERTRAG_SWP(k)
                            If rV.KVKsteuertyp <> "2" Then
                                mDbl2 = rVswp.KSPbrutto
                            Else
                                mDbl2 = rVswp.KSPnetto
                            End If
                            mDat1 = GetQuartal(SetQuartal(rV.KVKdatum), rVswp.KSPzahlung, rV._PJland)
                            rPQ2 = New PROJEKT_LQ
                            rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, mDat1)
                            If Not rPQ2 Is Nothing Then
                                rPQ2.PQisteinn = rPQ2.PQisteinn + mDbl2
                                rPQ2.Update_PROJEKT_LQ(rPQ2)

                            Else
                                rPQ2 = New PROJEKT_LQ
                                rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, 1) 'in erstes Quartal schreiben
                                If Not rPQ2 Is Nothing Then
                                    rPQ2.PQisteinn = rPQ2.PQisteinn + mDbl2
                                    rPQ2.Update_PROJEKT_LQ(rPQ2)

                                End If
                            End If
                        Next
                    Else  '-----------------------------------------------------------
                        ' Kaufverträge Italien
                        '-----------------------------------------------------------
                        mDbl2 = rV.KVKnetto + rV.KVKnettoMP
                        '----------------------------------------------------------
                        'Baubeginn
                        mDat1 = GetQuartal(rPQ.PQquartal, "BB", rPJ.PJland)
                        'ROHBAU
                        mDat1 = GetQuartal(rPQ.PQquartal, "RD", rPJ.PJland)
                        'DACH
                        mDat1 = GetQuartal(rPQ.PQquartal, "DA", rPJ.PJland)
                        'HAUSTECHNIK
                        mDat1 = GetQuartal(rPQ.PQquartal, "RI", rPJ.PJland)
                        'FENSTER
                        mDat1 = GetQuartal(rPQ.PQquartal, "FF", rPJ.PJland)
                        'FLIESEN
                        mDat1 = GetQuartal(rPQ.PQquartal, "EF", rPJ.PJland)
                        'Bezug
                        mDat1 = GetQuartal(rPQ.PQquartal, "BF", rPJ.PJland)
                        'Fertigstellung
                        mDat1 = GetQuartal(rPQ.PQquartal, "GF", rPJ.PJland)
                        '-----------------------------------------------
                        'PROZENTE BAUBEGINN
                        If rPJ.PQbaubeginnP > 0 Then
                            ' Each milestone with a positive percentage receives that share of the
                            ' net total: with 500000 and 20 %, 100000 goes to the quarter of the
                            ' construction start, capped at the last quarter of the term.
                            mDbl1 = mDbl2 * rPJ.PQbaubeginnP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQbaubeginn), "BB", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE ROHBAU
                        If rPJ.PQrohbauP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQrohbauP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQrohbau), "RD", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE DACH
                        If rPJ.PQdachP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQdachP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQdach), "DA", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE HAUSTECHNIK
                        If rPJ.PQinstallP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQinstallP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQinstall), "RI", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE FENSTER
                        If rPJ.PQfensterP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQfensterP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQfenster), "FF", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE FLIESEN
                        If rPJ.PQfliesenP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQfliesenP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQfliesen), "EF", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE Bezug
                        If rPJ.PQbezugP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQbezugP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQbezug), "BF", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        'PROZENTE Fertigstellung
                        If rPJ.PQfertigdatP > 0 Then
                            mDbl1 = mDbl2 * rPJ.PQfertigdatP / 100
                            mDat1 = GetQuartal(SetQuartal(rPJ.PQfertigdat), "GF", rPJ.PJland)
                            'Update im Quartal
                            UpdatePQIsteinn(rPJ.PJprojektnr, mDat1, mDbl1)
                        End If
                        '----------------------------------------------------------------------
                    End If
                End If
            Next
            '----------------------------------------------------------------------
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            '----------------------------------------------------------------------
            ' WERTE in die Projektquartalen PLAN platzieren (Unterverkauft)
            ' -------------------------------------------------------------
            If rPJ.PJlqbbf <> 0 Then
                ' The plan starts from all units and the full revenue total, and each quarter
                ' subtracts what it has already used; mSumEinheit0 and mSumKosten0 stay fixed as
                ' the bases for the percentages.
                mSumEH = mSum.xxAnzahlWE + mSum.xxAnzahlGS
                mSumEinheit = IIf(pVKS, mSummeErlVerKauf, mSumErlös)
                Dim mSumEinheit0 As Double = mSumEinheit
                Dim mSumKosten0 As Double = IIf(pVKS, mSummekostVerkauf, mSumKosten)
                Dim mSumKostenRest As Double = mSumKosten0
                '----------------------------------------------------------------------
                For i = 1 To PQListe.Count_PROJEKT_LQ
                    rPQ = PQListe.Get_PROJEKT_LQ(i)
                    With rPQ
                        ' A quarter whose last day has passed only reduces the remaining units,
                        ' revenue and cost by its actual values, and gets no plan share.
                        If LastDayQuartal(.PQquartal) < Now.Date Then   'IST-Werte in Vergangenheit
                            .PQplaneinnproz = 0.0
                            .PQplankostproz = 0.0
                            mSumEH = mSumEH - .PQistEH
                            mSumEinheit = mSumEinheit - .PQistverkauft
                            mSumKostenRest = mSumKostenRest - .PQistkost
                        ' A quarter that begins after today is a future quarter; the Else branch
                        ' below covers the quarter that contains today.
                        ElseIf .PQquartal > Now.Date Then
                            ' PJlqman = 0 spreads the cost as well; otherwise only revenue is
                            ' spread, because the plan units were already entered by hand.
                            If rPJ.PJlqman = 0 Then

                                ' Remaining revenue per remaining unit times the quarter's plan
                                ' units: with 10 units and 1000000 left, 2 plan units give 200000,
                                ' or 20 % of the total, and 8 units with 800000 remain.
                                If mSumEH > 0 Then .PQplaneinn = .PQplanEH * (mSumEinheit / mSumEH)
                                .PQplaneinnproz = .PQplaneinn / mSumEinheit0 * 100
                                mSumEH = mSumEH - .PQplanEH
                                mSumEinheit = mSumEinheit - .PQplaneinn
                                ' The amount is zeroed after its percentage is taken, because the
                                ' plan income is rebuilt later from the percentages through
                                ' UpdatePQPlaneinn, which adds to the stored value.
                                .PQplaneinn = 0.0
                                '---------------------------------------------------------------------------------
                                'Kosten
                                'Kosten pro verbleibendem Quartal
                                .PQplankost = mSumKostenRest / (PQListe.Count_PROJEKT_LQ - i + 1)
                                'wenn Plan < als Ist dann auf 0 (negativ darf es nicht sein)
                                If .PQistkost > .PQplankost Then

                                    ' The remaining cost is split evenly over this and every later
                                    ' quarter; if the actual cost already exceeds that share, the
                                    ' plan is set to zero so it never turns negative.
                                    .PQplankost = 0.0
                                    .PQplankostproz = 0.0

                                Else

                                    ' Example: with 600000 left over 4 quarters, the share is
                                    ' 150000; an actual cost of 50000 leaves a plan of 100000,
                                    ' whose percentage is taken against the fixed total
                                    ' mSumKosten0.
                                    .PQplankost = .PQplankost - .PQistkost
                                    .PQplankostproz = .PQplankost / mSumKosten0 * 100

                                End If
                                '--------------------------------------------------------------------------------
                                mSumKostenRest = mSumKostenRest - (.PQistkost + .PQplankost)
                                ' Zeroed for the same reason as the income: the loop after the
                                ' balancing step adds the plan cost back from the percentage.
                                .PQplankost = 0.0
                            Else    'Planeinnahmen  sind im Rechner bereits evrteilt
                                ' With manual distribution, only the revenue follows the units,
                                ' and the stored cost percentages stay as they are.
                                If mSumEH > 0 Then .PQplaneinn = .PQplanEH * (mSumEinheit / mSumEH)
                                .PQplaneinnproz = .PQplaneinn / mSumEinheit0 * 100
                                mSumEH = mSumEH - .PQplanEH
                                mSumEinheit = mSumEinheit - .PQplaneinn
                                .PQplaneinn = 0.0
                            End If
                        Else
                            ' In the current quarter, both the actual and the planned units and
                            ' amounts leave the remainder, because the quarter holds booked and
                            ' planned sales.
                            If rPJ.PJlqman = 0 Then
                                'Prozente/Anzahl der Plan-WE auf die EURO umlegen
                                If mSumEH > 0 Then .PQplaneinn = .PQplanEH * (mSumEinheit / mSumEH)
                                .PQplaneinnproz = .PQplaneinn / mSumEinheit0 * 100
                                ' Subtracts actual plus plan units here, unlike the future branch,
                                ' which subtracts plan units only.
                                mSumEH = mSumEH - (.PQistEH + .PQplanEH)
                                mSumEinheit = mSumEinheit - (.PQistverkauft + .PQplaneinn)
                                .PQplaneinn = 0.0
                                '---------------------------------------------------------------------------------
                                'Kosten
                                'Kosten pro verbleibendem Quartal
                                .PQplankost = mSumKostenRest / (PQListe.Count_PROJEKT_LQ - i + 1)
                                'wenn Plan < als Ist dann auf 0 (negativ darf es nicht sein)
                                If .PQistkost > .PQplankost Then
                                    .PQplankost = 0.0
                                    .PQplankostproz = 0.0
                                Else
                                    '--------------------------------------------------------------------------------
                                    .PQplankost = .PQplankost - .PQistkost
                                    .PQplankostproz = .PQplankost / mSumKosten0 * 100
                                End If
                                mSumKostenRest = mSumKostenRest - (.PQistkost + .PQplankost)
                                .PQplankost = 0.0
                            Else    'Planeinnahmen  sind im Rechner bereits evrteilt
                                ' Same split as for the current quarter under automatic planning,
                                ' with the cost values left unchanged.
                                If mSumEH > 0 Then .PQplaneinn = .PQplanEH * (mSumEinheit / mSumEH)
                                .PQplaneinnproz = .PQplaneinn / mSumEinheit0 * 100
                                mSumEH = mSumEH - (.PQistEH + .PQplanEH)
                                mSumEinheit = mSumEinheit - (.PQistverkauft + .PQplaneinn)
                                .PQplaneinn = 0.0
                            End If
                        End If
                        'PROZENTE KUMULIEREN
                        '--------------------
                        PEmax = PEmax + .PQplankostproz
                        '----------------------------------------------------------
                        .Update_PROJEKT_LQ(rPQ)
                    End With
                Next
                '-------------------------------
                'PLANProzente ausgleichen
                If (PKmax + PEmax) > 100 Then
                    ' PEmax holds the sum of the plan cost percentages from the loop above; if
                    ' actual plus plan go above 100, the excess comes off the plan percentages
                    ' from the first quarter on. For an excess of 3 with plan values 2 and 5, the
                    ' first becomes 0 and the second 4.
                    Dim mDiff As Decimal = (PKmax + PEmax) - 100
                    PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
                    For i = 1 To PQListe.Count_PROJEKT_LQ
                        rPQ = PQListe.Get_PROJEKT_LQ(i)
                        With rPQ

                            ' Quarters without a plan percentage are skipped, so the excess never
                            ' makes a percentage negative.
                            If .PQplankostproz > 0 Then
                                If .PQplankostproz >= mDiff Then
                                    .PQplankostproz = .PQplankostproz - mDiff
                                    rPQ.Update_PROJEKT_LQ(rPQ)
                                    mDiff = 0
                                Else
                                    mDiff = mDiff - .PQplankostproz
                                    .PQplankostproz = 0.0
                                    rPQ.Update_PROJEKT_LQ(rPQ)
                                End If
                            End If

                        End With
                    Next
                End If
                '----------------------------------------------------------------------
                'In Quartale PLAN  platzieren BB-GF
                '----------------------------------
                PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
                ' For each quarter, its plan percentage of the selected revenue total is split by
                ' the milestone percentages, and each part goes to the milestone's quarter.
                For k = 1 To PQListe.Count_PROJEKT_LQ
                    rPQ = PQListe.Get_PROJEKT_LQ(k)
                    If Not pVKS Then
                        mDbl2 = MathRound(mSumErlös * rPQ.PQplaneinnproz / 100, 2)
                    Else
                        mDbl2 = MathRound(mSummeErlVerKauf * rPQ.PQplaneinnproz / 100, 2)
                    End If
                    'BAUBEGINN
                    mDbl1 = mDbl2 * rPJ.PQbaubeginnP / 100
                    ' The selling quarter is the lower bound, so a milestone that falls before the
                    ' sale is booked in the sale quarter itself.
                    mDat1 = GetQuartal(rPQ.PQquartal, "BB", rPJ.PJland)
                    '-------------------------------------------------
                    'Update im Quartal
                    UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)

                    'ROHBAU
                    If rPJ.PQrohbauP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQrohbauP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "RD", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'DACH
                    If rPJ.PQdachP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQdachP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "DA", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'HAUSTECHNIK
                    If rPJ.PQinstallP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQinstallP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "RI", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'FENSTER
                    If rPJ.PQfensterP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQfensterP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "FF", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'FLIESEN
                    If rPJ.PQfliesenP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQfliesenP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "EF", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'Bezug
                    If rPJ.PQbezugP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQbezugP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "BF", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    'FERTIGSTELLUNG
                    If rPJ.PQfertigdatP > 0 Then
                        mDbl1 = mDbl2 * rPJ.PQfertigdatP / 100
                        mDat1 = GetQuartal(rPQ.PQquartal, "GF", rPJ.PJland)
                        'Update im Quartal
                        UpdatePQPlaneinn(rPJ.PJprojektnr, mDat1, mDbl1)
                    End If
                    '----------------------------------------------------------------
                    'KOSTEN fürs PQ übernehmen
                    If Not pVKS Then
                        ' Turns the quarter's plan cost percentage back into an amount and adds it
                        ' to the stored plan cost, which was zeroed in the spreading loop.
                        mDbl2 = MathRound(mSumKosten * PQListe.Get_PROJEKT_LQ(k).PQplankostproz / 100, 2)
                    Else
                        mDbl2 = MathRound(mSummekostVerkauf * PQListe.Get_PROJEKT_LQ(k).PQplankostproz / 100, 2)
                    End If
                    rPQ2 = New PROJEKT_LQ
                    rPQ2 = rPQ2.Read_PROJEKT_LQ(rPJ.PJprojektnr, rPQ.PQquartal)
                    If Not rPQ2 Is Nothing Then
                        rPQ2.PQplankost = rPQ2.PQplankost + mDbl2
                        rPQ2.Update_PROJEKT_LQ(rPQ2)
                    End If
                Next
            End If
        End If
        '-------------------------------------------------------
        mSumEH = PQListe.SumEH_PROJEKT_LQ(rPJ.PJprojektnr)
        mLng2 = 0
        ' If the planned and actual units stored for the project exceed the unit total, the excess
        ' is taken off the plan units from the first quarter on: for 12 against 10, the first
        ' quarters lose 2 plan units together.
        If mSumEH > mAnzahlWEGS Then
            mLng2 = mSumEH - mAnzahlWEGS
            'BEGIN Plan EH aufteilen
            '-------------------------------------
            PQListe.Load_PROJEKT_LQ_Liste("", "where PQprojektnr = " & rPJ.PJprojektnr)
            For s = 1 To PQListe.Count_PROJEKT_LQ
                ' Once the excess is used up, the remaining quarters are neither changed nor
                ' written.
                If mLng2 > 0 Then
                    rPQ = PQListe.Get_PROJEKT_LQ(s)
                    With rPQ
                        If .PQplanEH >= mLng2 Then
                            .PQplanEH = .PQplanEH - mLng2
                            mLng2 = 0
                        Else
                            mLng2 = mLng2 - .PQplanEH
                            .PQplanEH = 0
                        End If
                    End With
                    '----------------------------------------------------------------------
                    rPQ.Update_PROJEKT_LQ(rPQ)
                End If
            Next

        End If
        ' True is returned even when messages were collected and nPruef was off.
        Liquidität_Berechnen = True

    End Function
    '-------------------------------------------------
    Private Function GetQuartal(ByVal nDate As DateTime, ByVal nCode As String, ByVal nLand As String) As Date
        Dim mStr As String
        Dim mLng As Long
        Dim mDat As DateTime

        ' One-letter codes are payment-term keys that are looked up per country in the
        ' ZAHLUNGSTERMIN table to get a milestone code; longer codes are used as milestone codes
        ' directly.
        If Len(nCode) < 2 Then
            mStr = A_BO.LadeCodebezeichnung_2("ZAHLUNGSTERMIN", nCode, nLand)
        Else
            mStr = nCode
        End If

        ' A code that matches no Case leaves mDat at its default value, which the lower bound then
        ' raises to nDate, so an unknown code lands in the start quarter.
        Select Case mStr
            'quartal BAUBEGINN
            Case "BE", "BB"
                ' Month to quarter start: in month 8, Int(7/3)+1 gives quarter 3, which starts in
                ' month 7 of the same year; every milestone case uses the same formula.
                mLng = Int((rPJ.PQbaubeginn.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQbaubeginn.Year, (mLng - 1) * 3 + 1, 1)
            ' Quartal ROHBAU
            Case "RD"
                mLng = Int((rPJ.PQrohbau.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQrohbau.Year, (mLng - 1) * 3 + 1, 1)
            'Quartal DACH
            Case "DA"
                mLng = Int((rPJ.PQdach.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQdach.Year, (mLng - 1) * 3 + 1, 1)
            'Quartal HAUSTECHNIK
            Case "RI"
                mLng = Int((rPJ.PQinstall.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQinstall.Year, (mLng - 1) * 3 + 1, 1)
            'quartal FENSTER
            Case "FF"
                mLng = Int((rPJ.PQfenster.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQfenster.Year, (mLng - 1) * 3 + 1, 1)
            'quartal FLIESEN
            Case "EF"
                mLng = Int((rPJ.PQfliesen.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQfliesen.Year, (mLng - 1) * 3 + 1, 1)
            Case "BF"
                mLng = Int((rPJ.PQbezug.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQbezug.Year, (mLng - 1) * 3 + 1, 1)
            Case "GF"
                mLng = Int((rPJ.PQfertigdat.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQfertigdat.Year, (mLng - 1) * 3 + 1, 1)
            ' HR uses the completion date, like GF.
            Case "HR"   'Hausrecht Mieterverkauf
                mLng = Int((rPJ.PQfertigdat.Month - 1) / 3) + 1
                mDat = New Date(rPJ.PQfertigdat.Year, (mLng - 1) * 3 + 1, 1)
        End Select
        'kleiner als Startquartal
        If mDat < nDate Then mDat = nDate
        'letzes Quartal falls über der Maximalen Laufzeit
        If mDat > DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid) Then
            mDat = DateAdd(DateInterval.Quarter, rPJ.PJlq - 1, rPJ.PJliquid)
        End If
        ' The result lies between nDate and the last quarter of the term, because the cap is
        ' applied after the lower bound.
        Return mDat
    End Function
    ''' <summary>
    ''' Returns the first day of the quarter that contains nDate, for example the first of April for
    ''' any day in May.
    ''' </summary>
    Private Function SetQuartal(ByVal nDate As Date) As Date
        Dim mDatum As Date
        Dim mLng As Long
        Dim mErgebnis As Date
        Try
            mLng = Int((nDate.Month - 1) / 3) + 1
            ' If building the date fails, the threshold date is returned; callers compare against
            ' that same threshold.
            mErgebnis = New Date(nDate.Year, (mLng - 1) * 3 + 1, 1)
        Catch ex As System.Exception
            mErgebnis = #1/1/1900#
        End Try
        Return mErgebnis
    End Function
    'Datum Start AUF Ende Quartal Setzen
    Private Function LastDayQuartal(ByVal nDatum As Date) As Date
        Dim mDat As Date
        Dim mQuartal As Integer
        'Startquartal bestimmen
        mQuartal = (nDatum.Month - 1) \ 3 + 1
        ' Quarters 1 to 3 take the first day of the following quarter minus one day: month 5 gives
        ' quarter 2, then month 7, and so the last day of June. Quarter 4 uses the first day of
        ' the next year.
        If mQuartal < 4 Then
            mDat = New Date(nDatum.Year, mQuartal * 3 + 1, 1)
        Else
            mDat = New Date(nDatum.Year + 1, 1, 1)
        End If
        'Letzten Tag des Quartals holen
        mDat = mDat.AddDays(-1)
        Return mDat
    End Function
    '--------------------------------------------------------------
    'Update PQ Datensatz  PLAN EINNAHME austgehend vom Ereignis
    '--------------------------------------------------------------
    Private Sub UpdatePQPlaneinn(ByVal nProjektnr As Long, ByVal nQuartal As Date, ByVal nWert As Double)
        ' Unlike UpdatePQIsteinn, there is no fallback, so a plan amount for a quarter without a
        ' record is not booked anywhere.
        Dim rPQ2 As New PROJEKT_LQ
        rPQ2 = rPQ2.Read_PROJEKT_LQ(nProjektnr, nQuartal)
        If Not rPQ2 Is Nothing Then
            rPQ2.PQplaneinn = rPQ2.PQplaneinn + nWert
            rPQ2.Update_PROJEKT_LQ(rPQ2)
        End If
    End Sub
    '--------------------------------------------------------------
    'Update PQ Datensatz  IST Einnahme austgehend vom Ereignis
    '--------------------------------------------------------------
    Private Sub UpdatePQIsteinn(ByVal nProjektnr As Long, ByVal nQuartal As Date, ByVal nWert As Double)
        ' Adds actual income to the quarter's record, or to the record read with key 1 if the
        ' quarter has none; if neither exists, nothing is written.
        Dim rPQ2 As New PROJEKT_LQ
        rPQ2 = rPQ2.Read_PROJEKT_LQ(nProjektnr, nQuartal)
        If Not rPQ2 Is Nothing Then
            rPQ2.PQisteinn = rPQ2.PQisteinn + nWert
            rPQ2.Update_PROJEKT_LQ(rPQ2)
        Else
            rPQ2 = New PROJEKT_LQ
            rPQ2 = rPQ2.Read_PROJEKT_LQ(nProjektnr, 1)
            If Not rPQ2 Is Nothing Then
                rPQ2.PQisteinn = rPQ2.PQisteinn + nWert
                rPQ2.Update_PROJEKT_LQ(rPQ2)
            End If
        End If
    End Sub

End Class
