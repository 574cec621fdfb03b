' Deletes sales contracts, general-contractor orders, rental contracts, work contracts and whole
' projects, together with the rows that depend on them. Blocking checks end the routine with a
' message box and a False result. Each routine reads the header record and runs its checks. Only
' then does it delete the header and clear the child tables with Delete_ALL, using a where clause
' on the contract or project number. Projekt_löschen calls Einheit_löschen for each unit and then
' Werkvertrag_löschen_alle, which calls Werkvertrag_löschen for each work contract. When the
' record is missing, Kaufvertrag_löschen, GU_Auftrag_löschen, Werkvertrag_löschen and
' Projekt_löschen reach End Function without a Return and yield False, while Mietvertrag_löschen
' returns True.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports GCON.GlobalVariables
Imports GCON.syFunktionen
Imports GCON.syKonstanten


Partial Public Class A_BO

    ''' <summary>
    ''' Deletes a sales contract only after four checks pass: project status, invoiced positions,
    ''' attachments and bank guarantees. It then releases the contract's units and restores their
    ''' actual (IST) sale prices before removing all child rows. The rounding and tax options are
    ''' resolved up front because only the price write-back uses them.
    ''' </summary>
    Public Shared Function Kaufvertrag_löschen(ByVal xVertragsnr As Long) As Boolean
        Dim mKVb As New KVERTRAG
        Dim mPjb As New PROJEKT
        Dim mPArech As String
        Dim mPARundungsmethode As Integer
        Dim mFrage As Long = 0
        Dim mPARdiff As Double

        ' Maps the rounding option to a digit count plus an offset that is added before rounding.
        ' Codes 10, 11 and 12 use the positive offsets 50, 5 and 0.5 with 0, 1 and 2 digits. Codes
        ' 20, 21 and 22 use the same offsets negated. Codes 0, 1, 2 and 4 get offset 0.
        mPARundungsmethode = CInt(Programmoptionen.PARVK3.z2)
        Select Case mPARundungsmethode
            Case 0, 1, 2, 4
                mPARdiff = 0.0
            Case 12 'Kommerzielle Rundung auf 2 Stellen
                mPARdiff = 0.5
                mPARundungsmethode = 2
            Case 11 'Kommerzielle Rundung auf 1 Stellen
                mPARdiff = 5.0
                mPARundungsmethode = 1
            Case 10 'Kommerzielle Rundung auf 0 Stellen
                mPARdiff = 50.0
                mPARundungsmethode = 0
            Case 22 'Kauf/Verkauf Rundung auf 2 Stellen
                mPARdiff = -0.5
                mPARundungsmethode = 2
            Case 21 'Kauf/Verkauf Rundung auf 1 Stellen
                mPARdiff = -5.0
                mPARundungsmethode = 1
            Case 20 'Kauf/Verkauf Rundung auf 0 Stellen
                mPARdiff = -50.0
                mPARundungsmethode = 0
            ' Codes 3 and 5 to 9 leave mPARdiff at its initial 0 and pass the option value through
            ' unchanged as the rounding method.
            Case 3
            Case 5
            Case 6
            Case 7
            Case 8
            Case 9
        End Select

        ' An empty tax-calculation option is treated as "J", so that is the default method in the
        ' price write-back below.
        mPArech = Programmoptionen.PARVK4.x3
        If mPArech = "" Then
            mPArech = "J"
        End If

        mKVb = mKVb.Read_KVERTRAG(xVertragsnr)
        ' The project is read only when the contract exists, and the status check below relies on
        ' it.
        If Not mKVb Is Nothing Then mPjb = mPjb.Read_PROJEKT(mKVb.KVKprojektnr)

        If Not mKVb Is Nothing Then
            ' When the code-table lookup of this project status returns "J", deletion is refused
            ' before anything is changed.
            If LadeCodebezeichnung_4("PROJEKTSTATUS", mPjb.PJprojektstatus, "A") = "J" Then
                MsgBox("Löschen ist in diesem Projektstatus nicht mehr möglich", , "Kaufvertrag löschen")
                Kaufvertrag_löschen = False
                Exit Function
            Else
                Dim mKVPliste As New KVERTRAG_POSListe
                ' Writes the shared gSQLlimit and gSQLwhere globals, so any other code reading
                ' them afterwards sees this contract's filter.
                syKonstanten.gSQLlimit = ""
                syKonstanten.gSQLwhere = "WHERE KVPvertragsnr = " & mKVb.KVKvertragsnr
                mKVPliste.Load_KVERTRAG_POS_Liste(syKonstanten.gSQLlimit, syKonstanten.gSQLwhere)
                For k = 1 To mKVPliste.Count_KVERTRAG_POS
                    Dim mKVP As New KVERTRAG_POS
                    mKVP = mKVPliste.Get_KVERTRAG_POS(k)
                    ' A position with invoice number 0 counts as not invoiced. A position whose
                    ' invoice number or invoice position is 999999 also does not block deletion.
                    If mKVP.KVParechnungsnr <> 0 And mKVP.KVParechnungsnr <> 999999 And mKVP.KVParechnungspos <> 999999 Then
                        MsgBox("Um den Kaufvertrag löschen zu können, müssen " & vbCrLf & _
                               "zuerst die entsprechenden Rechnungen storniert werden", , "Kaufvertrag löschen")
                        Return False
                    End If
                Next

                Dim mDOKl As New DOK_KVListe
                ' Loading "TOP 1" is enough because the check only needs to know whether at least
                ' one attachment exists.
                mDOKl.Load_DOK_KV_Liste("TOP 1", "WHERE DVKvertragsnr = " & mKVb.KVKvertragsnr)
                If mDOKl.Count_DOK_KV >= 1 Then
                    MsgBox("Um den Kaufvertrag löschen zu können, müssen " & vbCrLf & _
                           "zuerst die Anhänge gelöscht werden", , "Kaufvertrag löschen")
                    Return False
                End If

                Dim mKVGl As New KVERTRAG_BGListe
                mKVGl.Load_KVERTRAG_BG_Liste("", "WHERE KVBvertragsnr = " & mKVb.KVKvertragsnr)
                If mKVGl.Count_KVERTRAG_BG >= 1 Then
                    MsgBox("Um den Kaufvertrag löschen zu können, müssen " & vbCrLf & _
                           "zuerst die Bankgarantien gelöscht werden", , "Kaufvertrag löschen")
                    Return False
                End If


                ' The units' sold status is reset while the contract header still exists and
                ' before any child rows are removed.
                TOP_STATUS_ResetVerkauft(mKVb.KVKvertragsnr, mKVb.KVKadnr, mKVb.KVKadnr2, "")

                ' After the header is deleted, the in-memory mKVb still holds its fields, and
                ' every later where clause takes the contract number from it.
                mKVb.Delete_KVERTRAG(mKVb)

                Dim mKVTl As New KVERTRAG_TOPListe
                ' The unit list must be loaded here, because Delete_ALL on KVERTRAG_TOP further
                ' down removes these rows.
                mKVTl.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & mKVb.KVKvertragsnr, False)

                For k = 1 To mKVTl.Count_KVERTRAG_TOP
                    Dim mKVT As New KVERTRAG_TOP
                    mKVT = mKVTl.Get_KVERTRAG_TOP(k)

                    Dim mTSNb As New TOPSNU
                    mTSNb.TSNprojektnr = mKVb.KVKprojektnr
                    mTSNb.TSNeinheitennr = mKVT.KVTeinheitennr
                    ' Removes the unit's TOPSNU record for this project and unit number.
                    mTSNb.Delete_TOPSNU(mTSNb)

                    ' Unless gCustOpt11 is "N", each unit's IST price is reset to list price plus
                    ' modification price for both gross and net, without asking.
                    If gCustOpt11 <> "N" Then
                        Dim mps As New TOPS
                        mps = mps.Read_TOPS(mKVb.KVKprojektnr, mKVTl.Get_KVERTRAG_TOP(k).KVTeinheitennr, "")

                        mps.TOPvkISTbrutto = mps.TOPvkpreisbrutto + mps.TOPvkMODbrutto
                        mps.TOPvkISTnetto = mps.TOPvkpreisnetto + mps.TOPvkMODnetto
                        mps.Update_TOPS_VKist(mps)
                    Else
                        ' A unit is touched only when its contract price differs from the unit's
                        ' list price. Gross is compared for tax type "1" and net for tax type "2".
                        ' Units sold at list price keep their IST values.
                        If (mKVb.KVKsteuertyp = "1" And mKVT.KVTbrutto <> mKVT._TOPvkPreisbrutto) Or (mKVb.KVKsteuertyp = "2" And mKVT.KVTnetto <> mKVT._TOPvkPreisnetto) Then
                            ' mFrage caches the user's answer for the whole deletion: 0 means not
                            ' yet asked, 1 means replace and 2 means keep. The question appears at
                            ' most once even when several units differ.
                            If mFrage = 0 Then
                                If MsgBox("Soll Verkaufspreis IST durch Verkaufspreis ersetzt werden?", vbYesNo, "Kaufvertrag_löschen") = vbYes Then
                                    mFrage = 1
                                Else
                                    mFrage = 2
                                End If
                            End If

                            Dim mps As New TOPS
                            mps = mps.Read_TOPS(mKVb.KVKprojektnr, mKVTl.Get_KVERTRAG_TOP(k).KVTeinheitennr, "")
                            If mFrage = 1 Then
                                mps.TOPvkISTbrutto = mps.TOPvkpreisbrutto + mps.TOPvkMODbrutto
                                mps.TOPvkISTnetto = mps.TOPvkpreisnetto + mps.TOPvkMODnetto
                            Else
                                ' On "keep", the IST side the contract is based on stays as stored
                                ' and the other side is recomputed with the project's tax
                                ' percentage. Tax type "2" keeps net and derives gross; any other
                                ' type keeps gross and derives net.
                                If mKVb.KVKsteuertyp = "2" Then
                                    mps = mps.Read_TOPS(mKVb.KVKprojektnr, mKVTl.Get_KVERTRAG_TOP(k).KVTeinheitennr, "")
                                    If mPjb.PJustproz <> 0 Then
                                        If mPArech = "J" Then
                                            ' "J" adds tax on top of net: 100 net at 20 % gives
                                            ' 120. "N" (below) treats tax as part of gross: 80 /
                                            ' (100 - 20) * 100 = 100. Any other option value
                                            ' leaves the IST gross as read. The offset is sized
                                            ' for an amount divided by 100 (as in the net path
                                            ' below), so it is divided by 100 for the gross here.
                                            mps.TOPvkISTbrutto = CDec(MathRound(CDbl(mps.TOPvkISTnetto * (100 + mPjb.PJustproz) / 100) + mPARdiff / 100.0, mPARundungsmethode))
                                        End If
                                        If mPArech = "N" Then
                                            mps.TOPvkISTbrutto = CDec(MathRound(CDbl(mps.TOPvkISTnetto / (100 - mPjb.PJustproz) * 100) + mPARdiff / 100.0, mPARundungsmethode))
                                        End If
                                    Else
                                        ' With a tax percentage of 0, gross and net are set equal.
                                        mps.TOPvkISTbrutto = mps.TOPvkISTnetto
                                    End If
                                Else
                                    If mPjb.PJustproz <> 0 Then
                                        If mPArech = "J" Then
                                            ' The tax share is taken out of gross as gross * p /
                                            ' (100 + p). At 20 %, a gross of 120 gives 120 - 20 =
                                            ' 100. The offset is added to that sum, the result is
                                            ' divided by 100 before MathRound and multiplied by
                                            ' 100 afterwards.
                                            mps.TOPvkISTnetto = CDec(MathRound((CDbl(mps.TOPvkISTbrutto) + mPARdiff - CDbl(mps.TOPvkISTbrutto * mPjb.PJustproz / (100 + mPjb.PJustproz))) / 100.0, mPARundungsmethode) * 100.0)
                                        End If
                                        If mPArech = "N" Then
                                            ' "N" treats the tax as a percentage of gross. A gross
                                            ' of 100 at 20 % gives 100 - 20 = 80 before the offset
                                            ' and rounding are applied.
                                            mps.TOPvkISTnetto = CDec(MathRound((CDbl(mps.TOPvkISTbrutto) + mPARdiff - CDbl(mps.TOPvkISTbrutto * mPjb.PJustproz / 100)) / 100.0, mPARundungsmethode) * 100.0)
                                        End If
                                    Else
                                        mps.TOPvkISTnetto = mps.TOPvkISTbrutto
                                    End If
                                End If
                            End If
                            ' Written back on both answers, but only for units that passed the
                            ' price-difference test above.
                            mps.Update_TOPS_VKist(mps)
                        End If
                    End If
                Next

                ' The child tables are cleared only after the unit loop, which still needed the
                ' KVERTRAG_TOP rows.
                Delete_ALL("KVERTRAG_AD", "KVAvertragsnr = " & mKVb.KVKvertragsnr)
                Delete_ALL("KVERTRAG_TOP", "KVTvertragsnr = " & mKVb.KVKvertragsnr)
                Delete_ALL("KVERTRAG_POS", "KVPvertragsnr = " & mKVb.KVKvertragsnr)
                Delete_ALL("KVERTRAG_BG", "KVBvertragsnr = " & mKVb.KVKvertragsnr)

                Delete_ALL("KVERTRAG_SWK", "KSKvertragsnr = " & mKVb.KVKvertragsnr)
                Delete_ALL("KVERTRAG_SWP", "KSPvertragsnr = " & mKVb.KVKvertragsnr)

                ' Payment records keyed to the contract are removed together with the contract.
                Delete_ALL("ZAHLUNG", "ZLGvertragsnr = " & mKVb.KVKvertragsnr)

                ' The business case is keyed by the contract's business case number, the links
                ' to cases by the contract number.
                CALTEZO.A_BO.Geschäftsfall_löschen(mKVb.KVKkvgfnummer, 0)
                CALTEZO.A_BO.Zugeordnete_GF_entlinken("KV", mKVb.KVKvertragsnr, 0)

                Delete_ALL("DOK_KV", "DVKvertragsnr = " & mKVb.KVKvertragsnr)

                Return True
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Deletes a general-contractor order. Its only blocking check is for invoiced positions;
    ''' attachments and bank guarantees are deleted directly instead of blocking. Here any nonzero
    ''' invoice number blocks, including 999999, which Kaufvertrag_löschen lets through.
    ''' </summary>
    Public Shared Function GU_Auftrag_löschen(ByVal xVertragsnr As Long) As Boolean
        Dim mKVb As New KVERTRAG

        mKVb = mKVb.Read_KVERTRAG(xVertragsnr)

        If Not mKVb Is Nothing Then

            Dim mKVPliste As New KVERTRAG_POSListe
            syKonstanten.gSQLlimit = ""
            syKonstanten.gSQLwhere = "WHERE KVPvertragsnr = " & mKVb.KVKvertragsnr
            mKVPliste.Load_KVERTRAG_POS_Liste(syKonstanten.gSQLlimit, syKonstanten.gSQLwhere)
            For k = 1 To mKVPliste.Count_KVERTRAG_POS
                Dim mKVP As New KVERTRAG_POS
                mKVP = mKVPliste.Get_KVERTRAG_POS(k)
                If mKVP.KVParechnungsnr <> 0 Then
                    MsgBox("Um den GU-Auftrag löschen zu können, müssen " & vbCrLf & _
                           "zuerst die entsprechenden Rechnungen storniert werden", , "Kaufvertrag_löschen")
                    Return False
                End If
            Next

            mKVb.Delete_KVERTRAG(mKVb)

            Delete_ALL("KVERTRAG_POS", "KVPvertragsnr = " & mKVb.KVKvertragsnr)
            Delete_ALL("KVERTRAG_BG", "KVBvertragsnr = " & mKVb.KVKvertragsnr)

            Delete_ALL("DOK_KV", "DVKvertragsnr = " & mKVb.KVKvertragsnr)

            ' Removes only status rows with sales status '4' that match this project, this primary
            ' address number and this contract.
            Delete_ALL("TOP_STATUS", "TSTprojektnr = " & mKVb.KVKprojektnr & " AND TSTadnr = " & mKVb.KVKadnr & " AND TSTvertragsnr = " & mKVb.KVKvertragsnr & " AND TSTvkstatus = '4'")

            Dim mTl As New TOPSListe
            ' Every unit of the project then has its sales status recomputed through
            ' TOPS_UpdateVKstatus, so the derived status no longer counts the removed rows.
            mTl.Load_TOPS_Liste("", "WHERE TOPprojektnr = " & mKVb.KVKprojektnr, False)
            For k = 1 To mTl.Count_TOPS
                CALTEZO.A_BO.TOPS_UpdateVKstatus(mTl.Get_TOPS(k).TOPprojektnr, mTl.Get_TOPS(k).TOPeinheitennr)

            Next

            Return True
        Else
        End If
    End Function


    ''' <summary>
    ''' A missing rental contract returns True, so callers treat "nothing to delete" as success.
    ''' Existing attachments are the only blocking check.
    ''' </summary>
    Public Shared Function Mietvertrag_löschen(ByVal xVertragsnr As Long) As Boolean
        Dim mMVb As New MVERTRAG
        Dim mPjb As New PROJEKT
        mMVb = mMVb.Read_MVERTRAG(xVertragsnr)
        If mMVb Is Nothing Then
            Return True
        Else
            Dim mDOKl As New DOK_MVListe
            mDOKl.Load_DOK_MV_Liste("TOP 1", "WHERE DMVvertragsnr = " & mMVb.MVKvertragsnr)
            If mDOKl.Count_DOK_MV >= 1 Then
                MsgBox("Um den Mietvertrag löschen zu können, müssen " & vbCrLf & _
                       "zuerst die Anhänge gelöscht werden", , "Mietvertrag löschen")
                Return False
            End If

            ' Rented status is reset from the whole contract object before the header and its
            ' child rows are deleted.
            CALTEZO.A_BO.TOP_STATUS_ResetVermietet(mMVb, mMVb.MVKadnr, mMVb.MVKadnr2, "")

            mMVb.Delete_MVERTRAG(mMVb)

            ' From here on the child deletions filter on the parameter xVertragsnr rather than on
            ' the record read.
            Delete_ALL("MVERTRAG_AD", "MVAvertragsnr = " & xVertragsnr)
            Delete_ALL("MVERTRAG_TOP", "MVTvertragsnr = " & xVertragsnr)
            Delete_ALL("MVERTRAG_VS", "MVVvertragsnr = " & xVertragsnr)
            Delete_ALL("MVERTRAG_VST", "MVSvertragsnr = " & xVertragsnr)
            Delete_ALL("MVERTRAG_IDX", "MVIvertragsnr = " & xVertragsnr)
            Delete_ALL("MVERTRAG_ZA", "MVZvertragsnr = " & xVertragsnr)

            Delete_ALL("DOK_MV", "DMVvertragsnr = " & xVertragsnr)

            CALTEZO.A_BO.Geschäftsfall_löschen(mMVb.MVKgfnummer, 0)
            CALTEZO.A_BO.Zugeordnete_GF_entlinken("MV", xVertragsnr, 0)

            Return True
        End If
    End Function

    ''' <summary>
    ''' Deletes every work contract of a project and lot, then every incoming invoice of that
    ''' project and lot that has work-contract number 0. Invoices that belong to a contract are
    ''' removed inside Werkvertrag_löschen. Single quotes in the lot are doubled so the value stays
    ''' a valid SQL literal. No return value is ever assigned, so the result is always False.
    ''' </summary>
    Public Shared Function Werkvertrag_löschen_alle(ByVal xProjektnr As Long, Optional ByVal xBaulos As String = "") As Boolean
        Dim mWVl As New WVERTRAGListe
        Dim mERl As New ERListe
        mWVl.Load_WVERTRAG_Liste("", "WHERE WVprojektnr =" & xProjektnr & " AND WVbaulos = '" & Replace(xBaulos, "'", "''") & "'")
        For k = 1 To mWVl.Count_WVERTRAG
            Dim mWVb As New WVERTRAG
            mWVb = mWVl.Get_WVERTRAG(k)
            CALTEZO.A_BO.Werkvertrag_löschen(mWVb.WVwvnr)
        Next
        mERl.Load_ER_Liste("", "WHERE ERwvnr = 0 AND ERprojektnr = " & xProjektnr & " AND ERbaulos = '" & Replace(xBaulos, "'", "''") & "'", False)
        For k = 1 To mERl.Count_ER
            Dim mERb As New ER
            mERb = mERl.Get_ER(k)
            mERb.Delete_ER(mERb)
        Next
    End Function

    ''' <summary>
    ''' Has no blocking checks and shows no messages. Incoming invoices of the contract are deleted
    ''' first, then the header, its addenda, EA and bank-guarantee rows, both business cases, the
    ''' case links and the attachments.
    ''' </summary>
    Public Shared Function Werkvertrag_löschen(ByVal xVertragsnr As Long) As Boolean
        Dim mWVb As New WVERTRAG
        Dim mERl As New ERListe
        mWVb = mWVb.Read_WVERTRAG(xVertragsnr)
        If Not mWVb Is Nothing Then
            mERl.Load_ER_Liste("", "WHERE ERwvnr = " & mWVb.WVwvnr, False)
            For k = 1 To mERl.Count_ER
                Dim mERb As New ER
                mERb = mERl.Get_ER(k)
                mERb.Delete_ER(mERb)
            Next
            mWVb.Delete_WVERTRAG(mWVb)

            Delete_ALL("WVERTRAG_NACHTRAG", "WVNwvnr = " & mWVb.WVwvnr)
            Delete_ALL("WVERTRAG_EA", "WVEwvnr = " & mWVb.WVwvnr)
            Delete_ALL("WVERTRAG_BG", "WVBwvnr = " & mWVb.WVwvnr)

            CALTEZO.A_BO.Geschäftsfall_löschen(mWVb.WVgfnummer, 0)
            ' A work contract carries two business case numbers, and each is passed to
            ' Geschäftsfall_löschen separately.
            CALTEZO.A_BO.Geschäftsfall_löschen(mWVb.WVgfnummer2, 0)

            CALTEZO.A_BO.Zugeordnete_GF_entlinken("WV", mWVb.WVwvnr, 0)

            Delete_ALL("DOK_WV", "DWVwvnr = " & mWVb.WVwvnr)

            Return True
        Else
        End If
    End Function


    ''' <summary>
    ''' Refuses to delete a project that is still referenced by business cases, sales, rental or
    ''' work contracts, outgoing or incoming invoices, defects or sales-status rows. The message
    ''' lists every area that is in use. Otherwise it deletes all units, the project record and the
    ''' project-level tables.
    ''' </summary>
    Public Shared Function Projekt_löschen(ByVal xProjektnr As Long) As Boolean
        Dim mPjb As New PROJEKT
        Dim mTOPl As New TOPSListe
        Dim mDOKl As New DOK_PJListe

        mPjb = mPjb.Read_PROJEKT(xProjektnr)

        If Not mPjb Is Nothing Then
            ' A single query left-joins the project to eight tables. If a joined table has at
            ' least one matching row, every result row carries a non-NULL value in that table's
            ' column, so reading only the first row is enough. For example, with no sales contract
            ' the KVKprojektnr column stays NULL in every row.
            Dim mSQLstring As String = "SELECT PROJEKT.*, KVERTRAG.KVKprojektnr, MVERTRAG.MVKprojektnr, AR.ARKprojektnr, GFALL.GFprojektnr, WVERTRAG.WVprojektnr, ER.ERprojektnr, MAENGEL.MNGprojektnr, TOP_STATUS.TSTprojektnr FROM ((((((((PROJEKT left join KVERTRAG on PROJEKT.PJprojektnr = KVERTRAG.KVKprojektnr) left join MVERTRAG on PROJEKT.PJprojektnr = MVERTRAG.MVKprojektnr) left join AR on PROJEKT.PJprojektnr = AR.ARKprojektnr) left join GFALL on PROJEKT.PJprojektnr = GFALL.GFprojektnr) left join WVERTRAG on PROJEKT.PJprojektnr = WVERTRAG.WVprojektnr) left join ER on PROJEKT.PJprojektnr = ER.ERprojektnr) left join MAENGEL on PROJEKT.PJprojektnr = MAENGEL.MNGprojektnr) left join TOP_STATUS on PROJEKT.PJprojektnr = TOP_STATUS.TSTprojektnr) WHERE PROJEKT.PJprojektnr = " & xProjektnr
            Dim mCommand As New OleDbCommand(mSQLstring, gCnn)
            Dim mDataReader As OleDbDataReader = mCommand.ExecuteReader

            Dim mOutputText As String
            If mDataReader.HasRows = True Then
                mDataReader.Read()

                ' A nonzero project number in a joined column means that table is in use.
                ' mOutputText starts as Nothing, which Len treats as length 0, so the first entry
                ' gets no leading line break.
                If CheckDBNull(mDataReader.Item("GFprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Geschäftsfälle"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Geschäftsfälle"
                    End If
                End If

                If CheckDBNull(mDataReader.Item("KVKprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Kaufverträge"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Kaufverträge"
                    End If
                End If

                If CheckDBNull(mDataReader.Item("MVKprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Mietverträge"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Mietverträge"
                    End If
                End If
                If CheckDBNull(mDataReader.Item("ARKprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Ausgangsrechnungen"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Ausgangsrechnungen"
                    End If
                End If
                If CheckDBNull(mDataReader.Item("WVprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Werkverträge"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Werkverträge"
                    End If
                End If
                If CheckDBNull(mDataReader.Item("ERprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Eingangsrechnungen"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Eingangsrechnungen"
                    End If
                End If
                If CheckDBNull(mDataReader.Item("MNGprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Mängelverwaltung"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Mängelverwaltung"
                    End If
                End If
                If CheckDBNull(mDataReader.Item("TSTprojektnr"), enumObjectType.Numeric) <> 0 Then
                    If Len(mOutputText) = 0 Then
                        mOutputText = "- Verkaufsstatus"
                    Else
                        mOutputText = mOutputText & vbCrLf & "- Verkaufsstatus"
                    End If
                End If
            End If
            ' The reader is closed before any deletion runs further commands on the shared gCnn
            ' connection.
            mDataReader.Close()

            ' Any listed area aborts the deletion before anything has been removed.
            If Len(mOutputText) > 0 Then
                mOutputText = "Projekt wird in folgenden Bereichen noch verwendet:" & vbCrLf & vbCrLf & mOutputText
                MsgBox(mOutputText, , "Projekt löschen")
                Return False
            End If


            mTOPl.Load_TOPS_Liste("", "WHERE TOPprojektnr = " & mPjb.PJprojektnr, False)
            For k = 1 To mTOPl.Count_TOPS
                Dim mTOPb As New TOPS
                mTOPb = mTOPl.Get_TOPS(k)
                ' Each unit goes through Einheit_löschen before the project record is deleted.
                CALTEZO.A_BO.Einheit_löschen(xProjektnr, mTOPb.TOPeinheitennr)
            Next

            ' The deletion flag is set on the object before it is handed to Delete_PROJEKT.
            mPjb.PJloek = "*"
            mPjb.Delete_PROJEKT(mPjb)

            Delete_ALL("BAULOS", "BLprojektnr = " & xProjektnr)
            Delete_ALL("BENUTZER_GEW", "USGprojektnr = " & xProjektnr)
            Delete_ALL("DOKVL", "DVLprojektnr = " & xProjektnr)

            Delete_ALL("DOK_PJ", "DPJprojektnr = " & xProjektnr)
            Delete_ALL("DOK_GEW", "DGWprojektnr = " & xProjektnr)

            Delete_ALL("PROJEKT_AD", "PJAprojektnr = " & xProjektnr)
            Delete_ALL("PROJEKT_EN", "PEprojektnr = " & xProjektnr)

            Delete_ALL("PROJEKT_USR", "PJUprojektnr = " & xProjektnr)

            Delete_ALL("TOP_STATUS", "TSTprojektnr = " & xProjektnr)
            Delete_ALL("MAENGEL", "MNGprojektnr = " & xProjektnr)

            Delete_ALL("GEWERKE", "GEWprojektnr = " & xProjektnr)

            ' Work contracts and their incoming invoices are removed through the same routine used
            ' elsewhere, rather than with a direct Delete_ALL.
            CALTEZO.A_BO.Werkvertrag_löschen_alle(xProjektnr, "")

            Delete_ALL("GRUPPE", "GRPprojektnr = " & xProjektnr)
            Delete_ALL("GRUPPE_MBR", "GRMprojektnr = " & xProjektnr)
            Delete_ALL("WWW", "WWprojektnr = " & xProjektnr)
            Return True
        Else
        End If
    End Function

End Class
