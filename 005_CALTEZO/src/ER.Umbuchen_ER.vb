' Moves, copies or re-templates an incoming invoice record between project trades, depending on
' the mode string passed to Umbuchen_ER. In "Umbuchen" mode, the invoice's converted amounts are
' taken off the totals of the trade it currently belongs to and added to the target trade. Any
' linked business case is then removed, and the invoice row is re-keyed with a parameterized
' UPDATE. "Kopieren", "Honorar" and "Vorlage" instead insert a new invoice position under the
' target keys with payment and approval fields cleared. The first two of these also copy its
' retention rows.
Imports System.Data.OleDb
Imports GCON
Partial Public Class ER

    ''' <summary>
    ''' Returns True only when a handled mode completes; user cancel, failed saves, runtime errors
    ''' and any nModus other than the four handled strings give False. The copy modes overwrite
    ''' mER's fields in place before inserting it, so afterwards the caller's object no longer
    ''' describes the original invoice.
    ''' </summary>
    Public Function Umbuchen_ER(ByVal nModus As String, ByVal mER As ER, ByVal nProjektnr As Long, ByVal nBaulos As String, ByVal nGewgruppe As String, ByVal nGewerknr As String) As Boolean

        ' Any runtime error, such as a failed CDbl conversion or a Nothing trade, jumps to
        ' Err_Renamen, which shows the error and returns False.
        On Error GoTo Err_Renamen
        Dim mCMD As OleDbCommand
        Dim mStrSQL As String
        Dim mReNetto As Double
        Dim mReNett As Double
        Dim mReMwst As Double
        Dim mReSkonto As Double
        Dim mZahlbetrag As Double
        Dim nKurs As Double
        Dim mReNettoEUR As Double
        Dim mReMwstEUR As Double
        Dim mReBruttoEUR As Double
        Dim mReSkontoEUR As Double
        Dim mZahlbetragEUR As Double
        Dim mrerechnungsart As String

        Select Case nModus
            Case "Umbuchen"

                ' A nonzero ERgfnummer marks an existing business case that may be deleted further
                ' down, so the user can cancel here before any trade total is touched.
                If mER.ERgfnummer <> 0 Then
                    If MsgBox("Vorhandener Freigabebeleg wird gelöscht" & vbCrLf & "und muss neu erstellt werden.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Rechnung umbuchen") = MsgBoxResult.Cancel Then
                        Return False
                    End If
                End If

                mrerechnungsart = mER.ERrechnungsart
                mReNett = CDbl(mER.ERnetto4)
                mReMwst = CDbl(mER.ERust4)
                ' Splits the payment into net and tax using ERustfikt. Normal case: zahlbetrag 119
                ' at 19 gives 119/119*100 = 100.00 net and mReSkonto 19.00. Reverse charge treats
                ' the payment as net: 100 at 19 gives mZahlbetrag 119.00 and mReSkonto 19.00.
                If mER.ERrevCharge <> "J" Then
                    mReNetto = Runden(syFunktionen.MathRound((CDbl(mER.ERzahlbetrag) / (100 + mER.ERustfikt)) * 100, 2))
                    mZahlbetrag = CDbl(mER.ERzahlbetrag)
                    mReSkonto = mZahlbetrag - mReNetto
                Else
                    mReNetto = CDbl(mER.ERzahlbetrag)
                    mZahlbetrag = Runden(mReNetto + syFunktionen.MathRound(CDbl(mER.ERzahlbetrag) * mER.ERustfikt / 100, 2))
                    mReSkonto = mZahlbetrag - mReNetto
                End If
                ' Invoice figures come from ERnetto4 and ERust4, and payment figures from the
                ' split above. mZahlbetragEUR holds the net payment, mReSkontoEUR its tax share
                ' and mReBruttoEUR the gross; at rate 1.0 the 119 example gives 100.00, 19.00 and
                ' 119.00.
                nKurs = CDbl(mER.ERwkurs)
                mReNettoEUR = Runden(syFunktionen.MathRound(CDbl(mER.ERnetto4) * nKurs, 2))
                mReMwstEUR = Runden(syFunktionen.MathRound(CDbl(mER.ERust4) * nKurs, 2))
                mZahlbetragEUR = Runden(syFunktionen.MathRound(mReNetto * nKurs, 2))
                mReBruttoEUR = Runden(syFunktionen.MathRound(mZahlbetrag * nKurs, 2))
                mReSkontoEUR = Runden(syFunktionen.MathRound((mZahlbetrag - mReNetto) * nKurs, 2))

                Dim nGewerk As GEWERKE = New GEWERKE
                ' The source trade is read with the invoice's current keys, which are only
                ' replaced by the UPDATE at the end.
                nGewerk = nGewerk.Read_GEWERKE(mER.ERprojektnr, mER.ERbaulos, mER.ERgewgruppe, mER.ERgewerknr)
                If Not nGewerk Is Nothing Then
                    ' Invoices of type HR are kept out of the invoiced (re) totals, so those stay
                    ' untouched; the vs, vp and pr totals are reduced for every type.
                    If mrerechnungsart <> "HR" Then
                        nGewerk.GEWre_netto = CDbl(nGewerk.GEWre_netto) - mReNettoEUR
                        nGewerk.GEWre_ust = CDbl(nGewerk.GEWre_ust) - mReMwstEUR
                        nGewerk.GEWre_brutto = nGewerk.GEWre_netto + nGewerk.GEWre_ust
                    End If
                    ' And binds tighter than Or, so this runs when x6 is "1", or when x6 is "2"
                    ' and the invoice is marked paid; the same test guards the matching addition
                    ' below.
                    If PARKM1.x6 = "1" Or PARKM1.x6 = "2" And mER.Erbezahlt <> 0 Then
                        nGewerk.GEWza_netto = CDbl(nGewerk.GEWza_netto) - mZahlbetragEUR
                        nGewerk.GEWza_ust = CDbl(nGewerk.GEWza_ust) - mReSkontoEUR
                        ' The paid gross is reduced directly by mReBruttoEUR, not rebuilt from net
                        ' plus tax like the other gross fields.
                        nGewerk.GEWza_brutto = CDbl(nGewerk.GEWza_brutto) - mReBruttoEUR
                    End If
                    nGewerk.GEWvs_netto = CDbl(nGewerk.GEWvs_netto) - mReNettoEUR
                    nGewerk.GEWvs_ust = CDbl(nGewerk.GEWvs_ust) - mReMwstEUR
                    nGewerk.GEWvs_brutto = nGewerk.GEWvs_netto + nGewerk.GEWvs_ust

                    nGewerk.GEWvp_netto = CDbl(nGewerk.GEWvp_netto) - mReNettoEUR
                    nGewerk.GEWvp_ust = CDbl(nGewerk.GEWvp_ust) - mReMwstEUR
                    nGewerk.GEWvp_brutto = nGewerk.GEWvp_netto + nGewerk.GEWvp_ust

                    nGewerk.GEWpr_netto = CDbl(nGewerk.GEWpr_netto) - mReNettoEUR
                    nGewerk.GEWpr_ust = CDbl(nGewerk.GEWpr_ust) - mReMwstEUR
                    nGewerk.GEWpr_brutto = nGewerk.GEWpr_netto + nGewerk.GEWpr_ust

                    ' Nothing has been saved yet, so leaving here returns False with both trades
                    ' unchanged. A missing target trade leaves here too, before the reduced totals
                    ' are saved.
                    If nGewerk.Read_GEWERKE(nProjektnr, nBaulos, nGewgruppe, nGewerknr) Is Nothing OrElse Not nGewerk.Update_GEWERKE(nGewerk) Then
                        Exit Function
                    End If
                End If

                ' When the source trade was not found, an empty GEWERKE is created only to call
                ' Read_GEWERKE on it.
                If nGewerk Is Nothing Then
                    nGewerk = New GEWERKE
                End If
                ' This replaces the source object with the target trade. If the target is missing,
                ' the next member access raises an error that ends in Err_Renamen.
                nGewerk = nGewerk.Read_GEWERKE(nProjektnr, nBaulos, nGewgruppe, nGewerknr)
                ' The additions use ERnetto4 and ERust4 times ERwkurs, the same products that were
                ' subtracted from the source.
                If mER.ERrechnungsart <> "HR" Then
                    nGewerk.GEWre_netto = CDbl(nGewerk.GEWre_netto) + Runden(GCON.syFunktionen.MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
                    nGewerk.GEWre_ust = CDbl(nGewerk.GEWre_ust) + Runden(GCON.syFunktionen.MathRound(mER.ERust4 * mER.ERwkurs, 2))
                    nGewerk.GEWre_brutto = nGewerk.GEWre_netto + nGewerk.GEWre_ust
                End If

                If PARKM1.x6 = "1" Or PARKM1.x6 = "2" And mER.Erbezahlt <> 0 Then
                    ' The paid split here uses ERustproz, while the source side used ERustfikt.
                    ' Example: zahlbetrag 119, ERustproz 19, rate 1 adds 100.00 net and 119 -
                    ' 100.00 = 19.00 tax.
                    If mER.ERrevCharge <> "J" Then
                        nGewerk.GEWza_netto = CDbl(nGewerk.GEWza_netto) + Runden(GCON.syFunktionen.MathRound(((mER.ERzahlbetrag / (100 + mER.ERustproz)) * 100) * mER.ERwkurs, 2))
                        nGewerk.GEWza_ust = CDbl(nGewerk.GEWza_ust) + Runden(GCON.syFunktionen.MathRound((mER.ERzahlbetrag - syFunktionen.MathRound(((mER.ERzahlbetrag / (100 + mER.ERustproz)) * 100), 2)) * mER.ERwkurs, 2))
                        nGewerk.GEWza_brutto = nGewerk.GEWza_netto + nGewerk.GEWza_ust
                    Else
                        ' For reverse charge the payment counts as net: 100 at 19 adds 100.00 net
                        ' and 19.00 tax.
                        nGewerk.GEWza_netto = CDbl(nGewerk.GEWza_netto) + Runden(GCON.syFunktionen.MathRound(mER.ERzahlbetrag * mER.ERwkurs, 2))
                        nGewerk.GEWza_ust = CDbl(nGewerk.GEWza_ust) + Runden(GCON.syFunktionen.MathRound(((mER.ERzahlbetrag * mER.ERustproz) / 100) * mER.ERwkurs, 2))
                        nGewerk.GEWza_brutto = nGewerk.GEWza_netto + nGewerk.GEWza_ust
                    End If
                End If

                nGewerk.GEWvs_netto = CDbl(nGewerk.GEWvs_netto) + Runden(GCON.syFunktionen.MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
                nGewerk.GEWvs_ust = CDbl(nGewerk.GEWvs_ust) + Runden(GCON.syFunktionen.MathRound(mER.ERust4 * mER.ERwkurs, 2))
                nGewerk.GEWvs_brutto = nGewerk.GEWvs_netto + nGewerk.GEWvs_ust

                nGewerk.GEWvp_netto = CDbl(nGewerk.GEWvp_netto) + Runden(GCON.syFunktionen.MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
                nGewerk.GEWvp_ust = CDbl(nGewerk.GEWvp_ust) + Runden(GCON.syFunktionen.MathRound(mER.ERust4 * mER.ERwkurs, 2))
                nGewerk.GEWvp_brutto = nGewerk.GEWvp_netto + nGewerk.GEWvp_ust

                nGewerk.GEWpr_netto = CDbl(nGewerk.GEWpr_netto) + Runden(GCON.syFunktionen.MathRound(mER.ERnetto4 * mER.ERwkurs, 2))
                nGewerk.GEWpr_ust = CDbl(nGewerk.GEWpr_ust) + Runden(GCON.syFunktionen.MathRound(mER.ERust4 * mER.ERwkurs, 2))
                nGewerk.GEWpr_brutto = nGewerk.GEWpr_netto + nGewerk.GEWpr_ust

                ' The source trade is already saved at this point, so a False here leaves its
                ' reduced totals in place without the target increase.
                If Not nGewerk.Update_GEWERKE(nGewerk) Then
                    Exit Function
                End If

                ' Unless ERbuchkz is "2", the business case is deleted and the release and check
                ' fields are reset and saved, so approval has to be redone. For "2" they stay as
                ' they are, and the user is told at the end to inform accounting.
                If mER.ERbuchkz <> "2" Then
                    Call A_BO.Geschäftsfall_löschen(mER.ERgfnummer, 0)
                    mER.ERfreidat = Nothing
                    mER.ERfreivon = Nothing
                    mER.ERstoreid = 0
                    mER.ERgfnummer = 0
                    mER.ERgfnrpos = 0
                    mER.ERgeprueftam = Nothing
                    mER.ERfbDatum2 = Nothing
                    mER.ERfbDatum = Nothing
                    mER.ERbuchkz = ""

                    Call mER.Update_ER_GF(mER)
                End If

                ' Only the four key columns and the change stamp are rewritten. ERwvnr and ERposnr
                ' identify the row and are concatenated into the text.
                mStrSQL = "UPDATE ER set ERprojektnr = ?"
                mStrSQL = mStrSQL & ", ERbaulos = ?"
                mStrSQL = mStrSQL & ", ERgewgruppe = ?"
                mStrSQL = mStrSQL & ", ERgewerknr = ?"
                mStrSQL = mStrSQL & ", ERaeda = ?, ERaeuser = ?"
                mStrSQL = mStrSQL & "  WHERE ERwvnr = " & mER.ERwvnr
                mStrSQL = mStrSQL & " AND ERposnr = " & mER.ERposnr

                ' OleDb binds ? placeholders by position, so the AddWithValue order must match the
                ' SET list; the @ names play no part in matching. If(x, "") stores an empty string
                ' for Nothing.
                mCMD = New OleDbCommand(mStrSQL, gCnn)
                mCMD.Parameters.AddWithValue("@ERprojektnr", nProjektnr)
                mCMD.Parameters.AddWithValue("@ERbaulos", If(nBaulos, ""))
                mCMD.Parameters.AddWithValue("@ERgewgruppe", If(nGewgruppe, ""))
                mCMD.Parameters.AddWithValue("@ERgewerknr", If(nGewerknr, ""))
                ' The change date is stored as text in the current culture's date format.
                mCMD.Parameters.AddWithValue("@ERaeda", CStr(Now))
                mCMD.Parameters.AddWithValue("@ERaeuser", If(gWinUser, ""))
                ' A failed UPDATE returns False after both trades and the business case have
                ' already been changed.
                If Not OleCommand(mCMD, "ER") Then
                    Return False
                End If
                If mER.ERbuchkz = "2" Then
                    MsgBox("Rechnung war bereits gebucht!" & vbCrLf & "Bitte Rechnungswesen über Umbuchung informieren", MsgBoxStyle.Information, "Rechnung umbuchen")
                End If

                Return True
            ' The retentions are loaded while ERposnr still holds the original position, because
            ' the filter needs it.
            Case "Kopieren"
                Dim mER_EINBEHALTE As ER_EINBEHALTE
                Dim mER_EINBEHALTEListe As ER_EINBEHALTEListe = New ER_EINBEHALTEListe
                mER_EINBEHALTEListe.Load_ER_EINBEHALTE_Liste("", "WHERE EREwvnr = " & mER.ERwvnr & " AND EREposnr = " & mER.ERposnr)

                mER.ERprojektnr = nProjektnr
                mER.ERbaulos = nBaulos
                mER.ERgewgruppe = nGewgruppe
                mER.ERgewerknr = nGewerknr

                ' A fresh position number from ER_GetPosnr(0) under the same ERwvnr makes the
                ' insert a new row. ERarknr is reset only in this mode.
                mER.ERposnr = A_BO.ER_GetPosnr(0)
                mER.ERgfnummer = 0
                mER.ERgfnrpos = 0
                mER.Erbezahlt = 0
                mER.ERdatbezahlt = Nothing
                mER.ERzahlbetrag = Nothing
                mER.ERebDatum = Nothing
                mER.ERebStatus = Nothing
                mER.ERfbDatum = Nothing
                mER.ERfbDatum2 = Nothing
                mER.ERgeprueftam = Nothing
                mER.ERfbStatus = Nothing
                mER.ERfreidat = Nothing
                mER.ERfreivon = Nothing
                mER.ERprojektlfd = 0
                mER.ERstoreid = 0
                mER.ERbuchkz = Nothing
                mER.ERarknr = 0

                ' The copied retentions are walked with 1-based indexes. Each one is re-keyed to
                ' the new position before it is inserted.
                mER.Insert_ER(mER)
                If mER_EINBEHALTEListe.Count_ER_EINBEHALTE > 0 Then
                    For ee = 1 To mER_EINBEHALTEListe.Count_ER_EINBEHALTE
                        mER_EINBEHALTE = New ER_EINBEHALTE
                        mER_EINBEHALTE = mER_EINBEHALTEListe.Get_ER_EINBEHALTE(ee)
                        mER_EINBEHALTE.EREposnr = mER.ERposnr
                        mER_EINBEHALTE.Insert_ER_EINBEHALTE(mER_EINBEHALTE)

                    Next
                End If
                Return True
            Case "Honorar"
                Dim mER_EINBEHALTE As ER_EINBEHALTE = New ER_EINBEHALTE
                Dim mER_EINBEHALTEListe As ER_EINBEHALTEListe = New ER_EINBEHALTEListe
                ' Retentions with abzugsart 'ZS' are left out of the copy.
                mER_EINBEHALTEListe.Load_ER_EINBEHALTE_Liste("", "WHERE EREwvnr = " & mER.ERwvnr & " AND EREposnr = " & mER.ERposnr & " AND EREabzugsart<>'ZS'")

                mER.ERprojektnr = nProjektnr
                mER.ERbaulos = nBaulos
                mER.ERgewgruppe = nGewgruppe
                mER.ERgewerknr = nGewerknr

                mER.ERposnr = A_BO.ER_GetPosnr(0)

                ' This retention refers back to the original invoice by number and date, with
                ' ERnetto2 as its amount. It must be built before ERdatum and ERerechnungsnr are
                ' cleared below, since its text uses them. Trim covers only the prefix and number
                ' part.
                mER_EINBEHALTE = New ER_EINBEHALTE
                With mER_EINBEHALTE
                    .EREwvnr = mER.ERwvnr
                    .EREposnr = mER.ERposnr
                    .EREeavorlagenr = "*"
                    .EREeanr = 999
                    .EREprojektnr = mER.ERprojektnr
                    .EREadnr = mER.ERadnr
                    .EREbezeichnung = Trim("- Rechnung " & mER.ERerechnungsnr) & " vom " & mER.ERdatum.ToShortDateString
                    .EREbetrag = mER.ERnetto2
                    .EREabzugsart = "1"
                    .EREberbas = "1"
                    .EREtage = 0
                    .EREproz = 0
                    .Insert_ER_EINBEHALTE(mER_EINBEHALTE)

                End With

                mER.ERgfnummer = 0
                mER.ERgfnrpos = 0
                mER.ERdatum = Nothing
                ' The receipt date becomes today here, whereas "Vorlage" clears it.
                mER.EReindat = Now.Date
                mER.ERerechnungsnr = ""
                mER.Erbezahlt = 0
                mER.ERdatbezahlt = Nothing
                mER.ERzahlbetrag = Nothing
                mER.ERebDatum = Nothing
                mER.ERebStatus = Nothing
                mER.ERfbDatum = Nothing
                mER.ERfbDatum2 = Nothing
                mER.ERgeprueftam = Nothing
                mER.ERfbStatus = Nothing
                mER.ERfreidat = Nothing
                mER.ERfreivon = Nothing
                mER.ERprojektlfd = 0
                mER.ERstoreid = 0
                mER.ERbuchkz = Nothing

                mER.Insert_ER(mER)
                If mER_EINBEHALTEListe.Count_ER_EINBEHALTE > 0 Then
                    For ee = 1 To mER_EINBEHALTEListe.Count_ER_EINBEHALTE
                        mER_EINBEHALTE = New ER_EINBEHALTE
                        mER_EINBEHALTE = mER_EINBEHALTEListe.Get_ER_EINBEHALTE(ee)
                        mER_EINBEHALTE.EREposnr = mER.ERposnr
                        mER_EINBEHALTE.Insert_ER_EINBEHALTE(mER_EINBEHALTE)

                    Next
                End If

                Return True
            ' Creates a bare template position: no retentions are copied, and ERstoreid2 is also
            ' cleared, which the other modes keep.
            Case "Vorlage"
                mER.ERprojektnr = nProjektnr
                mER.ERbaulos = nBaulos
                mER.ERgewgruppe = nGewgruppe
                mER.ERgewerknr = nGewerknr
                mER.ERposnr = A_BO.ER_GetPosnr(0)
                mER.ERdatum = Nothing
                mER.EReindat = Nothing
                mER.ERerechnungsnr = Nothing
                mER.ERgfnummer = 0
                mER.ERgfnrpos = 0
                mER.Erbezahlt = 0
                mER.ERdatbezahlt = Nothing
                mER.ERzahlbetrag = Nothing
                mER.ERebDatum = Nothing
                mER.ERebStatus = Nothing
                mER.ERfbDatum = Nothing
                mER.ERfbDatum2 = Nothing
                mER.ERgeprueftam = Nothing
                mER.ERfbStatus = Nothing
                mER.ERfreidat = Nothing
                mER.ERfreivon = Nothing
                mER.ERprojektlfd = 0
                mER.ERstoreid = 0
                mER.ERstoreid2 = 0
                mER.ERbuchkz = Nothing

                mER.Insert_ER(mER)
                Return True
        End Select
        ' Reached only when nModus matches none of the cases; Exit Function then returns the
        ' default False.
        Exit Function
Err_Renamen:
        ' Shows the runtime error number and text, then reports failure to the caller.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Umbuchen_ER")
        Return False
    End Function

End Class
