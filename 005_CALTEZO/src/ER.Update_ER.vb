Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Public Class ER

    ''' <summary>
    ''' Saves the whole row matched by ERwvnr and ERposnr from mER. It first recomputes the status
    ''' fields, then adds the difference against the stored row to the GEWERKE totals and, when
    ''' ERwvnr is above 0, to the WVERTRAG totals. Last, it creates or updates the FIBU entry. It
    ''' returns False when the CheckAEDA test, the ER update, the GEWERKE update or the WVERTRAG
    ''' update fails, or on any runtime error. FIBU results are not checked.
    ''' </summary>
    Public Function Update_ER(ByVal mER As ER) As Boolean
        Dim tmpER As New ER
        Dim SQL As String
        Dim gNeeu, gNfreig As Double
        Dim cmd As OleDbCommand
        Dim netto As Double
        Dim gust As Double
        Dim Vzahlbetrag As Double

        ' A runtime error jumps to IntErr, which returns False. Writes done before the error stay
        ' in the database, so the ER row can be saved while the GEWERKE or WVERTRAG totals are
        ' not.
        On Error GoTo IntErr


        ' The stored row must be read before the UPDATE. Its old amounts, exchange rate and
        ' ERbezahlt are the baseline for every difference computed below.
        tmpER = tmpER.Read_ER(mER.ERwvnr, mER.ERposnr)
        ' When CheckAEDA returns False, nothing is written. The UPDATE below sets ERaeda to Now(),
        ' so every save changes the value this check compares against.
        If CheckAEDA(tmpER.mERaeda, mER.ERaeda) = False Then
            Return False
        End If

        ' Only "*" survives. Anything else, including Nothing (which VB compares as an empty
        ' string), becomes a single space.
        If mER.ERloek <> "*" Then mER.ERloek = " "

        ' Runs before any SQL text is built, so whatever it changes in mER is what gets written.
        Replace_Az(mER)


        Dim vorwkurs As Double
        Dim wkurs As Double
        Dim procode As String

        ' The last matching date wins because ERfbDatum is tested after ERfbDatum2. Example:
        ' PARKM6.x4 is "1", ERfbDatum2 is set and ERfbDatum is not, giving "1". If both dates are
        ' set, the result is "2". Dates not after 1/1/1900 count as unset. Any other option value
        ' leaves ERfbStatus as the caller sent it.
        Select Case PARKM6.x4
            Case "N"
                mER.ERfbStatus = "2"
            Case "J"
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


        ' Only a code of exactly two characters overrides the result above. Example: "2N" runs the
        ' date rule again, and its second character sets ERbuchkz to "9". Because "9" is not less
        ' than "2", the FIBU block at the end then does nothing.
        procode = A_BO.LadeCodebezeichnung_2("PROJEKTART", PROJEKT.GetF_PJprojektart(mER.ERprojektnr), "A")
        If Len(procode) = 2 Then

            ' Stored on the instance this method runs on, not on mER.
            p_ERpruf = procode.Substring(0, 1)

            ' Unlike the option switch above, "1" is not a case here, so that status stays.
            Select Case p_ERpruf
                Case "N"
                    mER.ERfbStatus = "2"
                Case "J"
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
            If procode.Substring(1, 1) = "N" Then mER.ERbuchkz = "9"
        End If

        ' vorwkurs is the rate the stored amounts were booked at. The new rate is written into mER
        ' so the UPDATE saves it. A rate change alone is enough to enter the difference block.
        vorwkurs = tmpER.ERwkurs
        mER.ERwkurs = GetWährungskurs(gPJwcd, mER.ERwcode, mER.EReindat)
        wkurs = mER.ERwkurs

        ' Derives the tax percentage from the second net and gross pair. Example: ERnetto2 100 and
        ' ERbrutto2 119 give 119/100*100-100 = 19. A zero ERnetto2 skips this to avoid dividing by
        ' zero, and a positive ERustproz then overrides either way. With neither, ERustfikt keeps
        ' the caller's value.
        If mER.ERnetto2 <> 0 Then
            mER.ERustfikt = CDbl((mER.ERbrutto2 / mER.ERnetto2 * 100) - 100)
        End If
        If mER.ERustproz > 0 Then
            mER.ERustfikt = CDbl(mER.ERustproz)
        End If
        ' Every column is rewritten from mER, with each value wrapped in gAZ and amounts passed
        ' through StrFld. ERaeda and ERaeuser come from Now() and gWinUser, not from mER.
        SQL = "UPDATE ER set "
        SQL = SQL & "ERwvnr = " & gAZ & mER.ERwvnr & gAZ
        SQL = SQL & ", ERposnr = " & gAZ & mER.ERposnr & gAZ
        SQL = SQL & ", ERprojektnr = " & gAZ & mER.ERprojektnr & gAZ
        SQL = SQL & ", ERbaulos = " & gAZ & mER.ERbaulos & gAZ
        SQL = SQL & ", ERgewgruppe = " & gAZ & mER.ERgewgruppe & gAZ
        SQL = SQL & ", ERgewerknr = " & gAZ & mER.ERgewerknr & gAZ
        SQL = SQL & ", ERprojektlfd = " & gAZ & mER.ERprojektlfd & gAZ
        SQL = SQL & ", ERadnr = " & gAZ & mER.ERadnr & gAZ
        SQL = SQL & ", ERrechnungsart = " & gAZ & mER.ERrechnungsart & gAZ
        SQL = SQL & ", EReavorlagennr = " & gAZ & mER.EReavorlagennr & gAZ
        SQL = SQL & ", ERerechnungsnr = " & gAZ & mER.ERerechnungsnr & gAZ
        SQL = SQL & ", ERdatum = " & gAZ & mER.ERdatum & gAZ
        SQL = SQL & ", ERnetto = " & gAZ & StrFld(mER.ERnetto) & gAZ
        SQL = SQL & ", ERustproz = " & gAZ & StrFld(mER.ERustproz) & gAZ
        SQL = SQL & ", ERust = " & gAZ & StrFld(mER.ERust) & gAZ
        SQL = SQL & ", ERbrutto = " & gAZ & StrFld(mER.ERbrutto) & gAZ
        SQL = SQL & ", ERskontotage1 = " & gAZ & mER.ERskontotage1 & gAZ
        SQL = SQL & ", ERskonto1 = " & gAZ & StrFld(mER.ERskonto1) & gAZ
        SQL = SQL & ", ERskontotage2 = " & gAZ & mER.ERskontotage2 & gAZ
        SQL = SQL & ", ERskonto2 = " & gAZ & StrFld(mER.ERskonto2) & gAZ
        SQL = SQL & ", ERzahlziel = " & gAZ & mER.ERzahlziel & gAZ
        SQL = SQL & ", ERfaellig = " & gAZ & mER.ERfaellig & gAZ
        SQL = SQL & ", ERfaellig2 = " & gAZ & mER.ERfaellig2 & gAZ
        SQL = SQL & ", ERnetto2 = " & gAZ & StrFld(mER.ERnetto2) & gAZ
        SQL = SQL & ", ERust2 = " & gAZ & StrFld(mER.ERust2) & gAZ
        SQL = SQL & ", ERbrutto2 = " & gAZ & StrFld(mER.ERbrutto2) & gAZ
        SQL = SQL & ", ERfbUser2 = " & gAZ & mER.ERfbUser2 & gAZ
        SQL = SQL & ", ERfbDatum2 = " & gAZ & mER.ERfbDatum2 & gAZ
        SQL = SQL & ", ERgeprueft = " & gAZ & mER.ERgeprueft & gAZ
        SQL = SQL & ", ERgeprueftam = " & gAZ & mER.ERgeprueftam & gAZ
        SQL = SQL & ", ERrueckbehalt = " & gAZ & StrFld(mER.ERrueckbehalt) & gAZ
        SQL = SQL & ", ERverrechnbetr = " & gAZ & StrFld(mER.ERverrechnbetr) & gAZ
        SQL = SQL & ", ERverrechnwv = " & gAZ & mER.ERverrechnwv & gAZ
        SQL = SQL & ", ERverrechnad = " & gAZ & mER.ERverrechnad & gAZ
        SQL = SQL & ", ERverrechnBem = " & gAZ & mER.ERverrechnBem & gAZ
        SQL = SQL & ", ERnetto3 = " & gAZ & StrFld(mER.ERnetto3) & gAZ
        SQL = SQL & ", ERust3 = " & gAZ & StrFld(mER.ERust3) & gAZ
        SQL = SQL & ", ERbrutto3 = " & gAZ & StrFld(mER.ERbrutto3) & gAZ
        SQL = SQL & ", ERnetto4 = " & gAZ & StrFld(mER.ERnetto4) & gAZ
        SQL = SQL & ", ERust4 = " & gAZ & StrFld(mER.ERust4) & gAZ
        SQL = SQL & ", ERbrutto4 = " & gAZ & StrFld(mER.ERbrutto4) & gAZ
        SQL = SQL & ", ERnetto5 = " & gAZ & StrFld(mER.ERnetto5) & gAZ
        SQL = SQL & ", ERust5 = " & gAZ & StrFld(mER.ERust5) & gAZ
        SQL = SQL & ", ERbrutto5 = " & gAZ & StrFld(mER.ERbrutto5) & gAZ
        SQL = SQL & ", ERnetto6 = " & gAZ & StrFld(mER.ERnetto6) & gAZ
        SQL = SQL & ", ERust6 = " & gAZ & StrFld(mER.ERust6) & gAZ
        SQL = SQL & ", ERbrutto6 = " & gAZ & StrFld(mER.ERbrutto6) & gAZ
        SQL = SQL & ", ERnetto7 = " & gAZ & StrFld(mER.ERnetto7) & gAZ
        SQL = SQL & ", ERust7 = " & gAZ & StrFld(mER.ERust7) & gAZ
        SQL = SQL & ", ERbrutto7 = " & gAZ & StrFld(mER.ERbrutto7) & gAZ
        SQL = SQL & ", ERzahlbetrag = " & gAZ & StrFld(mER.ERzahlbetrag) & gAZ
        SQL = SQL & ", ERdatbezahlt = " & gAZ & mER.ERdatbezahlt & gAZ
        SQL = SQL & ", ERbemerkung = " & gAZ & mER.ERbemerkung & gAZ
        SQL = SQL & ", ERgfnummer = " & gAZ & mER.ERgfnummer & gAZ
        SQL = SQL & ", ERgfnrpos = " & gAZ & mER.ERgfnrpos & gAZ
        SQL = SQL & ", ERstoreid = " & gAZ & mER.ERstoreid & gAZ
        SQL = SQL & ", ERgfnummer2 = " & gAZ & mER.ERgfnummer2 & gAZ
        SQL = SQL & ", ERgfnrpos2 = " & gAZ & mER.ERgfnrpos2 & gAZ
        SQL = SQL & ", ERstoreid2 = " & gAZ & mER.ERstoreid2 & gAZ
        SQL = SQL & ", ERstatus = " & gAZ & mER.ERstatus & gAZ
        SQL = SQL & ", EReindat = " & gAZ & mER.EReindat & gAZ
        SQL = SQL & ", ERbuchmon = " & gAZ & mER.ERbuchmon & gAZ
        SQL = SQL & ", ERfreidat = " & gAZ & mER.ERfreidat & gAZ
        SQL = SQL & ", ERfreivon = " & gAZ & mER.ERfreivon & gAZ
        SQL = SQL & ", ERdgnrchk  = " & gAZ & mER.ERdgnrchk & gAZ
        SQL = SQL & ", ERwcode = " & gAZ & mER.ERwcode & gAZ
        SQL = SQL & ", ERwkurs  = " & gAZ & StrFld(mER.ERwkurs) & gAZ
        SQL = SQL & ", ERprfrist = " & gAZ & mER.ERprfrist & gAZ
        SQL = SQL & ", ERebStatus = " & gAZ & mER.ERebStatus & gAZ
        SQL = SQL & ", ERebDatum = " & gAZ & mER.ERebDatum & gAZ
        SQL = SQL & ", ERfbStatus = " & gAZ & mER.ERfbStatus & gAZ
        SQL = SQL & ", ERfbDatum = " & gAZ & mER.ERfbDatum & gAZ
        SQL = SQL & ", ERfbUser = " & gAZ & mER.ERfbUser & gAZ
        SQL = SQL & ", ERrevCharge = " & gAZ & mER.ERrevCharge & gAZ
        SQL = SQL & ", ERbuchkz  = " & gAZ & mER.ERbuchkz & gAZ
        ' The only value not wrapped in gAZ.
        SQL = SQL & ", ERbezahlt = " & mER.Erbezahlt
        SQL = SQL & ", ERzavis = " & gAZ & mER.ERzavis & gAZ
        SQL = SQL & ", ER1net = " & gAZ & StrFld(mER.ER1net) & gAZ
        SQL = SQL & ", ER1ust= " & gAZ & StrFld(mER.ER1ust) & gAZ
        SQL = SQL & ", ER2net = " & gAZ & StrFld(mER.ER2net) & gAZ
        SQL = SQL & ", ER2ust= " & gAZ & StrFld(mER.ER2ust) & gAZ
        SQL = SQL & ", ERustfikt= " & gAZ & StrFld(mER.ERustfikt) & gAZ
        SQL = SQL & ", ERnavs= " & gAZ & StrFld(mER.ERnavs) & gAZ
        SQL = SQL & ", ERrrBrutto = " & gAZ & StrFld(mER.ERrrBrutto) & gAZ
        SQL = SQL & ", ERrlNetto = " & gAZ & StrFld(mER.ERrlNetto) & gAZ
        SQL = SQL & ", ERrlUst = " & gAZ & StrFld(mER.ERrlUst) & gAZ
        SQL = SQL & ", ERrlBrutto = " & gAZ & StrFld(mER.ERrlBrutto) & gAZ
        SQL = SQL & ", ERskNetto = " & gAZ & StrFld(mER.ERskNetto) & gAZ
        SQL = SQL & ", ERskUst = " & gAZ & StrFld(mER.ERskUst) & gAZ
        SQL = SQL & ", ERskBrutto = " & gAZ & StrFld(mER.ERskBrutto) & gAZ
        SQL = SQL & ", ERhrBrutto = " & gAZ & StrFld(mER.ERhrBrutto) & gAZ
        SQL = SQL & ", ERarknr = " & gAZ & StrFld(mER.ERarknr) & gAZ
        SQL = SQL & ", ERloek = " & gAZ & mER.ERloek & gAZ
        SQL = SQL & ", ERaeda = " & gAZ & Now() & gAZ
        SQL = SQL & ", ERaeuser = " & gAZ & gWinUser & gAZ
        SQL = SQL & ", ERerda = " & gAZ & mER.ERerda & gAZ
        SQL = SQL & ", EReruser = " & gAZ & mER.EReruser & gAZ

        ' The key values are also in the SET list above, unchanged, so the row keeps its keys.
        SQL = SQL & "  WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr

        cmd = New OleDbCommand(SQL, gCnn)

        ' On failure, no totals have been touched yet.
        If OleCommand(cmd, "ER") = False Then
            Return False
        End If


        ' GEWERKE Zahlungsausgang addieren
        If tmpER.ERbrutto4 <> mER.ERbrutto4 Or tmpER.ERzahlbetrag <> mER.ERzahlbetrag Or (PARKM1.x6 = "2" And tmpER.Erbezahlt <> mER.Erbezahlt) Or vorwkurs <> wkurs Then
            ' Entered when ERbrutto4, ERzahlbetrag or the rate changed, or when ERbezahlt changed
            ' while PARKM1.x6 is "2". Each side is converted at its own rate and rounded to two
            ' places before subtracting. Example: old ERnetto4 100 at 1.0 and new 120 at 1.1 give
            ' 132.00 - 100.00 = 32.00 added to the invoice totals.
            netto = Runden(MathRound(mER.ERnetto4 * wkurs, 2) - MathRound(tmpER.ERnetto4 * vorwkurs, 2))
            gust = Runden(MathRound(mER.ERust4 * wkurs, 2) - MathRound(tmpER.ERust4 * vorwkurs, 2))
            gNfreig = Runden(MathRound(mER.ERnavs * wkurs, 2) - MathRound(tmpER.ERnavs * vorwkurs, 2))
            '*************die Anteile für Bauzeitenplan****************************************
            If PARKM1.x6 = "1" Or mER.Erbezahlt = tmpER.Erbezahlt Then
                If mER.ERrevCharge <> "J" Then
                    If mER.ERnavs = 0 Then
                        gNeeu = Runden(MathRound(((mER.ERzahlbetrag / (100 + mER.ERustfikt) * 100) * wkurs), 2) - MathRound(((tmpER.ERzahlbetrag / (100 + tmpER.ERustfikt) * 100) * vorwkurs), 2))
                        Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag * wkurs), 2) - MathRound((tmpER.ERzahlbetrag * vorwkurs), 2))
                    Else
                        ' With ERnavs set, the net payment is the gross difference minus the
                        ' ERust4 difference already held in gust.
                        Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag * wkurs), 2) - MathRound((tmpER.ERzahlbetrag * vorwkurs), 2))
                        gNeeu = Vzahlbetrag - gust
                    End If
                Else
                    ' For reverse charge "J", ERzahlbetrag is taken as net and tax is added on
                    ' top. Example at rate 1: 100 with ERustfikt 19 gives gNeeu 100 and
                    ' Vzahlbetrag 119.
                    gNeeu = Runden(MathRound(mER.ERzahlbetrag * wkurs, 2) - MathRound(tmpER.ERzahlbetrag * vorwkurs, 2))
                    Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag + (mER.ERzahlbetrag * mER.ERustfikt) / 100) * wkurs, 2) - MathRound((tmpER.ERzahlbetrag + (tmpER.ERzahlbetrag * tmpER.ERustfikt) / 100) * vorwkurs, 2))

                End If
                gNfreig = Vzahlbetrag - gNeeu
            End If

            ' When ERbezahlt flips under PARKM1.x6 "2", whole amounts are posted instead of
            ' differences. A non-zero ERbezahlt adds the new payment, and zero takes back the old
            ' one with a negative sign. Both use the current rate wkurs, and the reverse-charge
            ' test reads mER even when the amounts come from tmpER.
            If PARKM1.x6 = "2" And mER.Erbezahlt <> tmpER.Erbezahlt Then ' Für bezahlt bei Lieferdatum
                If mER.Erbezahlt <> 0 Then
                    If mER.ERrevCharge <> "J" Then
                        If mER.ERnavs = 0 Then
                            gNeeu = Runden(MathRound(((mER.ERzahlbetrag / (100 + mER.ERustfikt) * 100) * wkurs), 2))
                            Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag * wkurs), 2))
                        Else
                            Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag * wkurs), 2))
                            gNeeu = Vzahlbetrag - Runden(MathRound(mER.ERust4 * wkurs, 2))

                        End If
                    Else
                        gNeeu = Runden(MathRound(mER.ERzahlbetrag * wkurs, 2))
                        Vzahlbetrag = Runden(MathRound((mER.ERzahlbetrag + (mER.ERzahlbetrag * mER.ERustfikt) / 100) * wkurs, 2))
                    End If
                End If
                If mER.Erbezahlt = 0 Then
                    ' Stornozahlung
                    If mER.ERrevCharge <> "J" Then
                        If tmpER.ERnavs = 0 Then
                            gNeeu = Runden(MathRound(((tmpER.ERzahlbetrag / (100 + tmpER.ERustfikt) * 100) * wkurs), 2) * -1)
                            Vzahlbetrag = Runden(MathRound((tmpER.ERzahlbetrag * wkurs), 2) * -1)
                        Else
                            Vzahlbetrag = Runden(MathRound((tmpER.ERzahlbetrag * wkurs), 2) * -1)
                            ' Subtracting a negative tax gives the negative net. Example: -119 -
                            ' (-19) = -100.
                            gNeeu = Vzahlbetrag - Runden(MathRound(tmpER.ERust4 * wkurs, 2) * -1)

                        End If
                    Else
                        gNeeu = Runden(MathRound(tmpER.ERzahlbetrag * wkurs, 2) * -1)
                        Vzahlbetrag = Runden(MathRound((tmpER.ERzahlbetrag + (tmpER.ERzahlbetrag * tmpER.ERustfikt) / 100) * wkurs, 2) * -1)
                    End If
                End If
                gNfreig = Vzahlbetrag - gNeeu
            End If


            ' The trade row is found with the stored row's keys (tmpER), so if mER moved the
            ' invoice to other keys, the differences still go to the old trade.
            Dim zgew As New GEWERKE
            zgew = zgew.Read_GEWERKE(tmpER.ERprojektnr, tmpER.ERbaulos, tmpER.ERgewgruppe, tmpER.ERgewerknr)
            ' For "HR", the invoice totals are skipped but the payment totals below are still
            ' updated. Gross is recomputed as net plus tax instead of adding a gross difference.
            If tmpER.ERrechnungsart <> "HR" Then
                zgew.GEWre_netto = CDbl(zgew.GEWre_netto) + netto
                zgew.GEWre_ust = CDbl(zgew.GEWre_ust) + gust
                zgew.GEWre_brutto = zgew.GEWre_netto + zgew.GEWre_ust
            End If
            zgew.GEWza_netto = zgew.GEWza_netto + gNeeu
            zgew.GEWza_ust = zgew.GEWza_ust + gNfreig
            zgew.GEWza_brutto = zgew.GEWza_brutto + Vzahlbetrag
            ' With no contract number, the invoice difference is also added to the vs, vp and pr
            ' totals of the trade row.
            If mER.ERwvnr = 0 Then
                zgew.GEWvs_netto = zgew.GEWvs_netto + netto
                zgew.GEWvs_ust = zgew.GEWvs_ust + gust
                zgew.GEWvs_brutto = zgew.GEWvs_netto + zgew.GEWvs_ust

                zgew.GEWvp_netto = zgew.GEWvp_netto + netto
                zgew.GEWvp_ust = zgew.GEWvp_ust + gust
                zgew.GEWvp_brutto = zgew.GEWvp_netto + zgew.GEWvp_ust

                zgew.GEWpr_netto = zgew.GEWpr_netto + netto
                zgew.GEWpr_ust = zgew.GEWpr_ust + gust
                zgew.GEWpr_brutto = zgew.GEWpr_netto + zgew.GEWpr_ust
            End If

            ' A False here leaves the ER row already updated.
            If zgew.Update_GEWERKE(zgew) = False Then Return False
            '******************************************************************************
            ' WVERTRAG Zahlungsausgang addieren
            If mER.ERwvnr > 0 Then
                Dim tmp As New WVERTRAG
                tmp = tmp.Read_WVERTRAG(mER.ERwvnr)
                If tmpER.ERrechnungsart <> "HR" Then
                    ' The gross change is built from the net and tax differences, not from the
                    ' ERbrutto4 values.
                    tmp.WVre_netto = tmp.WVre_netto + mER.ERnetto4 - tmpER.ERnetto4
                    tmp.WVre_brutto = tmp.WVre_brutto + (mER.ERnetto4 - tmpER.ERnetto4) + (mER.ERust4 - tmpER.ERust4)
                End If

                ' Same split as for the trade totals: differences when payment status is unchanged
                ' or PARKM1.x6 is "1", whole amounts when it flips under "2".
                If PARKM1.x6 = "1" Or tmpER.Erbezahlt = mER.Erbezahlt Then
                    If mER.ERrevCharge <> "J" Then
                        If mER.ERnavs = 0 Then
                            tmp.WVza_netto = tmp.WVza_netto + Runden(MathRound(((mER.ERzahlbetrag / (100 + mER.ERustfikt)) * 100), 2) - MathRound(((tmpER.ERzahlbetrag / (100 + tmpER.ERustfikt)) * 100), 2))

                        Else
                            tmp.WVza_netto = tmp.WVza_netto + Runden(MathRound(((mER.ERzahlbetrag - mER.ERust4)), 2) - MathRound(((tmpER.ERzahlbetrag - tmpER.ERust4)), 2))
                        End If
                        ' Without reverse charge, ERzahlbetrag is gross, so its plain difference
                        ' goes to the gross total.
                        tmp.WVza_brutto = tmp.WVza_brutto + mER.ERzahlbetrag - tmpER.ERzahlbetrag
                    Else
                        tmp.WVza_brutto = tmp.WVza_brutto + Runden(MathRound(mER.ERzahlbetrag + (mER.ERzahlbetrag * mER.ERustfikt) / 100, 2) - MathRound(tmpER.ERzahlbetrag + (tmpER.ERzahlbetrag * tmpER.ERustfikt) / 100, 2))
                        ' With reverse charge, ERzahlbetrag is net, so the plain difference goes
                        ' to the net total and gross gets the tax added.
                        tmp.WVza_netto = tmp.WVza_netto + mER.ERzahlbetrag - tmpER.ERzahlbetrag
                    End If

                End If

                If PARKM1.x6 = "2" And mER.Erbezahlt <> tmpER.Erbezahlt Then ' Für bezahlt bei Lieferdatum
                    If mER.Erbezahlt <> 0 Then
                        If mER.ERrevCharge <> "J" Then
                            If mER.ERnavs = 0 Then
                                tmp.WVza_netto = tmp.WVza_netto + Runden(MathRound(((mER.ERzahlbetrag / (100 + mER.ERustfikt)) * 100), 2))
                            Else
                                tmp.WVza_netto = tmp.WVza_netto + MathRound(((mER.ERzahlbetrag - mER.ERust4)), 2)
                            End If
                            tmp.WVza_brutto = tmp.WVza_brutto + mER.ERzahlbetrag
                        Else
                            tmp.WVza_brutto = tmp.WVza_brutto + Runden(MathRound(mER.ERzahlbetrag + (mER.ERzahlbetrag * mER.ERustfikt) / 100, 2))
                            tmp.WVza_netto = tmp.WVza_netto + mER.ERzahlbetrag
                        End If
                    End If
                    If mER.Erbezahlt = 0 Then
                        'Stornorechnung
                        If mER.ERrevCharge <> "J" Then
                            If tmpER.ERnavs = 0 Then
                                tmp.WVza_netto = tmp.WVza_netto + Runden(MathRound(((tmpER.ERzahlbetrag / (100 + tmpER.ERustfikt)) * 100), 2) * -1)
                            Else
                                tmp.WVza_netto = tmp.WVza_netto + Runden(MathRound(((tmpER.ERzahlbetrag - tmpER.ERust4)), 2) * -1)
                            End If
                            ' Takes back the old gross payment in full.
                            tmp.WVza_brutto = tmp.WVza_brutto + tmpER.ERzahlbetrag * -1
                        Else
                            tmp.WVza_brutto = tmp.WVza_brutto + Runden(MathRound(tmpER.ERzahlbetrag + (tmpER.ERzahlbetrag * tmpER.ERustfikt) / 100, 2) * -1)
                            tmp.WVza_netto = tmp.WVza_netto + tmpER.ERzahlbetrag * -1

                        End If

                    End If
                End If
                ' A False here leaves the ER and GEWERKE changes in place.
                If tmp.Update_WVERTRAG(tmp, "") = False Then Return False
            End If


        End If

        ' The comparison is on strings, so "0", "1" and an empty code qualify, while "2" and "9"
        ' do not. Unlike Update_ER_GF, there is no separate branch for "2".
        If PARFB1.x4 = "J" And mER.ERbuchkz < "2" Then

            Dim tmpFIBU As New FIBU
            With tmpFIBU
                .FIBkzEA = "E"
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
            End With
            ' The lookup uses the invoice number, position and kind "E". Nothing means no entry
            ' yet, which leads to the insert branch.
            tmpFIBU = tmpFIBU.Read_FIBU(tmpFIBU)

            If Not tmpFIBU Is Nothing Then

                tmpFIBU.FIBprojektnr = mER.ERprojektnr
                ' The ERgfnummer check runs second, so a zero there forces "0" even when the
                ' status is "2". If neither applies, the existing FIBgebucht is kept.
                If mER.ERfbStatus = "2" Then tmpFIBU.FIBgebucht = "1"
                If mER.ERgfnummer = 0 Then
                    tmpFIBU.FIBgebucht = "0"
                End If
                ' The result is not checked, so a failed FIBU write still ends in True.
                tmpFIBU.Update_FIBU(tmpFIBU)


            Else
                tmpFIBU = New FIBU
                With tmpFIBU
                    ' A fresh id is taken only here. FIBsaldo is set only when inserting, never
                    ' when updating.
                    .FIBid = GetNewRecordID("FIB")
                    .FIBkzEA = "E"
                    .FIBprojektnr = mER.ERprojektnr
                    .FIBvertragsnr = 0
                    .FIBarechnungsnr = 0
                    .FIBrechnungsnr = mER.ERwvnr
                    .FIBposnr = mER.ERposnr
                    .FIBadnr = mER.ERadnr
                    .FIBadnr2 = 0
                    If mER.ERfbStatus = "2" Then .FIBgebucht = "1"
                    If mER.ERgfnummer = 0 Then
                        .FIBgebucht = "0"
                    End If
                    .FIBsaldo = mER.ERzahlbetrag
                    Call tmpFIBU.Insert_FIBU(tmpFIBU)
                End With
            End If

        End If
        ' Returning here keeps a successful run from falling into the error handler below.
        Return True

IntErr:
        ' Shows the error number and text, then reports failure. Work committed before the error
        ' is not undone.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER")
        Return False

    End Function


End Class
