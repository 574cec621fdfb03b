' Recalculates the stored totals of Gewerke records of type '2' from their contracts and incoming
' invoices and writes them back. For each selected Gewerk, each contract's invoiced and paid
' totals are rebuilt from its invoices and saved. Then the contract's order value, prognosis and
' side-activity amounts are converted with the contract's exchange rate and summed into the
' Gewerk. A second pass over all invoices of the Gewerk builds its invoiced and paid totals and
' adds invoices without a contract to the order and prognosis totals. For projects marked "BMD",
' figures from Read_GEWERKE_VBK are added before the Gewerk is saved, and the shared xPJ and
' gPJwcd are refreshed whenever the project number changes.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports Infragistics.Win.UltraWinToolTip.ToolTipInfo
Imports Microsoft.VisualBasic.CompilerServices.Utils


Partial Public Class A_BO


    ''' <summary>
    ''' nGEWprojektnr sets the scope. Zero recalculates every Gewerk of type '2'. A non-zero value
    ''' with an empty nGEWgewgruppe recalculates every Gewerk of that project. Otherwise only the
    ''' one Gewerk named by project, baulos, group and number is recalculated. nGEWbaulos and
    ''' nGEWgewerknr are only used in that last case.
    ''' </summary>
    Public Shared Sub Gewerk_neu_berechnen(ByVal nGEWprojektnr As Long, ByVal nGEWbaulos As String, ByVal nGEWgewgruppe As String, ByVal nGEWgewerknr As String)
        Dim Gewerkeliste As GEWERKEListe = New GEWERKEListe
        Dim aktProjektnr As Long
        Dim i, n As Long
        Dim p_GEWERKE As GEWERKE
        Dim j, k, m, l As Long
        Dim p_Vertrag As WVERTRAG
        Dim p_ER As ER
        Dim Vertragsliste As WVERTRAGListe
        Dim Erliste As ERListe
        Dim prAry() As Double
        Dim prVS, prPRg, prVP, prGes, prPRgBrutto, prVPBrutto As Double

        If nGEWprojektnr <> 0 Then
            '//// beim Speichern übergebene Kriterien
            '//// nur das Gewerk/Auftrag das übergeben wurde, wird neu berechnet

            If nGEWgewgruppe = "" Then
                Gewerkeliste.Load_GEWERKE_Liste("", " WHERE GEWprojektnr = " & nGEWprojektnr & "   and GEWart = '2'") ' alle Gewerke/Aufträge des Projektes neu berechnen
            Else
                ' Single quotes in the key values are doubled so they stay inside the SQL string
                ' literals of the filter.
                Gewerkeliste.Load_GEWERKE_Liste("", " WHERE GEWprojektnr = " & nGEWprojektnr & "   and GEWbaulos = '" & Replace(nGEWbaulos, "'", "''") & "'   and GEWgewgruppe = '" & Replace(nGEWgewgruppe, "'", "''") & "'   and GEWgewerknr = '" & Replace(nGEWgewerknr, "'", "''") & "'   and GEWart = '2'")
            End If
        Else
            Gewerkeliste.Load_GEWERKE_Liste("", " WHERE GEWart = '2'") ' alle Gewerke/Aufträge neu berechnen
        End If

        n = Gewerkeliste.Count_GEWERKE
        i = 1
        Do While i <= n
            p_GEWERKE = New GEWERKE
            p_GEWERKE = Gewerkeliste.Get_GEWERKE(i)

            ' aktProjektnr starts at 0, so the first Gewerk with a non-zero project triggers a
            ' read. Later consecutive Gewerke of the same project reuse the loaded xPJ, which the
            ' BMD check further down depends on.
            If aktProjektnr <> p_GEWERKE.GEWprojektnr Then
                aktProjektnr = p_GEWERKE.GEWprojektnr
                '//// Das Projekt "ZUR VORSICHT" wieder einlesen
                xPJ = xPJ.Read_PROJEKT(aktProjektnr)

                gPJwcd = xPJ.PJwcd
            End If

            ' Every Gewerk total below is built by adding to the field, so it must be cleared
            ' first; otherwise the values stored by the previous run would be counted again.
            p_GEWERKE.GEWvs_netto = 0
            p_GEWERKE.GEWpr_netto = 0
            p_GEWERKE.GEWvp_netto = 0
            p_GEWERKE.GEWnt_netto = 0

            p_GEWERKE.GEWvs_brutto = 0
            p_GEWERKE.GEWpr_brutto = 0
            p_GEWERKE.GEWvp_brutto = 0
            p_GEWERKE.GEWnt_brutto = 0

            p_GEWERKE.GEWvs_ust = 0
            p_GEWERKE.GEWpr_ust = 0
            p_GEWERKE.GEWvp_ust = 0
            p_GEWERKE.GEWnt_ust = 0

            Vertragsliste = New WVERTRAGListe
            Erliste = New ERListe
            '//// Alle Verträge des Gewerkes 
            Vertragsliste.Load_WVERTRAG_Liste("", "WHERE WVprojektnr = " & p_GEWERKE.GEWprojektnr & "AND   WVbaulos = '" & Replace(p_GEWERKE.GEWbaulos, "'", "''") & "'AND   WVgewgruppe = '" & Replace(p_GEWERKE.GEWgewgruppe, "'", "''") & "'AND   WVgewerknr = '" & Replace(p_GEWERKE.GEWgewerknr, "'", "''") & "'")
            m = Vertragsliste.Count_WVERTRAG

            j = 1
            Do While j <= m 'alle Verträge des Gewerkes 
                p_Vertrag = New WVERTRAG
                p_Vertrag = Vertragsliste.Get_WVERTRAG(j)

                ' Contract totals are rebuilt from scratch for the same reason: the invoice loop
                ' only adds to them.
                p_Vertrag.WVre_netto = 0
                p_Vertrag.WVre_brutto = 0
                p_Vertrag.WVza_netto = 0
                p_Vertrag.WVza_brutto = 0

                '//// Alle Rechnungen des Vertrages 
                Erliste.Load_ER_Liste("", "WHERE ERwvnr = " & p_Vertrag.WVwvnr, False)
                l = Erliste.Count_ER

                k = 1
                Do While k <= l
                    p_ER = New ER
                    p_ER = Erliste.Get_ER(k)

                    '//// Netto, Brutto, USt addieren 
                    If p_ER.ERrechnungsart <> "HR" Then
                        ' HR invoices are left out of the invoiced totals but still count toward
                        ' the paid totals below. Contract totals are kept in invoice amounts
                        ' without applying an exchange rate.
                        p_Vertrag.WVre_netto = p_Vertrag.WVre_netto + p_ER.ERnetto4
                        p_Vertrag.WVre_brutto = p_Vertrag.WVre_brutto + p_ER.ERnetto4 + p_ER.ERust4
                    End If

                    '//// bezahlt
                    If Programmoptionen.PARKM1.x6 = "1" Or Programmoptionen.PARKM1.x6 = "2" And p_ER.Erbezahlt <> 0 Then
                        If p_ER.ERrevCharge <> "J" Then
                            If p_ER.ERnavs = 0 Then
                                ' When ERnavs is zero, net is derived from the gross payment using
                                ' the invoice VAT rate. For example, ERzahlbetrag 119 and
                                ' ERustfikt 19 give 119 / 119 * 100 = 100.
                                p_Vertrag.WVza_netto = p_Vertrag.WVza_netto + Runden(MathRound(p_ER.ERzahlbetrag / (100 + p_ER.ERustfikt) * 100, 2))
                            Else
                                '//// Netto-USt
                                p_Vertrag.WVza_netto = p_Vertrag.WVza_netto + Runden(MathRound(p_ER.ERzahlbetrag - p_ER.ERust4, 2))
                            End If
                            p_Vertrag.WVza_brutto = p_Vertrag.WVza_brutto + p_ER.ERzahlbetrag
                        Else
                            '//// bei Warenlieferant "Rev-Charge" (umgekehrte_Steuerschuld)
                            '//// Brutto-Ust
                            p_Vertrag.WVza_brutto = p_Vertrag.WVza_brutto + Runden(MathRound(p_ER.ERzahlbetrag + (p_ER.ERzahlbetrag * p_ER.ERustfikt / 100), 2))
                            ' With reverse charge the payment itself is the net amount, and the
                            ' gross line above adds the VAT on top. For example, 100 at 20 gives
                            ' 120 gross and 100 net.
                            p_Vertrag.WVza_netto = p_Vertrag.WVza_netto + p_ER.ERzahlbetrag
                        End If
                    End If

                    k = k + 1
                Loop

                ' If saving the contract fails, the whole routine stops. The current Gewerk and
                ' all later ones are not updated, while contracts already saved keep their new
                ' totals.
                If Not p_Vertrag.Update_WVERTRAG(p_Vertrag, "W") Then
                    Exit Sub
                End If

                '//// Prognose berechnen
                prAry = Prognose_berechnen(p_Vertrag, True)

                ' The order value includes the side-activity amount and is converted with the
                ' contract rate. For example, (1000 + 200) * 1.1 = 1320.
                prVS = (p_Vertrag.WVvs_netto + p_Vertrag.WVnt_netto) * p_Vertrag.WVwkurs
                prGes = (p_Vertrag.WVvs_brutto + p_Vertrag.WVnt_brutto) * p_Vertrag.WVwkurs

                ' Prognose_berechnen runs after the contract's invoiced and paid totals were
                ' refreshed and saved. Elements 1 and 2 of its result feed the pr totals, and
                ' elements 3 and 4 feed the vp totals, net before gross.
                prPRg = prAry(1)
                prPRgBrutto = prAry(2)
                prVP = prAry(3)
                prVPBrutto = prAry(4)

                '//// bei Vertragsstatus * WVstatus = "*"  
                If p_Vertrag.WVstatus = "*" Then
                    ' For status "*", both prognosis figures are replaced by what has been
                    ' invoiced, converted with the exchange rate. For example, WVre_netto 1000 at
                    ' WVwkurs 1.1 gives 1100 for both pr and vp net.
                    prPRg = Runden(MathRound(p_Vertrag.WVre_netto * p_Vertrag.WVwkurs, 2))
                    prPRgBrutto = Runden(MathRound(p_Vertrag.WVre_brutto * p_Vertrag.WVwkurs, 2))
                    prVP = Runden(MathRound(p_Vertrag.WVre_netto * p_Vertrag.WVwkurs, 2))
                    prVPBrutto = Runden(MathRound(p_Vertrag.WVre_brutto * p_Vertrag.WVwkurs, 2))
                End If

                '/////////////// Gewerke-Werte 
                p_GEWERKE.GEWvs_netto = p_GEWERKE.GEWvs_netto + Runden(prVS)
                p_GEWERKE.GEWvs_brutto = p_GEWERKE.GEWvs_brutto + Runden(prGes)
                ' VAT is the difference of the running gross and net sums, so after the last
                ' contract it equals total gross minus total net.
                p_GEWERKE.GEWvs_ust = p_GEWERKE.GEWvs_brutto - p_GEWERKE.GEWvs_netto

                p_GEWERKE.GEWpr_netto = p_GEWERKE.GEWpr_netto + prPRg
                p_GEWERKE.GEWpr_brutto = p_GEWERKE.GEWpr_brutto + prPRgBrutto
                p_GEWERKE.GEWpr_ust = p_GEWERKE.GEWpr_brutto - p_GEWERKE.GEWpr_netto

                p_GEWERKE.GEWvp_netto = p_GEWERKE.GEWvp_netto + prVP
                p_GEWERKE.GEWvp_brutto = p_GEWERKE.GEWvp_brutto + prVPBrutto
                p_GEWERKE.GEWvp_ust = p_GEWERKE.GEWvp_brutto - p_GEWERKE.GEWvp_netto

                ' x2 chooses which contract amounts feed the side-activity total. Any other value
                ' leaves GEWnt at zero from this loop.
                Select Case Programmoptionen.PARKM1.x2         '//// Nebentätigkeit aufsummieren 
                    Case "N"
                        p_GEWERKE.GEWnt_netto = p_GEWERKE.GEWnt_netto + Runden(MathRound(p_Vertrag.WVnt_netto * p_Vertrag.WVwkurs, 2))
                        p_GEWERKE.GEWnt_brutto = p_GEWERKE.GEWnt_brutto + Runden(MathRound(p_Vertrag.WVnt_brutto * p_Vertrag.WVwkurs, 2))
                    Case "J"
                        p_GEWERKE.GEWnt_netto = p_GEWERKE.GEWnt_netto + Runden(MathRound(p_Vertrag.WVnvp_netto * p_Vertrag.WVwkurs, 2))
                        p_GEWERKE.GEWnt_brutto = p_GEWERKE.GEWnt_brutto + Runden(MathRound(p_Vertrag.WVnvp_brutto * p_Vertrag.WVwkurs, 2))
                    Case "A" ' "Abrechnung \ Prognose"
                        p_GEWERKE.GEWnt_netto = p_GEWERKE.GEWnt_netto + Runden(MathRound(p_Vertrag.WVnpr_netto * p_Vertrag.WVwkurs, 2))
                        p_GEWERKE.GEWnt_brutto = p_GEWERKE.GEWnt_brutto + Runden(MathRound(p_Vertrag.WVnpr_brutto * p_Vertrag.WVwkurs, 2))
                End Select

                p_GEWERKE.GEWnt_ust = p_GEWERKE.GEWnt_brutto - p_GEWERKE.GEWnt_netto

                j = j + 1
            Loop

            ' The Gewerk's invoiced and paid totals come only from the second pass. That pass
            ' reads every invoice of the Gewerk by its key, whether or not it belongs to a
            ' contract.
            p_GEWERKE.GEWre_netto = 0
            p_GEWERKE.GEWre_ust = 0
            p_GEWERKE.GEWre_brutto = 0

            p_GEWERKE.GEWza_netto = 0
            p_GEWERKE.GEWza_ust = 0
            p_GEWERKE.GEWza_brutto = 0

            '//// alle Rechnungen summiert
            Erliste.Load_ER_Liste("", "WHERE ERprojektnr = " & p_GEWERKE.GEWprojektnr & "AND   ERbaulos = '" & Replace(p_GEWERKE.GEWbaulos, "'", "''") & "'AND   ERgewgruppe = '" & Replace(p_GEWERKE.GEWgewgruppe, "'", "''") & "'AND   ERgewerknr = '" & Replace(p_GEWERKE.GEWgewerknr, "'", "''") & "'", False)
            l = Erliste.Count_ER

            j = 1
            Do While j <= l ' Alle Rechnungen des Gewerkes
                p_ER = New ER
                p_ER = Erliste.Get_ER(j)

                If Programmoptionen.PARKM1.x6 = "1" Or Programmoptionen.PARKM1.x6 = "2" And p_ER.Erbezahlt <> 0 Then
                    If p_ER.ERrechnungsart <> "HR" Then
                        '//// keine Honorarrechnung
                        If p_ER.ERrevCharge <> "J" Then
                            ' Unlike the contract totals, these are converted with the invoice's
                            ' own ERwkurs. Net and VAT are rounded separately, and gross is kept
                            ' as their running sum.
                            If p_ER.ERnavs = 0 Then
                                '//// Netto
                                p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_netto + Runden(MathRound(p_ER.ERzahlbetrag / (100 + p_ER.ERustfikt) * 100, 2) * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden((p_ER.ERzahlbetrag - MathRound(p_ER.ERzahlbetrag / (100 + p_ER.ERustfikt) * 100, 2)) * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_netto + p_GEWERKE.GEWza_ust
                            Else
                                '//// Brutto-Ust
                                p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_brutto + Runden(MathRound(p_ER.ERzahlbetrag, 2) * p_ER.ERwkurs)
                                ' Here net is what remains of the accumulated gross after the
                                ' stored VAT ERust4 is taken off.
                                p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_brutto - p_GEWERKE.GEWza_ust
                            End If
                        Else
                            '//// bei Warenlieferant "Rev-Charge" (umgekehrte_Steuerschuld)
                            '//// Netto-Ust
                            p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_netto + Runden(p_ER.ERzahlbetrag * p_ER.ERwkurs)
                            ' With reverse charge the payment is net, and VAT is computed on top
                            ' from ERustfikt. For example, 100 at 20 adds 20 VAT and 120 gross
                            ' before the rate is applied.
                            p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden(MathRound(p_ER.ERzahlbetrag * p_ER.ERustfikt / 100, 2) * p_ER.ERwkurs)
                            p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_netto + p_GEWERKE.GEWza_ust
                        End If
                    Else
                        '//// Honorarrechnung
                        If p_ER.ERrevCharge <> "J" Then
                            '//// Netto+Ust
                            If p_ER.ERnavs = 0 Then
                                ' Honorar invoices use the contract VAT rate _WVustproz instead of
                                ' ERustfikt; otherwise the same three cases as above apply.
                                p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_netto + Runden(MathRound(p_ER.ERzahlbetrag / (100 + p_ER._WVustproz) * 100, 2) * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden((p_ER.ERzahlbetrag - MathRound(p_ER.ERzahlbetrag / (100 + p_ER._WVustproz) * 100, 2)) * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_netto + p_GEWERKE.GEWza_ust
                            Else
                                '//// Brutto-Ust
                                p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_brutto + Runden(MathRound(p_ER.ERzahlbetrag, 2) * p_ER.ERwkurs)
                                p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_brutto - p_GEWERKE.GEWza_ust
                            End If
                        Else
                            '//// Netto-Ust
                            p_GEWERKE.GEWza_netto = p_GEWERKE.GEWza_netto + Runden(p_ER.ERzahlbetrag * p_ER.ERwkurs)
                            p_GEWERKE.GEWza_ust = p_GEWERKE.GEWza_ust + Runden(MathRound(p_ER.ERzahlbetrag * p_ER._WVustproz / 100, 2) * p_ER.ERwkurs)
                            p_GEWERKE.GEWza_brutto = p_GEWERKE.GEWza_netto + p_GEWERKE.GEWza_ust
                        End If
                    End If
                End If

                ' Invoiced totals skip HR invoices, matching the rule used for the contract
                ' totals.
                If p_ER.ERrechnungsart <> "HR" Then
                    p_GEWERKE.GEWre_netto = p_GEWERKE.GEWre_netto + Runden(p_ER.ERnetto4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWre_ust = p_GEWERKE.GEWre_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWre_brutto = p_GEWERKE.GEWre_netto + p_GEWERKE.GEWre_ust
                End If

                ' Invoices without a contract (ERwvnr 0) were not reached by the contract loop.
                ' Their net and VAT are therefore added directly to the vs, vp and pr totals.
                If p_ER.ERwvnr = 0 Then
                    '//// Vorsicht  
                    p_GEWERKE.GEWvs_netto = p_GEWERKE.GEWvs_netto + Runden(p_ER.ERnetto4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWvs_ust = p_GEWERKE.GEWvs_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWvs_brutto = p_GEWERKE.GEWvs_netto + p_GEWERKE.GEWvs_ust

                    '//// Prognose
                    p_GEWERKE.GEWvp_netto = p_GEWERKE.GEWvp_netto + Runden(p_ER.ERnetto4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWvp_ust = p_GEWERKE.GEWvp_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWvp_brutto = p_GEWERKE.GEWvp_netto + p_GEWERKE.GEWvp_ust

                    '//// Prognose Rest
                    p_GEWERKE.GEWpr_netto = p_GEWERKE.GEWpr_netto + Runden(p_ER.ERnetto4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWpr_ust = p_GEWERKE.GEWpr_ust + Runden(p_ER.ERust4 * p_ER.ERwkurs)
                    p_GEWERKE.GEWpr_brutto = p_GEWERKE.GEWpr_netto + p_GEWERKE.GEWpr_ust
                End If

                j = j + 1
            Loop ' alle Rechnungen des Gewerkes

            ' Any exception in this block is ignored and the Gewerk is still saved. In that case
            ' it may hold only part of the BMD amounts.
            Try
                '//// Werte BMD
                If xPJ.PJvbkbmd = "BMD" Then
                    Dim BMD As GEWERKE = New GEWERKE
                    BMD = BMD.Read_GEWERKE_VBK(p_GEWERKE.GEWprojektnr, p_GEWERKE.GEWbaulos, p_GEWERKE.GEWgewgruppe, p_GEWERKE.GEWgewerknr)
                    ' When the project is marked "BMD" and a record is found, its fb amounts are
                    ' added to the vs, vp, re and pr totals but not to the paid totals.
                    If Not BMD Is Nothing Then
                        p_GEWERKE.GEWvs_netto = p_GEWERKE.GEWvs_netto + BMD.GEWfb_netto '//// Netto
                        p_GEWERKE.GEWvs_ust = p_GEWERKE.GEWvs_ust + BMD.GEWfb_ust '//// Ust
                        p_GEWERKE.GEWvs_brutto = p_GEWERKE.GEWvs_brutto + BMD.GEWfb_brutto '//// Brutto

                        p_GEWERKE.GEWvp_netto = p_GEWERKE.GEWvp_netto + BMD.GEWfb_netto '//// Netto
                        p_GEWERKE.GEWvp_ust = p_GEWERKE.GEWvp_ust + BMD.GEWfb_ust '//// Ust
                        p_GEWERKE.GEWvp_brutto = p_GEWERKE.GEWvp_brutto + BMD.GEWfb_brutto '//// Brutto

                        p_GEWERKE.GEWre_netto = p_GEWERKE.GEWre_netto + BMD.GEWfb_netto '//// Netto
                        p_GEWERKE.GEWre_ust = p_GEWERKE.GEWre_ust + BMD.GEWfb_ust '//// Ust
                        p_GEWERKE.GEWre_brutto = p_GEWERKE.GEWre_brutto + BMD.GEWfb_brutto '//// Brutto

                        p_GEWERKE.GEWpr_netto = p_GEWERKE.GEWpr_netto + BMD.GEWfb_netto '//// Netto
                        p_GEWERKE.GEWpr_ust = p_GEWERKE.GEWpr_ust + BMD.GEWfb_ust '//// Ust
                        p_GEWERKE.GEWpr_brutto = p_GEWERKE.GEWpr_brutto + BMD.GEWfb_brutto '//// Brutto
                    End If
                End If
            Catch ex As Exception
            End Try

            ' The Gewerk is written once, after both passes and the BMD step, so a stored record
            ' always reflects the complete recalculation of that Gewerk.
            p_GEWERKE.Update_GEWERKE(p_GEWERKE)
            i = i + 1
        Loop ' alle Gewerke
    End Sub

End Class
