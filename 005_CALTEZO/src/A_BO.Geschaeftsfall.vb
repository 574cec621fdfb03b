' Deletes outgoing invoices and business cases together with their dependent rows, and copies
' business cases with their stored files. Ausgangsrechnung_löschen removes or cancels an invoice
' and rolls back whichever number counter issued its number, if that number was the last one
' drawn. It also reverses transferred own-funds amounts on the contract, unlinks contract and
' scale positions, and marks the linked business case as cancelled. Geschäftsfall_löschen clears
' store files, follow-ups and defect fields before deleting the case tables.
' Geschäftsfall_kopieren copies child rows and files under a new number, using
' Geschäftsfall_Dokument_kopieren per file, and on any failure calls Geschäftsfall_löschen to undo
' the partial copy. The globals gSQLwhere and gSQLlimit carry filter text into several list loads.
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen


Partial Public Class A_BO

#Region "Löschroutinen"

    ''' <summary>
    ''' Declared without a return type, so it returns Object, and every path ends with Nothing.
    ''' </summary>
    Public Shared Function Ausgangsrechnung_löschen(ByVal nRechnungsnr As Long)
        ' Becomes True only when this invoice holds the latest global AR number; it decides
        ' between physically deleting the header and keeping it with status "4".
        Dim nARok As Boolean
        Dim nErechnungsnr As String
        Dim mR As New AR
        Dim aVTRposListe As New KVERTRAG_POSListe
        Dim aVTRpos As New KVERTRAG_POS
        Dim aSWPListe As New KVERTRAG_SWPListe
        Dim aSWP As New KVERTRAG_SWP
        Dim codex As New CODE_POS
        Dim aBEposListe As AR_POSListe
        Dim iBEpos As Long
        ' Sum of ARPbruttoEM over the invoice positions; it stays 0 unless ARKkzEM is "1" or "3".
        Dim lBEpos As Decimal

        ' If no such invoice exists, nothing is changed and all cleanup below is skipped.
        mR = mR.Read_AR(nRechnungsnr)
        If mR Is Nothing Then Exit Function
        Trace.WriteLine("mR.ARKrekreis = " & mR.ARKrekreis)
        Trace.WriteLine("PARVK1.x1     = " & Programmoptionen.PARVK1.x1)

        codex = codex.Read_CODE_POS("NUMBERS", "AR")
        If codex IsNot Nothing Then
            Trace.WriteLine("AR :" & codex.CTPnum1 & " = " & nRechnungsnr)
            ' Example: counter 1045 and invoice 1045 set the counter to 1044, so the number is
            ' issued again. Invoice 1044 against counter 1045 leaves the counter alone, and the
            ' invoice is kept with status "4".
            If codex.CTPnum1 = nRechnungsnr Then
                codex.CTPnum1 = codex.CTPnum1 - 1
                codex.Update_CODE_POS(codex)
                nARok = True
            Else
            End If
        Else
        End If

        '-----------------------------------------------------------------------------
        ' AR-Nummer aus der EXTRA-Tabelle auch löschen
        '-----------------------------------------------------------------------------
        If nARok Then
            ' Only the header row goes here; positions, texts, payments and document links are
            ' removed later through Delete_ALL.
            mR.Delete_AR(mR)
        Else
            mR.ARKstatus = "4"
            ' A failed status update stops here, before counters, contract links or dependent rows
            ' are touched.
            If mR.Update_AR(mR) = False Then
                Exit Function
            End If
        End If

        '------------------------------------------------------------------
        'RECHNUNGSKREIS
        '------------------------------------------------------------------

        If (gCustOpt05 <> "J") Or (gCustOpt05 = "J" And mR.ARKsteuertyp = "2" And mR.ARKrechart <> "A") Or (gCustOpt05 = "J" And mR.ARKrechart = "X") Then

            ' Reached when customer option 05 is not "J", or, with it set, for tax type "2"
            ' invoices that are not type "A", or for type "X" invoices. Any exception during the
            ' counter rollback is caught and ignored, so the dependent-data cleanup still runs.
            Try
                ' ARKrekreis "0" means no invoice range; the project counter or the yearly "R"
                ' counter is used instead.
                If mR.ARKrekreis <> "0" Then 'RENRKREIS

                    codex = New CODE_POS
                    ' This read supplies CTPtxt1, the range prefix whose length locates the
                    ' sequence digits in modes "2" and "5".
                    codex = codex.Read_CODE_POS("RENRKREIS", mR.ARKrekreis)

                    ' PARVK1.x1 selects where the running number sits inside ARKbelegnummer; the
                    ' extracted text is compared with the counter further down.
                    Select Case Programmoptionen.PARVK1.x1
                        '-------------------------------------------------
                        ' Kreis SYSTEM
                        '-------------------------------------------------
                        Case "1", "4"
                            ' Example: belegnummer "RE240123" gives "0123", which equals counter
                            ' 123 after the numeric conversion in the check below.
                            nErechnungsnr = Right(Trim(mR.ARKbelegnummer), 4)
                        '-------------------------------------------------
                        ' Kreis SYSTEM mit Trennzeichen
                        '-------------------------------------------------
                        Case "3"
                            ' Takes only three trailing digits; "123" still equals counter 123
                            ' numerically.
                            nErechnungsnr = Right(Trim(mR.ARKbelegnummer), 3)
                        ' Skips the range prefix and takes four characters: prefix "AB" and
                        ' belegnummer "AB0123/24" give "0123". A belegnummer shorter than prefix
                        ' plus four throws, and the Catch ends the rollback.
                        Case "2", "5"
                            '-------------------------------------------------
                            ' Kreis SYSTEM mit Trennzeichen
                            '-------------------------------------------------
                            nErechnungsnr = mR.ARKbelegnummer.Substring(Len(Trim(codex.CTPtxt1)), 4)
                        '-------------------------------------------------
                        ' Lauter '9999999
                        '-------------------------------------------------
                        Case Else
                            ' Any other mode stores "9999999", so the counter is decremented only
                            ' if it holds exactly that value.
                            nErechnungsnr = 9999999
                    End Select


                    ' The counter is the one GetARBelegnummer drew from: for a one-character range the
                    ' range plus the invoice year's last two digits, e.g. "3" and 2024 give "324", for
                    ' longer range codes their base row.
                    codex = codex.Read_CODE_POS("RENRKREIS", mR.ARKrekreis & If(Len(mR.ARKrekreis) = 1, mR.ARKdatum.Year.ToString.Substring(2, 2), ""))
                    If codex IsNot Nothing Then
                        Trace.WriteLine("RKR:" & codex.CTPnum1 & " = " & nErechnungsnr)
                        ' The comparison is numeric, so leading zeros in the extracted text do not
                        ' matter.
                        If CType(codex.CTPnum1, Double) = nErechnungsnr Then
                            codex.CTPnum1 = codex.CTPnum1 - 1
                            codex.Update_CODE_POS(codex)
                        Else
                        End If
                    Else
                    End If


                Else    'Rechnungskreis NICHT gesetzt

                    ' Without a range, modes "6" and "7" with a project number use the project's
                    ' PJletztrenr as the counter.
                    If mR.ARKprojektnr <> 0 And (Programmoptionen.PARVK1.x1 = "6" Or Programmoptionen.PARVK1.x1 = "7") Then
                        Dim mPJ As PROJEKT
                        Select Case Programmoptionen.PARVK1.x1
                            '-------------------------------------------------
                            ' Kreis Projekt
                            '-------------------------------------------------
                            Case "6"
                                nErechnungsnr = Right(Trim(mR.ARKbelegnummer), 4)
                            '-------------------------------------------------
                            ' Kreis Projekt mit Trennzeichen
                            '-------------------------------------------------
                            Case "7"
                                ' Mode "7" skips a prefix whose length comes from PARVK1.x4, then
                                ' takes four characters.
                                nErechnungsnr = mR.ARKbelegnummer.Substring(Len(Trim(Programmoptionen.PARVK1.x4)), 4)
                        End Select

                        mPJ = New PROJEKT
                        ' If the project cannot be read, the access below throws and the Catch
                        ' ends the rollback; the deletion itself continues.
                        mPJ = mPJ.Read_PROJEKT(mR.ARKprojektnr)

                        Trace.WriteLine("PJ :" & mPJ.PJletztrenr & " = " & nErechnungsnr)
                        If mPJ.PJletztrenr = nErechnungsnr Then
                            mPJ.PJletztrenr = mPJ.PJletztrenr - 1
                            mPJ.Update_PROJEKT_lfdnr(mPJ)
                        End If
                    Else
                        Select Case Programmoptionen.PARVK1.x1
                            '-------------------------------------------------
                            ' Kreis SYSTEM
                            '-------------------------------------------------
                            Case "1", "4"
                                nErechnungsnr = Right(Trim(mR.ARKbelegnummer), 4)
                            '-------------------------------------------------
                            ' Kreis SYSTEM mit Trennzeichen
                            '-------------------------------------------------
                            Case "3"
                                ' Pads three digits to four because this branch compares text, not
                                ' numbers: "123" becomes "0123".
                                nErechnungsnr = "0" & Right(Trim(mR.ARKbelegnummer), 3)
                            Case "2", "5"
                                '-------------------------------------------------
                                ' Kreis SYSTEM mit Trennzeichen
                                '-------------------------------------------------
                                nErechnungsnr = mR.ARKbelegnummer.Substring(Len(Trim(Programmoptionen.PARVK1.x4)), 4)
                            '-------------------------------------------------
                            ' Lauter '9999999
                            '-------------------------------------------------
                            Case Else
                                nErechnungsnr = 9999999
                        End Select

                        ' The yearly counter key is "R" plus the invoice year's last two digits,
                        ' e.g. 2024 gives "R24".
                        codex = codex.Read_CODE_POS("NUMBERS", "R" & mR.ARKdatum.Year.ToString.Substring(2, 2))
                        If codex IsNot Nothing Then
                            Trace.WriteLine("CTP:" & Right(codex.CTPnum1.ToString, 4) & " = " & nErechnungsnr)
                            ' Only the last four characters of the zero-padded counter count:
                            ' 10123 gives "0123", 45 gives "0045". The text "9999999" can never
                            ' equal four characters, so other modes leave this counter untouched.
                            If Right(codex.CTPnum1.ToString("0000"), 4) = nErechnungsnr Then
                                codex.CTPnum1 = codex.CTPnum1 - 1
                                codex.Update_CODE_POS(codex)
                            End If
                        End If

                    End If

                End If
            Catch ex As Exception

            End Try

        End If

        '------------------------------------------------------------------
        'EIGENMITTEL
        '----------------------------------------------------------------
        ' positionen laden und übertragbare eigenmittel aufsummieren
        '----------------------------------------------------------------
        If mR.ARKkzEM = "1" Or mR.ARKkzEM = "3" Then
            ' Positions are summed here, before Delete_ALL removes the AR_POS rows further down;
            ' reversing that order would leave the sum at 0.
            aBEposListe = New AR_POSListe
            aBEposListe.Load_AR_POS_Liste("", "WHERE ARParechnungsnr = " & mR.ARKarechnungsnr)
            For iBEpos = 1 To aBEposListe.Count_AR_POS
                lBEpos += aBEposListe.Get_AR_POS(iBEpos).ARPbruttoEM
            Next

            ' jetzt noch für die eigenmittel übertrag
            If lBEpos > 0 Then
                ' vertrag ermitteln
                Dim mVTR As New KVERTRAG
                ' KVKTHeigenmittelRE is reduced by the sum, only when it is positive; e.g. 1500
                ' with positions of 200 and 300 gives 1000.
                mVTR = mVTR.Read_KVERTRAG(mR.ARKvertragsnr)
                mVTR.KVKTHeigenmittelRE -= lBEpos
                mVTR.Update_KVERTRAG_THfelder(mVTR)
            End If

        End If


        ' Dependent tables are cleared by ARKarechnungsnr, whether the header was deleted or only
        ' set to status "4".
        Delete_ALL("AR_POS", "ARParechnungsnr = " & mR.ARKarechnungsnr)
        Delete_ALL("AR_POSXML", "ARXarechnungsnr = " & mR.ARKarechnungsnr)
        Delete_ALL("AR_TXT", "ARTarechnungsnr = " & mR.ARKarechnungsnr)
        Delete_ALL("ZAHLUNG", "ZLGarechnungsnr = " & mR.ARKarechnungsnr)
        Delete_ALL("DOK_AR", "DARrechnungsnr = " & mR.ARKarechnungsnr)


        ' Contract positions that reference the invoice number are released so they no longer
        ' point to it.
        If mR.ARKvertragsnr <> 0 Then
            ' Positions- und Staffelungsdatendatei lesen und die Verbindung zur
            ' Rechnung löschen.
            '-------------------------------------------------------------------
            gSQLlimit = ""
            gSQLwhere = "WHERE KVPvertragsnr = " & mR.ARKvertragsnr
            aVTRposListe.Load_KVERTRAG_POS_Liste(gSQLlimit, gSQLwhere)     ' Položky zmlouvy
            Dim iVTRpos As Integer
            For iVTRpos = 1 To aVTRposListe.Count_KVERTRAG_POS
                aVTRpos = aVTRposListe.Get_KVERTRAG_POS(iVTRpos)
                ' A position may be linked through KVParechnungsnr, KVPirechnungsnr or both; each
                ' link is cleared separately. Any failed update ends the function before the scale
                ' rows and the contract status are handled.
                If aVTRpos.KVParechnungsnr = nRechnungsnr Then
                    aVTRpos.KVParechnungsnr = 0
                    aVTRpos.KVParechnungspos = 0
                    aVTRpos.KVPangefordert = Nothing
                    If aVTRpos.Update_KVERTRAG_POS(aVTRpos) = False Then Exit Function

                    ' Position 1000, if its text equals the description of "POSITIONSART" code
                    ' "9", is removed entirely after unlinking.
                    If aVTRpos.KVPposnr = 1000 And aVTRpos.KVPtext = LadeCodebezeichnung("POSITIONSART", "9", "A") Then aVTRpos.Delete_KVERTRAG_POS(aVTRpos)

                End If

                If aVTRpos.KVPirechnungsnr = nRechnungsnr Then
                    aVTRpos.KVPirechnungsnr = 0
                    aVTRpos.KVPirechnungspos = 0
                    If aVTRpos.Update_KVERTRAG_POS(aVTRpos) = False Then Exit Function
                End If
            Next

            ' Scale rows are loaded already filtered by the invoice, so every loaded row is
            ' unlinked without a further check.
            gSQLwhere = "WHERE KSPvertragsnr = " & mR.ARKvertragsnr & " AND KSParechnungsnr = " & nRechnungsnr
            aSWPListe.Load_KVERTRAG_SWP_Liste(gSQLlimit, gSQLwhere)
            For iVTRpos = 1 To aSWPListe.Count_KVERTRAG_SWP
                aSWP = aSWPListe.Get_KVERTRAG_SWP(iVTRpos)
                aSWP.KSParechnungsnr = 0
                aSWP.KSParechnungspos = 0
                aSWP.KSPangefordert = Nothing
                If aSWP.Update_KVERTRAG_SWP(aSWP) = False Then Exit Function
            Next
            ' Runs after all unlinks, so the status is recalculated with the positions already
            ' released.
            KVERTRAG_UpdateStatus(mR.ARKvertragsnr)

        End If

        If mR.ARKgfnummer > 0 Then
            Dim m As New GFALL
            m = m.Read_GFALL(mR.ARKgfnummer)
            ' A case that was deleted already is skipped, and the cleanup below still runs.
            If m IsNot Nothing Then
                Try
                    ' Keeps only the text before the first "|", so a second cancellation does not
                    ' stack markers. "Repair| *storniert* AB" becomes "Repair| *storniert* XY",
                    ' using the current user's short code.
                    m.GFbezeichnung = String.Format("{0}| *storniert* {1}", m.GFbezeichnung.Split("|")(0), gUSR.USRkurzz)
                Catch ex As Exception
                    ' Reached when the split throws, e.g. on a Nothing description; the whole text
                    ' is then kept, with a space before "|".
                    m.GFbezeichnung = String.Format("{0} | *storniert* {1}", m.GFbezeichnung, gUSR.USRkurzz)
                End Try
                m.Update_GFALL(m)
            End If
        End If

        '----------------------------------------------------------
        'LÖSCHEN des STORE-Datensatzes
        '----------------------------------------------------------
        If mR.ARKstoreid2 > 0 Then
            ' Removes the store entry referenced by ARKstoreid2.
            syStore_löschen(mR.ARKstoreid2)
        End If


        '----------------------------------------------------------
        'Setzen des Löschvermerk a_z beim zugeordneten Vertrag
        'wenn Vertrag (+ Altvertrag) zugeordnet ist und ARKrechart = A und ARKazok = J  dann Löschvermerk a_z=*
        '----------------------------------------------------------
        If mR.ARKvertragsnr <> 0 And mR.ARKrechart <> "A" And mR.ARKazok = "J" Then
            Dim rVTRG As ARListe
            Dim mVTRG As AR
            rVTRG = New ARListe
            mVTRG = New AR
            rVTRG.Load_AR_Liste("", "WHERE ARKvertragsnr = " & mR.ARKvertragsnr & " AND ARKrechart = 'A' and ARKazok = 'J'")
            For iBEpos = 1 To rVTRG.Count_AR
                mVTRG = rVTRG.Get_AR(iBEpos)
                mVTRG.ARKazok = "*"
                mVTRG.Update_AR_azok(mVTRG)
            Next
        End If

        ' Dauerauftrag /Wiederholungsbuchung Eingangsrechnung löschen
        If mR.ARKernr > 0 Then
            Dim rER As New ER
            ' Read by ARKernr with 0 as the first key; the linked incoming invoice is deleted only
            ' if it is found.
            rER = rER.Read_ER(0, mR.ARKernr)
            If rER IsNot Nothing Then
                rER.Delete_ER(rER)
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes store files and dependent data of a business case, then deletes its rows. xVorlage
    ''' -4 also deletes an appointment item.
    ''' </summary>
    Public Shared Function Geschäftsfall_löschen(xGFnummer As Long, Optional xVorlage As Long = 0)
        Dim aWV As New WIEDERVORLAGEListe
        Dim rMNG As New GFALL_MGListe
        Dim xGFDOK As New DOK_GFListe
        Dim iBEpos As Long, i As Long, s As String

        If xGFnummer > 0 Then
            ' vorher noch die ADOKNr holen um das doks zu löschen
            Dim mGF As New GFALL
            mGF = mGF.Read_GFALL(xGFnummer)
            If mGF IsNot Nothing Then
                ' Cases of type "A" keep their main store entry; other cases with a store id have
                ' it removed.
                If mGF.GFAart <> "A" And mGF.GFAstoreid > 0 Then syStore_löschen(mGF.GFAstoreid)
            End If

            gSQLwhere = "WHERE DGFgfnummer = " & xGFnummer
            xGFDOK.Load_DOK_GF_Liste("", gSQLwhere)
            For i = 1 To xGFDOK.Count_DOK_GF
                Dim mDOK As New DOK_GF
                mDOK = xGFDOK.Get_DOK_GF(i)
                ' Each linked document's stored file is removed before the DOK_GF rows themselves
                ' are deleted further down.
                If mDOK.DGFstoreid > 0 Then syStore_löschen(mDOK.DGFstoreid)
            Next
        End If
        'Löschen der zugeordneten Wiedervorlagen
        If xGFnummer > 0 Then
            gSQLwhere = "WHERE TMNgfnummer = " & xGFnummer
            ' Uses whatever gSQLlimit currently holds.
            Call aWV.Load_WIEDERVORLAGE_Liste(gSQLlimit, gSQLwhere, False)
            For i = 1 To aWV.Count_WIEDERVORLAGE
                Dim mWV As New WIEDERVORLAGE
                mWV = aWV.Get_WIEDERVORLAGE(i)
                mWV.Delete_WIEDERVORLAGE(mWV)
            Next
        End If

        'Löschen der negativen Merkmale
        'Löschen des negativen eine Stufe zurücksetzen
        If xGFnummer > 0 Then

            ' Only marker rows with a non-empty GFMart are loaded. GFMart selects which date and
            ' user fields of the MAENGEL record are cleared, resetting that step; e.g. "4" clears
            ' MNGfd1, MNGfu1 and MNGfr1.
            rMNG.Load_GFALL_MG_Liste("", "WHERE GFMgfnummer = " & xGFnummer & " AND GFMart <> ''")
            For iBEpos = 1 To rMNG.Count_GFALL_MG
                Dim rMAN As New MAENGEL
                rMAN = rMAN.Read_MAENGEL(rMNG.Get_GFALL_MG(iBEpos).GFMmangelid)
                ' Markers whose defect no longer exists are skipped.
                If rMAN Is Nothing Then Continue For
                s = rMNG.Get_GFALL_MG(iBEpos).GFMart
                Select Case s
                    Case "1"                'Mangel WV1 wird hochgesetzt
                        rMAN.MNGfd8 = Nothing
                        rMAN.MNGfu8 = ""
                    Case "2"                'Mangel WV2 wird hochgesetzt
                        rMAN.MNGfd7 = Nothing
                        rMAN.MNGfu7 = ""
                        rMAN.MNGfa7 = ""
                    Case "3"
                        rMAN.MNGfd7 = Nothing
                        rMAN.MNGfu7 = ""
                        rMAN.MNGfa7 = ""
                    Case "4"                      'Lösungsversuch
                        rMAN.MNGfd1 = Nothing
                        rMAN.MNGfu1 = ""
                        rMAN.MNGfr1 = Nothing

                    Case "5"
                        rMAN.MNGfd2 = Nothing
                        rMAN.MNGfu2 = ""
                        rMAN.MNGfr2 = Nothing
                    Case "6"                      'Abhilfemassnahme g3
                        rMAN.MNGfu3 = ""
                        rMAN.MNGfd3 = Nothing
                    Case "A" : rMAN.MNGfu4 = "" : rMAN.MNGfd4 = Nothing   'Ursache
                    Case "B" : rMAN.MNGfu5 = "" : rMAN.MNGfd5 = Nothing   'Verantwortlichkeit
                    Case "C" : rMAN.MNGfu6 = "" : rMAN.MNGfd6 = Nothing   'Nachbesserung
                    ' Unknown GFMart values still lead to an update, with the record unchanged.
                    Case Else
                End Select
                rMAN.Update_MAENGEL_md(rMAN)
            Next

        End If

        'Datei löschen
        Delete_ALL("GFALL", "GFgfnummer = " & xGFnummer)
        'Zuordnung Users löschen
        Delete_ALL("GFALL_VTL", "GFVgfnummer = " & xGFnummer)
        'universelle Merkmale löschen
        Delete_ALL("GFALL_MG", "GFMgfnummer = " & xGFnummer)
        'Verbindung DOKUMENT löschen
        Delete_ALL("DOK_GF", "DGFgfnummer = " & xGFnummer)

        If xVorlage = -4 Then
            DeleteAppointmentItem(xGFnummer)
        End If
        ' The result carries no status; callers cannot see what was deleted.
        Return Nothing

    End Function

#End Region

#Region "Kopierroutinen"
    ' ---------------------------------------------------------------------------------------------
    '   Name: Geschäftsfall_kopieren
    '   Zweck: Kopiert den übergebenen Geschäftsfall
    '   Input: rGF = Der zu kopierende Geschäftsfall
    ' ---------------------------------------------------------------------------------------------
    Public Shared Function Geschäftsfall_kopieren(rGF As GFALL) As Long
        Dim nGFLIST As GFALL_MG
        Dim LIST As GFALL_MGListe
        Dim nGFVTL As GFALL_VTL
        Dim VTLliste As GFALL_VTLListe
        Dim xGFNr As Long
        Dim nGFDoc As DOK_GFListe
        Dim nDoc As DOK_GF
        Dim i As Long

        ' Geschäftsfall auslesen
        rGF = rGF.Read_GFALL(rGF.GFgfnummer)
        ' After the new number is drawn, any exception calls Geschäftsfall_löschen with it, which
        ' deletes the rows already inserted under that number, and 0 is returned. Success returns
        ' the new number.
        Try
            ' Neue GFnummer 
            xGFNr = GetNewRecordID("GF")
            ' ggf. den Storeeintrag kopieren
            If rGF.GFAstoreid > 0 Then
                rGF.GFAstoreid = Geschäftsfall_Dokument_kopieren(rGF.GFgfnummer, xGFNr, rGF.GFAstoreid)
                ' Store id 0 means the copy failed; it aborts and triggers the rollback below.
                If rGF.GFAstoreid = 0 Then Throw New Exception("rollback")
            End If

            'Jetzt noch die DOCS kopieren
            nDoc = New DOK_GF
            nGFDoc = New DOK_GFListe
            ' Each DOK_GF row is re-inserted under the new number. A row with a stored file first
            ' gets its own copied file and store id, so original and copy never share a file.
            nGFDoc.Load_DOK_GF_Liste("", " WHERE DGFgfnummer = " & rGF.GFgfnummer)
            For i = 1 To nGFDoc.Count_DOK_GF
                nDoc = nGFDoc.Get_DOK_GF(i)
                If nDoc.DGFstoreid > 0 Then
                    nDoc.DGFstoreid = Geschäftsfall_Dokument_kopieren(rGF.GFgfnummer, xGFNr, nDoc.DGFstoreid)
                    If nDoc.DGFstoreid = 0 Then Throw New Exception("rollback")
                End If
                nDoc.DGFgfnummer = xGFNr
                nDoc.Insert_DOK_GF(nDoc)
            Next

            'GFVTL kopieren
            nGFVTL = New GFALL_VTL
            VTLliste = New GFALL_VTLListe

            ' Assignment rows are copied as loaded; only the case number changes.
            VTLliste.Load_GFALL_VTL_Liste_kurz("", " WHERE GFVgfnummer = " & rGF.GFgfnummer, True)
            For i = 1 To VTLliste.Count_GFALL_VTL
                nGFVTL = VTLliste.Get_GFALL_VTL(i)
                nGFVTL.GFVgfnummer = xGFNr
                nGFVTL.Insert_GFALL_VTL_nocheck(nGFVTL)
            Next

            nGFLIST = New GFALL_MG
            LIST = New GFALL_MGListe
            ' Markers are copied including their GFMart, so deleting the copy later resets the
            ' same MAENGEL fields.
            LIST.Load_GFALL_MG_Liste("", " WHERE GFMgfnummer = " & rGF.GFgfnummer)
            For i = 1 To LIST.Count_GFALL_MG
                nGFLIST = LIST.Get_GFALL_MG(i)
                nGFLIST.GFMgfnummer = xGFNr
                nGFLIST.Insert_GFALL_MG(nGFLIST)
            Next
            ' The header is inserted last, with status "PGM" and an empty link; its store id
            ' already points to the copied file.
            rGF.GFgfnummer = xGFNr
            rGF.GFstatus = "PGM"
            rGF.GFlink = ""     ' Bei kopierten Geschäftsfällen den Link löschen
            rGF.Insert_GFALL(rGF)
            Return xGFNr
        Catch ex As Exception
            Geschäftsfall_löschen(xGFNr)
            Return 0
        End Try
    End Function

    Public Shared Function Geschäftsfall_Dokument_kopieren(aGFnummer As Long, nGFnummer As Long, aStoreid As Long) As Long
        Dim rSYS As SYSTORE
        Dim xNsT As String
        Dim xSTID As Long
        Try
            rSYS = New SYSTORE
            ' The store id is drawn before the read, so a failure later leaves that id unused.
            xSTID = GetNewRecordID("ST")                        'Neue STORE-id '
            rSYS = rSYS.Read_SYSTORE(aStoreid)
            ' Both 8-digit zero-padded ids in the file name are replaced: store 107 to 215 turns
            ' "00000107" into "00000215", and the old case number's 8-digit form becomes the new
            ' one's. A name containing neither keeps its text.
            xNsT = rSYS.STfilename.Replace(Format(aStoreid, "00000000"), Format(xSTID, "00000000")).Replace(Format(aGFnummer, "00000000"), Format(nGFnummer, "00000000"))
            ' The file is copied before the SYSTORE row is inserted, so a failed copy leaves no
            ' new store row.
            FileCopy(xFilePath(gFilePath & rSYS.STfilename), gFilePath & xNsT)  'Datei kopieren
            rSYS.STstoreid = xSTID
            rSYS.STfilename = xNsT
            rSYS.Insert_SYSTORE(rSYS)
            Return xSTID
        Catch ex As Exception
            ' Shows the exception text in a critical message box before returning 0.
            MsgBox("Fehler beim Kopieren der Datei " & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Datei kopieren")
            Return 0
        End Try
    End Function
#End Region

#Region "Hilfsroutinen"
#End Region

#Region "ACCESS-Routinen"

#End Region

End Class
