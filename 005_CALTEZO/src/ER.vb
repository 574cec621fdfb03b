Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports GCON.Geschäftsfälle
Imports System.Data.OleDb
Imports _4_Tier
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports GCON

Partial Public Class ER
    Dim rPJ As New PROJEKT

    ''' <summary>
    ''' ERwvnr together with ERposnr identifies one invoice row; every delete and lookup below
    ''' filters on this pair.
    ''' </summary>
    Private mERwvnr As Long      'F
    Private mERposnr As Long      'L
    Private mERprojektnr As Long      'L
    Private mERbaulos As String      'T9
    Private mERgewgruppe As String      'T3
    Private mERgewerknr As String      'T3
    Private mERprojektlfd As Long      'L
    Private mERadnr As Long      'L
    Private mERrechnungsart As String      'T2
    Private mEReavorlagennr As String      'T15
    Private mERerechnungsnr As String      'T15
    Private mERdatum As Date      'D
    Private mERnetto As Decimal      'W
    Private mERustproz As Decimal      'W
    Private mERust As Decimal      'W
    Private mERbrutto As Decimal      'W
    Private mERskontotage1 As Long      'L
    Private mERskonto1 As Decimal      'W
    Private mERskontotage2 As Long      'L
    Private mERskonto2 As Decimal      'W
    Private mERzahlziel As Long      'L
    Private mERfaellig As Date      'D
    Private mERfaellig2 As Date      'D
    Private mERnetto2 As Decimal      'W
    Private mERust2 As Decimal      'W
    Private mERbrutto2 As Decimal      'W
    Private mERfbUser2 As String      'T8
    Private mERfbDatum2 As Date      'D
    Private mERgeprueft As String      'T1
    Private mERgeprueftam As Date      'D
    Private mERrueckbehalt As Decimal      'W
    Private mERverrechnbetr As Decimal      'W
    Private mERverrechnwv As Long      'L
    Private mERverrechnad As Long      'L
    Private mERverrechnBem As String      'T50
    Private mERnetto3 As Decimal      'W
    Private mERust3 As Decimal      'W
    Private mERbrutto3 As Decimal      'W
    Private mERnetto4 As Decimal      'W
    Private mERust4 As Decimal      'W
    Private mERbrutto4 As Decimal      'W
    Private mERnetto5 As Decimal      'W
    Private mERust5 As Decimal      'W
    Private mERbrutto5 As Decimal      'W
    Private mERnetto6 As Decimal      'W
    Private mERust6 As Decimal      'W
    Private mERbrutto6 As Decimal      'W
    Private mERnetto7 As Decimal      'W
    Private mERust7 As Decimal      'W
    Private mERbrutto7 As Decimal      'W
    Private mERzahlbetrag As Decimal      'W
    Private mERdatbezahlt As Date      'D
    Private mERbemerkung As String      'T5000
    Private mERstoreid As Long      'L
    Private mERgfnummer As Long      'L
    Private mERgfnrpos As Long      'L
    Private mERgfnummer2 As Long      'L
    Private mERgfnrpos2 As Long      'L
    Private mERstoreid2 As Long      'L
    Private mERstatus As String      'T1
    Private mEReindat As Date      'D
    Private mERbuchmon As Date      'D
    Private mERfreidat As Date      'D
    Private mERfreivon As String      'T8
    Private mERdgnrchk As String      'T1
    Private mERwcode As String      'T3
    Private mERwkurs As Decimal      'F
    Private mERprfrist As Long      'L
    Private mERebStatus As String      'T1
    Private mERebDatum As Date      'D
    Private mERfbStatus As String      'T1
    Private mERfbDatum As Date      'D
    Private mERfbUser As String      'T8
    Private mERloek As String      'T1
    Private mERrevCharge As String      'T1
    Private mERbuchkz As String      'T1
    Private mERbezahlt As Boolean      'T1
    Private mERzavis As String      'T300
    Private mER1net As Decimal      'W
    Private mER2net As Decimal      'W
    Private mER1ust As Decimal      'W
    Private mER2ust As Decimal      'W
    Private mERustfikt As Double      'F
    Private mERnavs As Decimal      'W
    Private mERrrBrutto As Decimal      'W
    Private mERrlNetto As Decimal      'W
    Private mERrlUst As Decimal      'W
    Private mERrlBrutto As Decimal      'W
    Private mERhrBrutto As Decimal      'W
    Private mERaeda As Date      'D
    Private mERaeuser As String      'T8
    Private mERerda As Date      'D
    Private mEReruser As String      'T8
    Private m_ADsube As String      'Eigenes Niederlassungskürzel - nicht im Satzaufbau enthalten
    Private m_GEWbezeichnung As String      'Gewerkebezeichnung - nicht im Satzaufbau enthalten
    Private m_GEWnummer As String      'Gewerkenummer lesbar - nicht im Satzaufbau enthalten
    Private m_PJname As String      'lesbarer Name des Projektes - nicht im Satzaufbau enthalten
    Private m_PJkurzzeichen As String      'lesbares Kurzzeichen des Projektes - nicht im Satzaufbau enthalten
    Private m_PJbereich As String      'lesbarer Bereich des Projektes - nicht im Satzaufbau enthalten
    Private m_WVhaftrl As Decimal      'Haftrücklassungs-%Satz des Bauvertrags - nicht im Satzaufbau enthalten
    Private m_WVhaftrlbez As String      'Haftrücklass bezahlt - nicht im Satzaufbau enthalten
    Private m_WVustproz As Decimal      'Umsatzsteuer % für Bernechnung der Haftrückläss- als Faktor zur Ermittlung der USt ! - nicht im Satzaufbau enthalten
    Private m_WVeinbehalte As Decimal      'Einbehalte von den Auftraggebern - nicht im Satzaufbau enthalten
    Private m_ADznf1 As String      'Zusatznamensfeld 1 des eigenen Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADvnf2 As String      'Zusatznamensfeld 2 des eigenen Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADbank As String      'Bankcode des Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADbankblz As String      'Bankleitzahl des Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADbankbic As String      'BIC des Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADbankkonto As String      'Bankkontonummer des Unternehmens - nicht im Satzaufbau enthalten
    Private m_ADbankiban As String      'IBAN des Unternehmens - nicht im Satzaufbau enthalten
    Private m_PJmandant As String      'Mandant aus den Projektdaten - nicht im Satzaufbau enthalten
    Private m_PJbank As String      'Bank aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJbankblz As String      'Bankleitzahl aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJbankbic As String      'BIC aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJbankkonto As String      'Bankkontonummer aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJbankiban As String      'Bank-IBAN aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJbankwortlaut As String      'Bankwortlaut aus den Projektdaten/Mandantenverzeichnis - nicht im Satzaufbau enthalten
    Private m_PJprojektart As String      'Projektart aus den Projektdaten - nicht im Satzaufbau enthalten
    Private m_PJprojektartTxt2 As String      'Projektart-Bezeichnung aus den Projektdaten - nicht im Satzaufbau enthalten
    Private p_ERpruf As String      'nicht im Satzaufbau enthalten
    Private p_ERfibu As String      'nicht im Satzaufbau enthalten

    Private mERskNetto As Decimal      'Skonto-Netto   - nur zur Verarbeitung ohne Speicherung
    Private mERskUst As Decimal      'Skonto-USt     - nur zur Verarbeitung ohne Speicherung
    Private mERskBrutto As Decimal      'Skonto-Brutto   - nur zur Verarbeitung ohne Speicherung
    Private mERarknr As Long      'Buchhandung (ARKnr) ohne Vertragsbezug  - nur zur Verarbeitung ohne Speicherung
    Private m_WVoffenbrutto As Decimal      'offene Brutto-Vertragssumme - nicht im Satzaufbau enthalten
    Private m_WVoffennetto As Decimal      'offene Netto-Vertragssumme - nicht im Satzaufbau enthalten
    Private m_ELOid As String      'ELO - eindeutige Dokumenten-ID - nicht im Satzaufbau enthalten
    ''' <summary>
    ''' Deletes one incoming invoice and reverses its effect on trade and contract totals. Any
    ''' failure returns False; steps already done before the failure stay done.
    ''' </summary>
    Public Function Delete_ER(ByVal mER As ER) As Boolean        'Für den Einzelnachweis
        On Error GoTo ErrorHandler
        ' The stored row is read before the DELETE below because all reversal amounts come from
        ' it, not from the passed object. If no row is found, every amount stays 0 and the totals
        ' are left unchanged.
        Dim stSql4 As String = "SELECT * FROM ER WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim olecmd4 As New OleDbCommand(stSql4, gCnn)
        Dim oleread4 As OleDbDataReader = olecmd4.ExecuteReader
        oleread4.Read()
        Dim alterNettoIst As Double
        Dim alterNetto4 As Double
        Dim alterust4 As Double
        Dim alterNettoSchluss As Double
        Dim neuEaNetto As Double
        Dim neuEaBrutto4 As Double
        Dim neuEaust4 As Double
        Dim neuEaNavs As Double
        Dim alterNavs As Double
        Dim neuEaNavNetto As Double
        Dim neuEaNavst As Double
        Dim neuEaNavBrutto As Double
        Dim gfnr As Long
        Dim gfnr2 As Long
        Dim rartvor As String
        Dim NetWkurs As Double
        If oleread4.HasRows Then
            gfnr = CheckDBNull(oleread4("ERgfnummer"), enumObjectType.StrucLong)
            gfnr2 = CheckDBNull(oleread4("ERgfnummer2"), enumObjectType.StrucLong)
            rartvor = CheckDBNull(oleread4("ERrechnungsart"), enumObjectType.StrTrimType)
            ' alterNetto4 takes ERnetto4; it is the unconverted net later subtracted from the
            ' contract's invoiced net.
            alterNetto4 = CheckDBNull(oleread4("ERnetto4"), enumObjectType.StrucCurr)
            alterust4 = CheckDBNull(oleread4("ERust4"), enumObjectType.StrucCurr)
            alterNavs = CheckDBNull(oleread4("ERnavs"), enumObjectType.StrucCurr)
            If CheckDBNull(oleread4("ERrevCharge"), enumObjectType.StrTrimType) <> "J" Then
                ' Without reverse charge, ERzahlbetrag is gross and the net is extracted. Example:
                ' 1200 at ERustfikt 20 gives 1200 / 120 * 100 = 1000 net, so alterNettoSchluss is
                ' 200.
                neuEaBrutto4 = Runden(MathRound((CheckDBNull(oleread4("ERzahlbetrag"), enumObjectType.StrucCurr) / (100 + CheckDBNull(oleread4("ERustfikt"), enumObjectType.StrucDouble))) * 100, 2))
                alterNettoIst = CheckDBNull(oleread4("ERzahlbetrag"), enumObjectType.StrucCurr)
                alterNettoSchluss = alterNettoIst - neuEaBrutto4
            Else
                ' With reverse charge, ERzahlbetrag is net and the tax is added. Example: 1000 at
                ' 20 gives alterNettoIst 1200 and alterNettoSchluss 200.
                neuEaBrutto4 = CheckDBNull(oleread4("ERzahlbetrag"), enumObjectType.StrucCurr)
                alterNettoIst = neuEaBrutto4 + Runden(MathRound((CheckDBNull(oleread4("ERzahlbetrag"), enumObjectType.StrucCurr) * CheckDBNull(oleread4("ERustfikt"), enumObjectType.StrucDouble)) / 100, 2))
                alterNettoSchluss = alterNettoIst - neuEaBrutto4
            End If
            ' When ERnavs is set, the tax comes from ERust4 instead of the rate. Example:
            ' ERzahlbetrag 1200 with ERust4 150 gives net 1050.
            If alterNavs > 0 Then
                alterNettoIst = CheckDBNull(oleread4("ERzahlbetrag"), enumObjectType.StrucCurr)
                alterNettoSchluss = alterust4
                neuEaBrutto4 = alterNettoIst - alterNettoSchluss
            End If
            ' Every trade amount below is multiplied by ERwkurs. Example: ERnetto4 1000 at 1.5
            ' gives 1500. A rate of 0 makes all trade reversals 0.
            NetWkurs = CheckDBNull(oleread4("ERwkurs"), enumObjectType.StrucCurr)
            neuEaNetto = Runden(MathRound(CheckDBNull(oleread4("ERnetto4"), enumObjectType.StrucCurr) * NetWkurs, 2))
            neuEaust4 = Runden(MathRound(CheckDBNull(oleread4("ERust4"), enumObjectType.StrucCurr) * NetWkurs, 2))
            neuEaNavs = Runden(MathRound(neuEaBrutto4 * NetWkurs, 2))
            ' neuEaNavs, neuEaNavst and neuEaNavBrutto are the paid net, tax and gross, used for
            ' the payment totals.
            neuEaNavBrutto = Runden(MathRound(alterNettoIst * NetWkurs, 2))
            neuEaNavst = Runden(MathRound((alterNettoIst - neuEaBrutto4) * NetWkurs, 2))
            neuEaNavNetto = Runden(MathRound(alterNavs * NetWkurs, 2))
        End If
        oleread4.Close()
        ' The row is removed before any total is adjusted. A later failure returns with the row
        ' already gone.
        stSql4 = "DELETE FROM ER WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        olecmd4 = New OleDbCommand(stSql4, gCnn)
        If OleCommand(olecmd4, "ER") = False Then Return False

        Dim rGEW As New GEWERKE
        rGEW = rGEW.Read_GEWERKE(mER.ERprojektnr, mER.ERbaulos, mER.ERgewgruppe, mER.ERgewerknr)
        Dim rWV As New WVERTRAG
        rWV = rWV.Read_WVERTRAG(mER.ERwvnr)

        If rGEW IsNot Nothing Then
            ' HR invoices leave the invoiced totals untouched; on the contract they restore the
            ' retention instead.
            If rartvor <> "HR" Then
                rGEW.GEWre_netto = rGEW.GEWre_netto - neuEaNetto
                rGEW.GEWre_ust = rGEW.GEWre_ust - neuEaust4
                ' Gross is rebuilt as net plus tax rather than reduced directly, so it always
                ' equals the sum of its parts.
                rGEW.GEWre_brutto = rGEW.GEWre_netto + rGEW.GEWre_ust
            End If
            ' Payment totals are reversed when option x6 is "1", or when it is "2" and the passed
            ' object is marked paid. The stored row's paid state is not consulted.
            If Programmoptionen.PARKM1.x6 = "1" Or (Programmoptionen.PARKM1.x6 = "2" And mER.Erbezahlt <> 0) Then
                rGEW.GEWza_netto = rGEW.GEWza_netto - neuEaNavs
                rGEW.GEWza_ust = rGEW.GEWza_ust - neuEaNavst
                rGEW.GEWza_brutto = rGEW.GEWza_brutto - neuEaNavBrutto
            End If
            ' Without a contract, the trade's vs, vp and pr totals carry the invoice too and are
            ' reduced by the same converted amounts.
            If rWV Is Nothing Then
                rGEW.GEWvs_netto = rGEW.GEWvs_netto - neuEaNetto
                rGEW.GEWvs_ust = rGEW.GEWvs_ust - neuEaust4
                rGEW.GEWvs_brutto = rGEW.GEWvs_netto + rGEW.GEWvs_ust
                rGEW.GEWvp_netto = rGEW.GEWvp_netto - neuEaNetto
                rGEW.GEWvp_ust = rGEW.GEWvp_ust - neuEaust4
                rGEW.GEWvp_brutto = rGEW.GEWvp_netto + rGEW.GEWvp_ust
                rGEW.GEWpr_netto = rGEW.GEWpr_netto - neuEaNetto
                rGEW.GEWpr_ust = rGEW.GEWpr_ust - neuEaust4
                rGEW.GEWpr_brutto = rGEW.GEWpr_netto + rGEW.GEWpr_ust
            End If
            ' Return Nothing in a Boolean function yields False.
            If rGEW.Update_GEWERKE(rGEW) = False Then Return Nothing
        End If
        If rWV IsNot Nothing Then
            If rartvor <> "HR" Then
                ' Contract totals are reduced by the unconverted amounts; ERwkurs is not applied
                ' here.
                rWV.WVre_netto = rWV.WVre_netto - alterNetto4
                rWV.WVre_brutto = rWV.WVre_brutto - (alterNetto4 + alterust4)
                ' Deleting an SR sets retention and withholdings to zero rather than restoring
                ' earlier values.
                If rartvor = "SR" Then
                    rWV.WVhaftrl = 0
                    rWV.WVhaftrlbez = "N"
                    rWV.WVeinbehalte = 0
                End If
            Else
                ' The paid gross of the HR invoice is added back to the open retention.
                rWV.WVhaftrl = rWV.WVhaftrl + alterNettoIst
                rWV.WVhaftrlbez = "N"
            End If
            If Programmoptionen.PARKM1.x6 = "1" Or (Programmoptionen.PARKM1.x6 = "2" And mER.Erbezahlt <> 0) Then
                rWV.WVza_netto = rWV.WVza_netto - neuEaBrutto4
                rWV.WVza_brutto = rWV.WVza_brutto - alterNettoIst
            End If
            If rWV.Update_WVERTRAG(rWV, "") = False Then Return Nothing
        End If
        'GF für Nettoumbuchung und Rückstellung löschen
        If gfnr > 0 Then
            ' A number of 0 means no linked business case exists.
            A_BO.Geschäftsfall_löschen(gfnr, 0)
        End If
        If gfnr2 > 0 Then
            A_BO.Geschäftsfall_löschen(gfnr2, 0)
        End If

        Dim ListErB As New ER_EINBEHALTEListe
        ' Entries whose EREeavorlagenr starts with "B|" point to an ER_VERR record by the number
        ' after those two characters. The list must be loaded before ER_EINBEHALTE is cleared
        ' below. A non-numeric suffix raises an error and ends in the handler.
        ListErB.Load_ER_EINBEHALTE_Liste("", "WHERE EREwvnr =" & mER.ERwvnr & " AND EREposnr = " & mER.ERposnr & " AND EREeavorlagenr like 'B|%'")
        If ListErB.Count_ER_EINBEHALTE > 0 Then
            ' The list is indexed from 1.
            For i As Long = 1 To ListErB.Count_ER_EINBEHALTE
                Dim r_er_v As New ER_VERR
                r_er_v = r_er_v.Read_ER_VERR(CLng(ListErB.Get_ER_EINBEHALTE(i).EREeavorlagenr.Substring(2)))
                If r_er_v IsNot Nothing Then
                    ' Referenced offset records are marked as not settled again so they can be
                    ' used by another invoice.
                    r_er_v.ERWabgerechnet = "0"
                    r_er_v.Update_ER_VERR(r_er_v)
                End If
            Next
        End If
        A_BO.Delete_ALL("ER_EINBEHALTE", "EREwvnr =" & mER.ERwvnr & " AND EREposnr = " & mER.ERposnr)
        ' This removes the offset rows of this invoice itself. They are distinct from the ones
        ' reset above, which are looked up by their own number.
        A_BO.Delete_ALL("ER_VERR", "ERWwvnr =" & mER.ERwvnr & " AND ERWposnr = " & mER.ERposnr)
        '------- Fibu-Satz löschen -----------------------------------------
        stSql4 = "DELETE FROM FIBU WHERE FIBkzEA = 'E' and FIBvertragsnr = 0 AND FIBrechnungsnr = " & mER.ERwvnr & " AND FIBposnr = " & mER.ERposnr
        olecmd4 = New OleDbCommand(stSql4, gCnn)
        If OleCommand(olecmd4, "FIB") = False Then Return False
        ' The scanned receipt record is kept but detached: its keys are zeroed, status "9" is set
        ' and a timestamped note is appended.
        If Programmoptionen.PARKM8.x6 = "J" And mER.ERprojektlfd > 0 Then
            Dim rVST As New ER_BUCH
            rVST = rVST.Read_ER_BUCH_Barcode(mER.ERprojektlfd, mER.ERwvnr, mER.ERposnr)
            If rVST IsNot Nothing Then
                rVST.ERBwvnr = 0
                rVST.ERBposnr = 0
                rVST.ERBadnr = 0
                rVST.ERBsube = 0
                rVST.ERBbemerkungen = rVST.ERBbemerkungen & vbCrLf & Now.ToShortDateString & " | " & Now.ToShortTimeString & " - ER gelöscht"
                rVST.ERBdatum = Now
                rVST.ERBstatus = "9"
                rVST.Update_ER_BUCH(rVST)
            End If
        End If
        ' Only runs when the archive connection is active; an invoice without an archive record is
        ' skipped.
        If gELO Then
            Dim rELOst As New ER_ELO
            rELOst = rELOst.Read_ER_ELO_ER(mER.ERwvnr, mER.ERposnr)
            If rELOst IsNot Nothing Then
                ELO.ERtoELOcancel(rELOst)
            End If
        End If
        Return True
ErrorHandler:
        ' All errors end here with a message box; the function then returns False.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ER")
        Return Nothing
    End Function


End Class
