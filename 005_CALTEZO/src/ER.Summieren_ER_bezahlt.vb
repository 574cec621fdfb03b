' Adds a paid incoming invoice's payment, split into net, tax and gross, to the paid totals of its
' trade record and, when a value contract number is set, to that contract. Trade totals use the
' exchange rate looked up for the entry date, while contract totals stay unconverted. A failed
' trade update ends the routine before the contract is read.
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports Infragistics.Win.UltraWinGrid

Partial Public Class ER

    Public Sub Summieren_ER_bezahlt(ByVal mER As ER)

        'Fremdwährung
        mER.ERwkurs = A_BO.GetWährungskurs(gPJwcd, mER.ERwcode, mER.EReindat)

        Dim wkurs As Double = Convert.ToDouble(mER.ERwkurs)
        ' Implied tax rate from gross over net, e.g. 119 / 100 * 100 - 100 = 19; a positive
        ' explicit rate overrides it below.
        If mER.ERnetto2 <> 0 Then
            mER.ERustfikt = mER.ERbrutto2 / mER.ERnetto2 * 100 - 100
        End If
        If mER.ERustproz > 0 Then
            mER.ERustfikt = mER.ERustproz
        End If

        'mit fiktivem Steuersatz errechnen
        Dim netto As Double
        Dim ust, brutto As Double
        If mER.ERrevCharge <> "J" Then
            If mER.ERnavs = 0 Then
                ' Backs net out of the payment, e.g. 119 / (100 + 19) * 100 = 100, then converts
                ' with the rate.
                netto = Runden(MathRound(mER.ERzahlbetrag / (100 + mER.ERustfikt) * 100 * wkurs, 2))
            Else
                ' A nonzero ERnavs takes net as payment minus ERust4 instead.
                netto = Runden(MathRound((mER.ERzahlbetrag - mER.ERust4) * wkurs, 2))
            End If
            brutto = Runden(MathRound(mER.ERzahlbetrag * wkurs, 2))
        Else
            ' With reverse charge the payment counts as net and the tax is added on top for gross.
            netto = Runden(MathRound(mER.ERzahlbetrag * wkurs, 2))
            brutto = Runden(MathRound((mER.ERzahlbetrag + mER.ERzahlbetrag * mER.ERustfikt / 100) * wkurs, 2))
        End If
        ' Tax is taken as the difference, so net plus tax always equals gross after rounding.
        ust = brutto - netto

        'Gewerke
        Dim mGEWERKE As New GEWERKE()
        mGEWERKE = mGEWERKE.Read_GEWERKE(mER.ERprojektnr, mER.ERbaulos, mER.ERgewgruppe, mER.ERgewerknr)
        mGEWERKE.GEWza_netto = mGEWERKE.GEWza_netto + netto
        mGEWERKE.GEWza_ust = mGEWERKE.GEWza_ust + ust
        mGEWERKE.GEWza_brutto = mGEWERKE.GEWza_brutto + brutto
        If mGEWERKE.Update_GEWERKE(mGEWERKE) = False Then
            Exit Sub
        End If

        'Wertvertrag
        If mER.ERwvnr > 0 Then
            Dim mWVERTRAG As New WVERTRAG()
            mWVERTRAG = mWVERTRAG.Read_WVERTRAG(mER.ERwvnr)
            If mER.ERrevCharge <> "J" Then
                If mER.ERnavs = 0 Then
                    ' Same net and gross split as above, but without the exchange rate.
                    mWVERTRAG.WVza_netto = mWVERTRAG.WVza_netto + Runden(MathRound(mER.ERzahlbetrag / (100 + mER.ERustfikt) * 100, 2))
                Else
                    mWVERTRAG.WVza_netto = mWVERTRAG.WVza_netto + Runden(MathRound(mER.ERzahlbetrag - mER.ERust4, 2))
                End If
                mWVERTRAG.WVza_brutto = mWVERTRAG.WVza_brutto + mER.ERzahlbetrag
            Else
                mWVERTRAG.WVza_brutto = mWVERTRAG.WVza_brutto + Runden(MathRound(mER.ERzahlbetrag + mER.ERzahlbetrag * mER.ERustfikt / 100, 2))
                mWVERTRAG.WVza_netto = mWVERTRAG.WVza_netto + mER.ERzahlbetrag
            End If
            If mWVERTRAG.Update_WVERTRAG(mWVERTRAG, "") = False Then
                Exit Sub
            End If
        End If

    End Sub

End Class
