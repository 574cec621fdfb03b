''' <summary>
''' One test per job of the library: each runs through CALTEZO's own entry methods on
''' rows it makes, and reads the result back from the database.
''' </summary>
<Collection("DB")>
Public Class JobTests

    ''' <summary>
    ''' Creates an address, finds it again through the duplicate check by surname, first name, a
    ''' letter code and a postcode, builds its formatted address text, then runs the data-protection
    ''' delete and reads back what the row keeps.
    ''' </summary>
    <Fact>
    Public Sub Adresse_anlegen_Dublette_aufbereiten_DSGVO()
        Dim xAD = NeueAdresse("Oberleitner", "Anna")
        ' The duplicate check is expected to return the number of the existing address, so a row
        ' made moments before counts as its own duplicate.
        Assert.Equal(xAD.ADadnr, ADRESSE.Dublette_prüfen("Oberleitner", "Anna", "A", "1010"))
        Dim xText As New Adresse_aufbereitet(xAD.ADadnr, "P")
        ' Only the start of the text is compared: name line, street line, then the postcode
        ' followed by a space, leaving whatever follows the postcode open.
        Assert.StartsWith("Anna Oberleitner" & vbLf & "Hauptstraße 1" & vbLf & "1010 ", xText.aaAnschrift)

        ' The False argument is passed through unchanged; the call must report True for the reads
        ' below to mean anything.
        Assert.True(A_BO.Adresse_löschen(xAD.ADadnr, False))
        ' The row is read fresh, so the checks see what the delete stored rather than the values
        ' still held in the object made earlier.
        Dim xNeu = New ADRESSE().Read_ADRESSE(xAD.ADadnr)
        ' After the delete the row still exists: it carries the "*" mark, has street and mail
        ' blanked and a remark beginning with the deletion text, while ADznf1 keeps the surname.
        Assert.Equal("*", xNeu.ADloek)
        Assert.Equal("", xNeu.ADstrasse)
        Assert.Equal("", xNeu.ADemail)
        Assert.StartsWith("gelöscht wg. DSGVO", xNeu.ADbemerkung)
        Assert.Equal("Oberleitner", xNeu.ADznf1)
    End Sub

    ''' <summary>
    ''' Sets up one trade group "2" with two trades in it, gives each trade 1000 in KA net and 250
    ''' in FB net, and checks the grouped totals.
    ''' </summary>
    <Fact>
    Public Sub Projekt_Baulos_Gewerke_Gruppensummen()
        ' The code row for group "2" is created first, before the trades that refer to it.
        Code("GEWGRUPPE", "2", "Rohbau")
        Dim xPJ = NeuesProjekt("Seeblick")
        Assert.Equal("Seeblick", New PROJEKT().Read_PROJEKT(xPJ.PJprojektnr).PJname)
        Dim xG1 = NeuesGewerk(xPJ, "2", "01")
        Dim xG2 = NeuesGewerk(xPJ, "2", "02")
        For Each xG In {xG1, xG2}
            ' Each trade is re-read from the database before its amounts are set, so the update
            ' writes onto the stored row and not onto the object the helper returned.
            xG = xG.Read_GEWERKE(xG.GEWprojektnr, xG.GEWbaulos, xG.GEWgewgruppe, xG.GEWgewerknr)
            xG.GEWka_netto = 1000
            xG.GEWfb_netto = 250
            Assert.True(xG.Update_GEWERKE(xG))
        Next

        ' With only one group holding both trades, every key of the result carries the same
        ' totals: 2 × 1000 = 2000 for KAn and 2 × 250 = 500 for FBn, whether the key is the group
        ' itself or one of "##1", "##2" and "***".
        Dim xSummen = A_BO.GEW_Summe_Gruppe(xPJ.PJprojektnr, "1", "A")
        For Each xSchluessel In {"2", "##1", "##2", "***"}
            Assert.Equal(2000D, CDec(xSummen(xSchluessel)("KAn")))
            Assert.Equal(500D, CDec(xSummen(xSchluessel)("FBn")))
        Next
    End Sub

    ''' <summary>
    ''' Attaches two addresses to one unit, one with sales status "1" and one with "4", then
    ''' recomputes the unit status from those rows.
    ''' </summary>
    <Fact>
    Public Sub Einheit_Status_und_Summen()
        Dim xPJ = NeuesProjekt()
        NeueEinheit(xPJ, "1", 240000)
        Dim xInteressent = NeueAdresse("Interessent")
        Dim xKaeufer = NeueAdresse("Kaeufer")
        For Each xAdnr In {xInteressent.ADadnr, xKaeufer.ADadnr}
            Dim xTST As New TOP_STATUS
            xTST.TSTprojektnr = xPJ.PJprojektnr
            xTST.TSTeinheitennr = "1"
            xTST.TSTadnr = xAdnr
            ' The buyer gets status "4" and the prospect "1"; these are the two values the counts
            ' below filter on.
            xTST.TSTvkstatus = If(xAdnr = xKaeufer.ADadnr, "4", "1")
            Assert.True(xTST.Insert_TOP_STATUS(xTST))
        Next
        ' After the recompute the unit is expected to show "4", the status of the buyer row, even
        ' though a row with "1" also exists.
        A_BO.TOPS_UpdateVKstatus(xPJ.PJprojektnr, "1")

        Assert.Equal("4", New TOPS().Read_TOPS(xPJ.PJprojektnr, "1").TOPehstatus)
        ' The filter text is handed to Sum_TOPstatus as a SQL condition, and the status is
        ' compared as text: "1" > "0" and "4" > "0" both hold, so the second count is 2 and the
        ' first is 1.
        Assert.Equal(1L, TOP_STATUS.Sum_TOPstatus(xPJ.PJprojektnr, "TSTvkstatus = '1'"))
        Assert.Equal(2L, TOP_STATUS.Sum_TOPstatus(xPJ.PJprojektnr, "TSTvkstatus > '0'"))
    End Sub

    ''' <summary>
    ''' Writes a monthly charge of 880 gross for a rental contract, books a payment of 500 against
    ''' that month, then sets a dunning mark on the charge.
    ''' </summary>
    <Fact>
    Public Sub Mietvertrag_Vorschreibung_Zahlung_Mahnung()
        Dim xPJ = NeuesProjekt()
        NeueEinheit(xPJ, "M1")
        Dim xMV = NeuerMietvertrag(xPJ, NeueAdresse("Mieter"), "M1", 800, Today.AddYears(1))
        Dim xVS As New MVERTRAG_VS
        xVS.MVVvertragsnr = xMV.MVKvertragsnr
        ' The month is keyed by its first day, and the payment below reuses the same date so the
        ' sum query can match the two.
        xVS.MVVmonat = New Date(Today.Year, Today.Month, 1)
        xVS.MVVnetto1 = 800
        xVS.MVVbrutto1 = 880
        xVS.MVVbruttoG = 880
        ' These inserts report success as the string "True", not as a Boolean, hence the text
        ' comparison.
        Assert.Equal("True", xVS.Insert_MVERTRAG_VS(xVS))
        Dim xZA As New MVERTRAG_ZA
        xZA.MVZvertragsnr = xMV.MVKvertragsnr
        xZA.MVZmonat = xVS.MVVmonat
        xZA.MVZposnr = 1
        xZA.MVZdatum = Today
        xZA.MVZbetrag = 500
        Assert.Equal("True", xZA.Insert_MVERTRAG_ZA(xZA))
        ' The payment sum for the contract and month is 500, the single payment, well short of the
        ' 880 charged.
        Assert.Equal(500.0, A_BO.Mvertrag_ZA_Summe(xMV.MVKvertragsnr, xVS.MVVmonat))

        ' The charge is read back before the mark is set, so the narrow update works on the stored
        ' row.
        xVS = xVS.Read_MVERTRAG_VS(xMV.MVKvertragsnr, xVS.MVVmonat)
        xVS.MVVmahnkz = 1
        xVS.Update_MVERTRAG_VS_mahnkz(xVS)
        ' The query filters by contract only; the test makes exactly one charge row, so the one
        ' value it returns is the mark just written.
        Assert.Equal(1L, CLng(Wert("SELECT MVVmahnkz FROM MVERTRAG_VS WHERE MVVvertragsnr = ?", xMV.MVKvertragsnr)))
        Assert.Equal(xPJ.PJprojektnr, New MVERTRAG().Read_MVERTRAG(xMV.MVKvertragsnr).MVKprojektnr)
        Assert.Equal("M1", New MVERTRAG_TOP().Read_MVERTRAG_TOP(xMV.MVKvertragsnr, "M1").MVTeinheitennr)
    End Sub

    ''' <summary>
    ''' Recalculates a purchase contract of 120000, checks the split into two payment positions,
    ''' then adds a bank guarantee and a special request and updates the contract status.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_neu_berechnen_Status_Garantie_Sonderwunsch()
        Dim xKV = NeuerKaufvertrag(120000)
        Assert.True(A_BO.Kaufvertrag_neu_berechnen(xKV.KVKvertragsnr))
        Dim xP1 = New KVERTRAG_POS().Read_KVERTRAG_POS(xKV.KVKvertragsnr, 1)
        Dim xP2 = New KVERTRAG_POS().Read_KVERTRAG_POS(xKV.KVKvertragsnr, 2)
        ' The expected split is 36000 for position 1 and 84000 for position 2, which is 30 % and
        ' 70 % of 120000; the 6000 tax of position 1 matches 20 % contained in 36000 gross (36000
        ' − 30000).
        Assert.Equal(36000D, xP1.KVPbrutto)
        Assert.Equal(84000D, xP2.KVPbrutto)
        Assert.Equal(6000D, xP1.KVPmwst)

        Dim xBG As New KVERTRAG_BG
        xBG.KVBvertragsnr = xKV.KVKvertragsnr
        ' Position numbers for guarantees and special requests come from their own GetPosnr calls
        ' for the contract instead of being set by hand.
        xBG.KVBposnr = A_BO.KVERTRAG_BG_GetPosnr(xKV.KVKvertragsnr)
        xBG.KVBbetrag = 36000
        xBG.KVBdatablauf = Today.AddYears(1)
        Assert.True(xBG.Insert_KVERTRAG_BG(xBG))
        Dim xSW As New KVERTRAG_SWK
        xSW.KSKvertragsnr = xKV.KVKvertragsnr
        xSW.KSKswnr = A_BO.KVERTRAG_SWK_GetPosnr(xKV.KVKvertragsnr)
        xSW.KSKprojektnr = xKV.KVKprojektnr
        xSW.KSKbeschreibung = "Parkett"
        xSW.KSKnetto = 1000
        xSW.KSKbrutto = 1200
        Assert.True(xSW.Insert_KVERTRAG_SWK(xSW))
        ' The status update must run after both inserts, because the assertion below expects it to
        ' have picked up the special request's gross 1200.
        A_BO.KVERTRAG_UpdateStatus(xKV.KVKvertragsnr)

        Assert.Equal(36000D, New KVERTRAG_BG().Read_KVERTRAG_BG(xKV.KVKvertragsnr, xBG.KVBposnr).KVBbetrag)
        Assert.Equal("Parkett", New KVERTRAG_SWK().Read_KVERTRAG_SWK(xKV.KVKvertragsnr, xSW.KSKswnr).KSKbeschreibung)
        ' The status update adds the special request to the contract's extra price.
        Assert.Equal(1200D, CDec(Wert("SELECT KVKbruttoMP FROM KVERTRAG WHERE KVKvertragsnr = ?", xKV.KVKvertragsnr)))
    End Sub

    ''' <summary>
    ''' Adds a 5 % retention, a 2000 net addendum and a guarantee of 500 to a work contract of
    ''' 10000, then runs the forecast.
    ''' </summary>
    <Fact>
    Public Sub Werkvertrag_Nachtrag_Einbehalt_Prognose_Garantie()
        Dim xPJ = NeuesProjekt()
        Dim xWV = NeuerWerkvertrag(xPJ, NeueAdresse("Baufirma"), 10000)
        Dim xEA As New WVERTRAG_EA
        xEA.WVEwvnr = xWV.WVwvnr
        xEA.WVEeanr = A_BO.WVERTRAG_EA_GetPosnr(xWV.WVwvnr)
        xEA.WVEbezeichnung = "Deckungsrücklass"
        xEA.WVEabzugsart = "R"
        xEA.WVEprozent = 5
        xEA.WVEbezugsgroesse = "2"
        xEA.WVEberbassr = "1"
        Assert.True(xEA.Insert_WVERTRAG_EA(xEA))
        Dim xNT As New WVERTRAG_NACHTRAG
        xNT.WVNwvnr = xWV.WVwvnr
        xNT.WVNposnr = A_BO.WVERTRAG_NACHTRAG_GetPosnr(xWV.WVwvnr)
        xNT.WVNnetto = 2000
        xNT.WVNustproz = 20
        xNT.WVNbrutto = 2400
        xNT.WVNtext = "Mehrleistung"
        Assert.True(xNT.Insert_WVERTRAG_NACHTRAG(xNT))
        Dim xBG As New WVERTRAG_BG
        xBG.WVBwvnr = xWV.WVwvnr
        xBG.WVBposnr = A_BO.WVERTRAG_BG_GetPosnr(xWV.WVwvnr)
        xBG.WVBbetrag = 500
        Assert.True(xBG.Insert_WVERTRAG_BG(xBG))

        ' The contract is re-read and the addendum totals are put on that object by hand, since
        ' the forecast works from the object it receives.
        xWV = xWV.Read_WVERTRAG(xWV.WVwvnr)
        xWV.WVnt_netto = 2000
        xWV.WVnt_brutto = 2400
        ' Expected forecast net: 10000 + 2000 = 12000, less 5 % (600), giving 11400, both in the
        ' returned values and in the contract row afterwards, so the forecast is also written
        ' back.
        Dim xWerte = A_BO.Prognose_berechnen(xWV)
        Assert.Equal(11400.0, xWerte(1))
        Assert.Equal(11400D, New WVERTRAG().Read_WVERTRAG(xWV.WVwvnr).WVpr_netto)
        Assert.Equal("Mehrleistung", New WVERTRAG_NACHTRAG().Read_WVERTRAG_NACHTRAG(xWV.WVwvnr, xNT.WVNposnr).WVNtext)
        Assert.Equal(500D, New WVERTRAG_BG().Read_WVERTRAG_BG(xWV.WVwvnr, xBG.WVBposnr).WVBbetrag)
    End Sub

    ''' <summary>
    ''' Walks one incoming invoice of 1200 gross through the receipt book with its barcode, a cost
    ''' split, an archive entry, a currency rate and the merging of two PDFs.
    ''' </summary>
    <Fact>
    Public Sub Eingangsrechnung_Eingangsbuch_Aufteilung_ELO_Kurs_PDF()
        Dim xPJ = NeuesProjekt()
        Dim xWV = NeuerWerkvertrag(xPJ, NeueAdresse("Lieferant"), 5000)
        Dim xER = NeueEingangsrechnung(xWV, 1200)
        Assert.Equal(1200D, New ER().Read_ER(xWV.WVwvnr, xER.ERposnr).ERbrutto)

        ' A location code "W" is created first; the barcode counter for that location then starts
        ' at 1, which the next assertion expects.
        Code("ER_BARCODE", "W", "Wien")
        Dim xERB As New ER_BUCH
        xERB.ERBid = A_BO.GetNewRecordID("ERB")
        xERB.ERBbarcode = A_BO.GetNextBarcode("W")
        Assert.Equal(1L, xERB.ERBbarcode)
        xERB.ERBwvnr = xWV.WVwvnr
        xERB.ERBposnr = xER.ERposnr
        xERB.ERBstandort = "W"
        xERB.ERBdatum = Today
        Assert.True(xERB.Insert_ER_BUCH(xERB))
        ' The receipt book row can be found again by barcode alone, leading back to the invoice
        ' position.
        Assert.Equal(xER.ERposnr, New ER_BUCH().Read_ER_BUCH_Barcode(xERB.ERBbarcode).ERBposnr)

        Dim xVerr As New ER_VERR
        xVerr.ERWid = A_BO.GetNewRecordID("ERW")
        xVerr.ERWwvnr = xWV.WVwvnr
        xVerr.ERWposnr = xER.ERposnr
        xVerr.ERWprojektnr = xPJ.PJprojektnr
        xVerr.ERWbezeichnung = "Anteil Bauherr"
        xVerr.ERWnetto = 400
        xVerr.ERWbrutto = 480
        Assert.True(xVerr.Insert_ER_VERR(xVerr))
        Assert.Equal(480D, CDec(Wert("SELECT ERWbrutto FROM ER_VERR WHERE ERWid = ?", xVerr.ERWid)))

        Dim xELO As New ER_ELO
        ' The archive id is built from position and contract number so that every test run gets
        ' its own id.
        xELO.ELOid = "ELO-" & xER.ERposnr & "-" & xWV.WVwvnr
        xELO.ELOwvnr = xWV.WVwvnr
        xELO.ELOposnr = xER.ERposnr
        xELO.ELOnetto = 1000
        xELO.ELOstatus = "1"
        Assert.True(xELO.Insert_ER_ELO(xELO))
        Assert.Equal(xELO.ELOid, New ER_ELO().Read_ER_ELO_ER(xWV.WVwvnr, xER.ERposnr).ELOid)

        Dim xWCD As New WCODE
        xWCD.WCDwcode = "CHF"
        ' The rate is dated three days back and is still used for today's date; InitWährungsKurse
        ' runs after the insert so the lookups see the new row.
        xWCD.WCDdatum = Today.AddDays(-3)
        xWCD.WCDwkurs = 0.95D
        xWCD.WCDwkurs1 = 1.05D
        Assert.True(xWCD.Insert_WCODE(xWCD))
        Assert.True(A_BO.InitWährungsKurse())
        ' The two directions read different columns: EUR to CHF gives WCDwkurs1 (1.05), CHF to EUR
        ' gives WCDwkurs (0.95).
        Assert.Equal(1.05, A_BO.GetWährungskurs("EUR", "CHF", Today))
        Assert.Equal(0.95, A_BO.GetWährungskurs("CHF", "EUR", Today))

        Dim xPdf1 = EinePdfSeite("Rechnung")
        Dim xPdf2 = EinePdfSeite("Lieferschein")
        ' Two one-page PDFs go in, so the merged file must open with exactly 2 pages.
        Dim xZiel = A_BO.ERdocs2pdf_new(xER, xPdf1, xPdf2)
        Assert.Equal(2, PdfSharp.Pdf.IO.PdfReader.Open(xZiel, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
    End Sub

    ''' <summary>
    ''' Bills 1000 net with two positions of 600 gross each, books a payment of 900, and checks open
    ''' amounts, the document number, a bank statement line and a ledger row.
    ''' </summary>
    <Fact>
    Public Sub Ausgangsrechnung_Zahlung_offen_Belegnummer_Kontoauszug_FIBU()
        Dim xPJ = NeuesProjekt()
        Dim xAD = NeueAdresse("Käuferin")
        Dim xAR = NeueAusgangsrechnung(xPJ, xAD, 1000)
        For Each xPos In {1, 2}
            Dim xARP As New AR_POS
            xARP.ARParechnungsnr = xAR.ARKarechnungsnr
            xARP.ARParechnungspos = xPos
            xARP.ARPnetto = 500
            xARP.ARPbrutto = 600
            Assert.True(xARP.Insert_AR_POS(xARP))
        Next
        Dim xZ As New ZAHLUNG
        xZ.ZLGzahlungsnr = A_BO.GetNewRecordID("ZLG")
        xZ.ZLGarechnungsnr = xAR.ARKarechnungsnr
        xZ.ZLGprojektnr = xPJ.PJprojektnr
        xZ.ZLGadnr = xAD.ADadnr
        xZ.ZLGdatum = Today
        xZ.ZLGbetrag = 900
        Assert.True(xZ.Insert_ZAHLUNG(xZ))
        ' Open amount is 1200 − 900 = 300; on the positions the payment covers 600 of position 1
        ' and the remaining 300 land on position 2.
        A_BO.AR_BetragOffen(xAR.ARKarechnungsnr)
        Assert.Equal(300D, New AR().Read_AR(xAR.ARKarechnungsnr).ARKoffen)
        Assert.Equal(300D, CDec(Wert("SELECT ARPzahlbetrag FROM AR_POS WHERE ARParechnungsnr = ? AND ARParechnungspos = 2", xAR.ARKarechnungsnr)))

        Dim xNr As Long
        ' The number comes back through the ByRef argument xNr; with year "2031" the text is
        ' "RE31" plus the last four digits of the number, and the number lies between 310000 and
        ' 319999.
        Dim xBeleg = A_BO.GetARBelegnummer("1", "RE", xPJ.PJprojektnr, "AR", xNr, "", "2031")
        Assert.Equal("RE31" & Right(Format(xNr, "000000"), 4), xBeleg)
        Assert.Equal(310000L, xNr - xNr Mod 10000)

        ' The statement row is written with plain SQL and the list is loaded with a WHERE text on
        ' that id, so exactly one row is expected.
        Ausfuehren("INSERT INTO KONTOAZ (KTAid, KTAdatum, KTAbetrag, KTAnameDbt, KTAtext, KTAarechnungsnr) VALUES ('KTA-" & xAR.ARKarechnungsnr & "', '" & Today.ToString("yyyy-MM-dd") & "', 900, 'Käuferin', 'Rechnung', " & xAR.ARKarechnungsnr & ")")
        Dim xKTA As New KONTOAZListe
        xKTA.Load_KONTOAZ_Liste("", "WHERE KTAid = 'KTA-" & xAR.ARKarechnungsnr & "'")
        Assert.Equal(1L, xKTA.Count_KONTOAZ)
        Assert.Equal(900D, xKTA.Get_KONTOAZ(1).KTAbetrag)

        Dim xFIBU As New FIBU
        xFIBU.FIBid = A_BO.GetNewRecordID("FIB")
        xFIBU.FIBkzEA = "A"
        xFIBU.FIBprojektnr = xPJ.PJprojektnr
        xFIBU.FIBarechnungsnr = xAR.ARKarechnungsnr
        xFIBU.FIBdatum = Today
        Assert.True(xFIBU.Insert_FIBU(xFIBU))
        Assert.Equal(xAR.ARKarechnungsnr, New FIBU().Read_FIBU(xFIBU).FIBarechnungsnr)
    End Sub

    ''' <summary>
    ''' Makes a ZUGFeRD invoice for an outgoing bill of 1000 net and for an incoming one of 2400,
    ''' and reads the XML embedded in each PDF.
    ''' </summary>
    <Fact>
    Public Sub ERechnung_ZUGFeRD_Ausgang_und_Eingang()
        Dim xPJ = NeuesProjekt()
        Code("LAND", "A", "1")
        Dim xBauherr = NeueAdresse("Bauherr")
        ' The owner's UID and the project's owner are set with plain SQL, because the outgoing
        ' e-invoice takes the owner from the project.
        Ausfuehren("UPDATE ADRESSE SET ADuid = 'ATU12345678' WHERE ADadnr = " & xBauherr.ADadnr)
        Ausfuehren("UPDATE PROJEKT SET PJadbauherr = " & xBauherr.ADadnr & " WHERE PJprojektnr = " & xPJ.PJprojektnr)
        Dim xAR = NeueAusgangsrechnung(xPJ, NeueAdresse("Kunde"), 1000)
        Dim xPdf = EinePdfSeite("Ausgangsrechnung")
        Assert.True(A_BO.AR2zugferd(New AR().Read_AR(xAR.ARKarechnungsnr), xPdf))
        Dim xXml = EingebettetesXml(xPdf)
        ' 1200 is the gross of the 1000 net bill as the helper creates it.
        Assert.Contains("1200", xXml)
        ' The owner's UID is a VAT id (scheme VA), as in ER2zugferd.
        Assert.Contains("schemeID=""VA"">ATU12345678", xXml)

        Dim xWV = NeuerWerkvertrag(xPJ, NeueAdresse("Zulieferer"), 5000)
        Dim xER = NeueEingangsrechnung(xWV, 2400)
        Dim xPdf2 = EinePdfSeite("Eingangsrechnung")
        Assert.True(A_BO.ER2zugferd(New ER().Read_ER(xWV.WVwvnr, xER.ERposnr), xPdf2))
        Assert.Contains("2400", EingebettetesXml(xPdf2))
    End Sub

    ''' <summary>
    ''' Creates a defect for unit "1", marks it archived through the status update and finds it
    ''' through the list load.
    ''' </summary>
    <Fact>
    Public Sub Mangel_anlegen_Status_lesen()
        Dim xPJ = NeuesProjekt()
        Dim xM As New MAENGEL
        xM.MNGid = A_BO.GetNewRecordID("MNG")
        xM.MNGprojektnr = xPJ.PJprojektnr
        xM.MNGeinheitennr = "1"
        xM.MNGkurztext = "Riss im Estrich"
        xM.MNGgemeldet_am = Today
        Assert.True(xM.Insert_MAENGEL(xM))
        ' Re-read before the status update so that only the archived flag differs from the stored
        ' row.
        xM = xM.Read_MAENGEL(xM.MNGid)
        xM.MNGarchiviert = "J"
        Assert.True(xM.Update_MAENGEL_Status(xM))

        Dim xListe As New MAENGELListe
        xListe.Load_MAENGEL_Liste("", "WHERE MNGprojektnr = " & xPJ.PJprojektnr)
        Assert.Equal(1L, xListe.Count_MAENGEL)
        Assert.Equal("Riss im Estrich", xListe.Get_MAENGEL(1).MNGkurztext)
        Assert.Equal("J", New MAENGEL().Read_MAENGEL(xM.MNGid).MNGarchiviert)
    End Sub

    ''' <summary>
    ''' Stores a temporary text file in the document store, links it to a project, then deletes the
    ''' store entry.
    ''' </summary>
    <Fact>
    Public Sub Dokumente_Ablage_laden_verknuepfen_loeschen()
        Dim xPJ = NeuesProjekt()
        Dim xQuelle = Path.Combine(Path.GetTempPath(), "plan-" & xPJ.PJprojektnr & ".txt")
        File.WriteAllText(xQuelle, "Grundriss")
        Dim xStoreid = A_BO.GetNewRecordID("ST")
        Assert.True(A_BO.Datei_laden(xPJ.PJprojektnr, "PJ", xStoreid, "", "Grundriss", xQuelle))
        Dim xST = New SYSTORE().Read_SYSTORE(xStoreid)
        ' The stored copy sits under gFilePath with the file name from the store row, and its
        ' content must equal the source text.
        Assert.Equal("Grundriss", File.ReadAllText(xFilePath(gFilePath & xST.STfilename)))

        Dim xDok As New DOK_PJ
        xDok.DPJprojektnr = xPJ.PJprojektnr
        xDok.DPJstoreid = xStoreid
        Assert.True(xDok.Insert_DOK_PJ(xDok))
        Dim xListe As New DOK_PJListe
        xListe.Load_DOK_PJ_Liste("", "WHERE DPJprojektnr = " & xPJ.PJprojektnr)
        ' _STtitel is not set on the link row; it is expected to come from the linked store
        ' entry's title.
        Assert.Equal("Grundriss", xListe.Get_DOK_PJ(1)._STtitel)

        ' Deleting the store entry removes both its row and its file on disk.
        A_BO.syStore_löschen(xStoreid)
        Assert.Null(New SYSTORE().Read_SYSTORE(xStoreid))
        Assert.False(File.Exists(xFilePath(gFilePath & xST.STfilename)))
    End Sub

    ''' <summary>
    ''' Builds a business case with one recipient and one stored file, copies it and deletes the
    ''' copy.
    ''' </summary>
    <Fact>
    Public Sub Geschäftsfall_anlegen_verknuepfen_kopieren_loeschen()
        Dim xPJ = NeuesProjekt()
        Dim xGF = NeuerGeschäftsfall(xPJ.PJprojektnr, "Übergabe Top 3")
        Dim xAD = NeueAdresse("Empfänger")
        Dim xVTL As New GFALL_VTL
        xVTL.GFVgfnummer = xGF.GFgfnummer
        xVTL.GFVadnr = xAD.ADadnr
        xVTL.GFVsort = xAD.ADsube
        Assert.True(xVTL.Insert_GFALL_VTL(xVTL))
        Dim xST = NeueDatei(xGF.GFgfnummer, "Protokoll")
        xGF = xGF.Read_GFALL(xGF.GFgfnummer)
        xGF.GFAstoreid = xST.STstoreid
        Assert.True(xGF.Update_GFALL_GFAstoreid(xGF))

        ' The copy returns its new number, above 0; it keeps the title, gets status "PGM", its own
        ' store entry with a copy of the file, and its own recipient row.
        Dim xKopie = A_BO.Geschäftsfall_kopieren(xGF)
        Assert.True(xKopie > 0)
        Dim xGFk = New GFALL().Read_GFALL(xKopie)
        Assert.Equal("Übergabe Top 3", xGFk.GFbezeichnung)
        Assert.Equal("PGM", xGFk.GFstatus)
        Assert.NotEqual(xST.STstoreid, xGFk.GFAstoreid)
        Assert.Equal("Protokoll", File.ReadAllText(xFilePath(gFilePath & New SYSTORE().Read_SYSTORE(xGFk.GFAstoreid).STfilename)))
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM GFALL_VTL WHERE GFVgfnummer = ?", xKopie)))

        ' Deleting the copy also removes its recipient rows, so the count drops back to 0.
        A_BO.Geschäftsfall_löschen(xKopie)
        Assert.Null(New GFALL().Read_GFALL(xKopie))
        Assert.Equal(0L, CLng(Wert("SELECT COUNT(*) FROM GFALL_VTL WHERE GFVgfnummer = ?", xKopie)))
    End Sub

    ''' <summary>
    ''' Creates a follow-up for the current Windows user seven days ahead, marks it done, lists it
    ''' and deletes it.
    ''' </summary>
    <Fact>
    Public Sub Wiedervorlage_anlegen_aendern_loeschen()
        Dim xWV As New WIEDERVORLAGE
        xWV.TMNid = A_BO.GetNewRecordID("TMN")
        xWV.TMNbenutzer = gWinUser
        xWV.TMNdatum = Today.AddDays(7)
        xWV.TMNsubject = "Rückruf Bank"
        Assert.True(xWV.Insert_WIEDERVORLAGE(xWV))
        xWV = xWV.Read_WIEDERVORLAGE(xWV.TMNid)
        xWV.TMNerledigt = 1
        Assert.True(xWV.Update_WIEDERVORLAGE(xWV))
        ' The done flag set to 1 is stored as -1, the value a Boolean True takes when converted in
        ' VB, so SQL that compares the column with 1 would not match it.
        Assert.Equal(-1L, CLng(Wert("SELECT TMNerledigt FROM WIEDERVORLAGE WHERE TMNid = ?", xWV.TMNid)))
        Dim xListe As New WIEDERVORLAGEListe
        xListe.Load_WIEDERVORLAGE_Liste("", "WHERE TMNid = " & xWV.TMNid)
        Assert.Equal("Rückruf Bank", xListe.Get_WIEDERVORLAGE(1).TMNsubject)
        Assert.True(xWV.Delete_WIEDERVORLAGE(xWV))
        Assert.Null(Wert("SELECT TMNid FROM WIEDERVORLAGE WHERE TMNid = ?", xWV.TMNid))
    End Sub

    ''' <summary>
    ''' Creates a user and checks the password replies, an area right, a group, and the login that
    ''' loads the current user.
    ''' </summary>
    <Fact>
    Public Sub Benutzer_Gruppe_Rechte_Anmeldung()
        Dim xName = "U" & A_BO.GetNewRecordID("USR")
        NeuerBenutzer(xName, "geheim")
        ' The reply is text: "0" for a correct password, "2" for a wrong one, "1" for a user name
        ' that does not exist.
        Assert.Equal("0", A_BO.ChkPassword(xName, "geheim"))
        Assert.Equal("2", A_BO.ChkPassword(xName, "falsch"))
        Assert.Equal("1", A_BO.ChkPassword(xName & "x", "geheim"))

        Dim xBER As New BENUTZER_BER
        xBER.USBbenutzer = xName
        xBER.USBbereich = 1
        Assert.True(xBER.Insert_BENUTZER_BER(xBER))
        Dim xGRP As New GRUPPE
        xGRP.GRPhgruppe = "H" & xName
        xGRP.GRPgruppe = "G1"
        xGRP.GRPbezeichnung = "Newsletter"
        Assert.True(xGRP.Insert_GRUPPE(xGRP))
        Assert.Equal("Newsletter", New GRUPPE().Read_GRUPPE("H" & xName, 0, "G1").GRPbezeichnung)

        ' gWinUser is global state shared by every test; it is set only inside the Try and always
        ' restored in Finally.
        Dim xAlt = gWinUser
        Try
            gWinUser = xName
            Assert.True(A_BO.InitAppUser())
            Assert.Equal(xName, A_BO.gUSR.USRbenutzer)
            ' The one area row inserted above is the only one loaded for this user.
            Assert.Equal(1, gBereichListe.Rows.Count)
        Finally
            gWinUser = xAlt
        End Try
    End Sub

    ''' <summary>
    ''' Checks that the logged-in user's own stale copy cannot overwrite a newer change made through
    ''' another read of the same row.
    ''' </summary>
    <Fact>
    Public Sub Benutzer_eigener_veralteter_Stand_ueberschreibt_keine_Aenderung()
        Dim xName = "U" & A_BO.GetNewRecordID("USR")
        NeuerBenutzer(xName, "geheim")
        Dim xAlt = gWinUser
        Try
            gWinUser = xName
            Assert.True(A_BO.InitAppUser())
            ' The pause of just over a second keeps the second write apart in time from the login
            ' read, which the stale-write check needs to tell them apart.
            Threading.Thread.Sleep(1100)
            Dim xAdmin = New BENUTZER().Read_BENUTZER(xName, True)
            xAdmin.USRname = "Neu"
            Assert.True(xAdmin.Update_BENUTZER(xAdmin))
            A_BO.gUSR.USRname = "Alt"
            ' The copy held since login is older than the stored row, so its update returns False
            ' and the name stays "Neu".
            Assert.False(A_BO.gUSR.Update_BENUTZER(A_BO.gUSR))
            Assert.Equal("Neu", Wert("SELECT USRname FROM BENUTZER WHERE USRbenutzer = ?", xName))
        Finally
            gWinUser = xAlt
        End Try
    End Sub

    ''' <summary>
    ''' A user whose mail column is NULL gets an empty string back rather than Nothing.
    ''' </summary>
    <Fact>
    Public Sub Benutzer_ohne_Mailadresse_liefert_leere_Adresse()
        Dim xName = "U" & A_BO.GetNewRecordID("USR")
        NeuerBenutzer(xName, "geheim")
        Ausfuehren("UPDATE BENUTZER SET USRemail = NULL WHERE USRbenutzer = '" & xName & "'")
        Assert.Equal("", BENUTZER.GetF_USRemail(xName))
    End Sub

    ''' <summary>
    ''' Covers code texts and numbers, head rows of the code table, the running number counter and a
    ''' program parameter.
    ''' </summary>
    <Fact>
    Public Sub Codes_Parameter_Nummern()
        Code("TESTCODE", "7", "Sieben", "Zwei", "Drei", "Vier", 7.5D)
        Assert.Equal("Sieben", A_BO.LadeCodebezeichnung("TESTCODE", "7"))
        Assert.Equal("Zwei", A_BO.LadeCodebezeichnung_2("TESTCODE", "7"))
        Assert.Equal("Vier", A_BO.LadeCodebezeichnung_4("TESTCODE", "7"))
        Assert.Equal(7.5D, A_BO.LadeCodeNum1("TESTCODE", "7"))
        ' After the table is reloaded the third text is still found, so the reload keeps the row
        ' made above.
        Assert.True(A_BO.InitCodetabelle(""))
        Assert.Equal("Drei", A_BO.LadeCodebezeichnung_3("TESTCODE", "7"))
        ' The head rows of the code tables, one of them with empty numbers and dates.
        Ausfuehren("INSERT INTO CODE (CTKcodename, CTKsort, CTKtxt1, CTKnum1, CTKdat1) VALUES ('TESTCODE', 1, 'Testcodes', 2.5, '2030-01-31')")
        Ausfuehren("INSERT INTO CODE (CTKcodename, CTKtxt1) VALUES ('TESTLEER', 'Ohne Zahlen')")
        Dim xCodes As New CODEListe
        ' The LIKE pattern takes both test head rows, and ORDER BY CTKsort puts the one with sort
        ' 1 first; the one with no sort, numbers or date loads too.
        xCodes.Load_CODE_Liste("", "WHERE CTKcodename LIKE 'TEST%' ORDER BY CTKsort")
        Assert.Equal(2L, xCodes.Count_CODE)
        Assert.Equal(2.5D, xCodes.Get_CODE(1).CTKnum1)
        Assert.Equal("Ohne Zahlen", xCodes.Get_CODE(2).CTKtxt1)

        ' Each call hands out the next number, and the counter row under NUMBERS holds the last
        ' number issued.
        Dim xErste = A_BO.GetNewRecordID("TESTNR")
        Assert.Equal(xErste + 1, A_BO.GetNewRecordID("TESTNR"))
        Assert.Equal(xErste + 1, CLng(CDec(Wert("SELECT CTPnum1 FROM CODE_POS WHERE CTPcodename = 'NUMBERS' AND CTPindex = 'TESTNR'"))))

        ' A parameter written to column CTPtxt6 of "KM1" shows up as x6 of the PARKM1 option.
        Parameterwert("KM1", "CTPtxt6", "2")
        Assert.Equal("2", Programmoptionen.PARKM1.x6)
    End Sub

    ''' <summary>
    ''' Fills the report table with one row and empties it again.
    ''' </summary>
    <Fact>
    Public Sub Berichtstabelle_fuellen_leeren()
        Dim xZ As New ZREPORT10
        xZ.Benutzer = gWinUser
        xZ.Projektnr = 4711
        xZ.Bezeichnung = "Bericht"
        xZ.Datum = Today
        xZ.Faellig = Today
        Assert.True(xZ.Insert_ZREPORT10(xZ))
        ' Projektnr is compared with the text '4711', not with a number.
        Assert.Equal("Bericht", Wert("SELECT Bezeichnung FROM ZREPORT10 WHERE Projektnr = '4711'"))
        ' The delete takes no key and clears the whole table, so the count afterwards is 0.
        Assert.True(xZ.Delete_ZREPORT10())
        Assert.Equal(0L, CLng(Wert("SELECT COUNT(*) FROM ZREPORT10")))
    End Sub

    ''' <summary>
    ''' Writes a program log entry, a newsletter log row, mail folder and mail log rows, an error
    ''' text and the database version.
    ''' </summary>
    <Fact>
    Public Sub Protokolle_Fehlertexte_Version()
        A_BO.PelvetorLog("Testlauf gestartet", "TEST")
        Assert.Equal("Testlauf gestartet", Wert("SELECT LOGentry FROM PGMLOG WHERE LOGfunction = 'TEST'"))
        Dim xAD = NeueAdresse("Leserin")
        A_BO.Newsletter_Log("NL1", xAD.ADadnr, "+")
        Assert.Equal("+", Wert("SELECT NLTaction FROM NLTlog WHERE NLTadnr = ?", xAD.ADadnr))
        Dim xFLR As New BENUTZER_FLR
        xFLR.USFbenutzer = gWinUser
        xFLR.USFfolder = "Posteingang\Projekt 1"
        xFLR.USFprojektnr = 1
        Assert.True(xFLR.Insert_BENUTZER_FLR(xFLR))
        Dim xEML As New EMLlog
        xEML.EMLid = "<" & xAD.ADadnr & "@example.org>"
        xEML.EMLprojektnr = 1
        xEML.EMLfolder = xFLR.USFfolder
        Assert.True(xEML.Insert_EMLlog(xEML))
        Assert.Equal(1L, New EMLlog().Read_EMLlog(xEML.EMLid).EMLprojektnr)
        ' A mail logged in a folder nobody owns (no BENUTZER_FLR row).
        xEML.EMLid = "<" & xAD.ADadnr & ".2@example.org>"
        xEML.EMLfolder = "Posteingang\Ohne Besitzer"
        Assert.True(xEML.Insert_EMLlog(xEML))
        Assert.Equal(xEML.EMLfolder, New EMLlog().Read_EMLlog(xEML.EMLid).EMLfolder)
        Dim xERR As New FEHLER
        ' The id stays between 9000 and 9999; for address 12345 it is 9000 + 345 = 9345.
        xERR.ERRid = 9000 + xAD.ADadnr Mod 1000
        xERR.ERRtext = "Projekt fehlt"
        Assert.True(xERR.Insert_FEHLER(xERR))
        Assert.Equal("Projekt fehlt", A_BO.GetErrId(CInt(xERR.ERRid)))
        ' The old version row is removed first so the insert leaves exactly one, and the new
        ' version is then read from UPDfield1.
        Ausfuehren("DELETE FROM PGMUPDATE WHERE UPDart = 'V' AND UPDfile = 'VERSION'")
        Ausfuehren("INSERT INTO PGMUPDATE (UPDart, UPDfile, UPDcode, UPDversion) VALUES ('V', 'VERSION', 'V', '1.0')")
        Assert.True(New PGMUPDATE().Update_PGMUPDATE_Version_DB("2.5"))
        Assert.Equal("2.5", New PGMUPDATE().Read_PGMUPDATE_Version(gCnn).UPDfield1)
    End Sub

    ''' <summary>
    ''' Fills the web entry for a unit of 300000, sets its portal list and logs one publish action.
    ''' </summary>
    <Fact>
    Public Sub Webportal_Einheit_veroeffentlichen()
        Dim xPJ = NeuesProjekt()
        Dim xTOP = NeueEinheit(xPJ, "W1", 300000)
        Call New WWW().Init_WWW(xTOP.Read_TOPS(xPJ.PJprojektnr, "W1"), "W1")
        Dim xW = New WWW().Read_WWW("T", xPJ.PJprojektnr, "W1")
        ' The generated text is expected to end with the unit number in the form "(Top W1)".
        Assert.EndsWith("(Top W1)", xW.WWtext1)
        xW.WWportale = "willhaben"
        Assert.True(xW.Update_WWW_Portale(xW))
        Assert.Equal("willhaben", New WWW().Read_WWW("T", xPJ.PJprojektnr, "W1").WWportale)
        Dim xLog As New WWW_LOG
        xLog.WLprojektnr = xPJ.PJprojektnr
        xLog.WLeinheitennr = "W1"
        xLog.WLportal = "willhaben"
        xLog.WLaktion = "N"
        Assert.True(xLog.Insert_WWW_LOG(xLog))
        Assert.Equal("N", New WWW_LOG().Read_WWW_LOG(xPJ.PJprojektnr, "W1", "willhaben").WLaktion)
    End Sub

    ''' <summary>
    ''' Creates a campaign with a mail address unique to its id, finds it by that address, then adds
    ''' a reply and changes its status.
    ''' </summary>
    <Fact>
    Public Sub Kampagne_und_Rueckmeldung()
        Dim xK As New KAMP
        xK.KPkid = A_BO.GetNewRecordID("KP")
        xK.KPbezeichnung = "Frühjahr"
        xK.KPmail = "kampagne" & xK.KPkid & "@example.org"
        xK.KPaktiv = 1
        Assert.True(xK.Insert_KAMP(xK))
        Assert.Equal(xK.KPkid, KAMP.Read_KAMP_mail(xK.KPmail).KPkid)
        Dim xR As New KAMPR
        xR.KPRkid = xK.KPkid
        xR.KPRid = 1
        xR.KPRdatum = Now
        xR.KPRname = "Anfrage Top 5"
        xR.KPRstatus = "N"
        Assert.True(xR.Insert_KAMPR(xR))
        ' The reply is re-read by campaign id and reply number 1 before its status changes from
        ' "N" to "E".
        xR = xR.Read_KAMPR(xK.KPkid, 1)
        xR.KPRstatus = "E"
        Assert.True(xR.Update_KAMPR(xR))
        Assert.Equal("E", New KAMPR().Read_KAMPR(xK.KPkid, 1).KPRstatus)
    End Sub

    ''' <summary>
    ''' Runs the liquidity plan for a project from the helper and checks where the income falls.
    ''' </summary>
    <Fact>
    Public Sub Liquiditaetsplan_bucht_Rate_ins_Fertigstellungsquartal()
        Dim xPJ = LiquiditätsProjekt(4, 7)
        Dim xLQ As New Liquidität
        ' xLQ.xMsg serves as the failure message, so a failed run shows the plan's own text.
        Assert.True(xLQ.Liquidität_Berechnen(xPJ, False), xLQ.xMsg)
        ' The full 84000 lands in period 3 and nothing in period 1.
        Assert.Equal(84000D, Isteinnahme(xPJ, 3))
        Assert.Equal(0D, Isteinnahme(xPJ, 1))
    End Sub

    ''' <summary>
    ''' Copies the controlling view into its stat table twice and checks that the second run does
    ''' not add rows.
    ''' </summary>
    <Fact>
    Public Sub Projektcontrolling_in_Auswertung_kopieren()
        Ausfuehren("INSERT INTO Pelvetor_Auswertung.dbo.Projektcontrolling VALUES (4711, 'Seeblick', 1000, 800), (4712, 'Lendplatz', 2000, 2500)")
        For xLauf = 1 To 2
            ' An empty string means the copy succeeded; after each of the two runs the table holds
            ' the 2 source rows, not 4.
            Assert.Equal("", New ZREPORT18().Copy_Projektcontrolling_View())
            Assert.Equal(2L, CLng(Wert("SELECT COUNT(*) FROM Pelvetor_Auswertung.dbo.Projektcontrolling_stat")))
        Next
        ' The fourth column of the inserted rows sums to 800 + 2500 = 3300.
        Assert.Equal(3300D, CDec(Wert("SELECT SUM(istkosten) FROM Pelvetor_Auswertung.dbo.Projektcontrolling_stat")))
    End Sub
End Class
