' Recomputes stored status and totals for purchase contracts, rental contracts and the units they
' cover, using the shared connection gCnn and the record classes KVERTRAG, TOPS and TOP_STATUS.
' KVERTRAG_UpdateStatus folds a contract's positions, extra costs and invoices into its status
' flags and sums. TOP_STATUS rows are addressed by project, unit and address number. The reset and
' update routines change or delete those rows, and each reset then calls TOPS_UpdateVKstatus so
' that the unit's overall status in TOPS is derived again from the rows that remain.
' TOP_STATUS_RefreshDate only stamps edit date and user on open rows, and the routines that trap
' errors show them in a message box instead of passing them on.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class A_BO


#Region "allgemeine Funktionen"

    ''' <summary>
    ''' Reads the contract and all its positions in one pass, then writes status, last payment term,
    ''' contract and MP sums and invoice totals back through Update_KVERTRAG_Summen. Returns without
    ''' changes if the contract cannot be read; any other failure ends in a message box.
    ''' </summary>
    Public Shared Function KVERTRAG_UpdateStatus(ByVal xVertragsnr As Long)

        '********************************************************************************************
        'Funktion: Statusdaten zum KV setzen
        '
        'Parameter: 
        '           xVertragsnr = lfd. Nr des Kaufvertrages
        '
        'Übergabe: 
        '
        'Returns:
        '   
        'Bearbeitungsverlauf:
        '
        '    21.02.2018
        '
        '
        '********************************************************************************************

        Dim rKV As New KVERTRAG
        Dim rKVP As New KVERTRAG_POS
        Dim oCmd As New OleDb.OleDbCommand
        Dim datLST As OleDb.OleDbDataReader
        Dim strStatus As String
        Dim lngStatusIR As Long
        Dim strLZ As String = ""

        Dim dNetto As Double
        Dim dMwst As Double
        Dim dBrutto As Double
        Dim dNetto1 As Double
        Dim dMwst1 As Double
        Dim dBrutto1 As Double
        Dim dNetto_MP As Double
        Dim dMwst_MP As Double
        Dim dBrutto_MP As Double

        Dim bMP As Boolean

        Try

            ' Starts from the best case of status "1", invoice flag 2 and bMP True. A single
            ' position without an outgoing invoice number, without an incoming invoice number, or
            ' a V position without an incoming one clears the matching value, and later positions
            ' never restore it.
            strStatus = "1"
            lngStatusIR = 2
            bMP = True

            rKV = rKV.Read_KVERTRAG(xVertragsnr)
            If rKV Is Nothing Then Exit Function
            ' Position 99 is only probed for existence and recorded in bTA. rKVP is then replaced
            ' by a fresh object that is overwritten for every row of the reader.
            rKVP = rKVP.Read_KVERTRAG_POS(rKV.KVKvertragsnr, 99)
            Dim bTA As Boolean = False
            If rKVP IsNot Nothing Then bTA = True
            rKVP = New KVERTRAG_POS
            'Read Positions
            oCmd.CommandText = "SELECT * FROM KVERTRAG_POS WHERE KVPvertragsnr = " & xVertragsnr & " ORDER BY KVPposnr"
            oCmd.Connection = gCnn
            ' Positions arrive in KVPposnr order, but the flags, the maximum payment term and the
            ' sums below come out the same in any order.
            datLST = oCmd.ExecuteReader

            While datLST.Read = True

                rKVP.KVPpositionsart = CheckDBNull(datLST("KVPpositionsart"), enumObjectType.StrType)
                rKVP.KVPposnr = CheckDBNull(datLST("KVPposnr"), enumObjectType.LngType)
                rKVP.KVParechnungsnr = CheckDBNull(datLST("KVParechnungsnr"), enumObjectType.LngType)
                rKVP.KVPirechnungsnr = CheckDBNull(datLST("KVPirechnungsnr"), enumObjectType.LngType)
                rKVP.KVPzahlung = CheckDBNull(datLST("KVPzahlung"), enumObjectType.StrType)
                rKVP.KVPnetto = CheckDBNull(datLST("KVPnetto"), enumObjectType.CurType)
                rKVP.KVPmwst = CheckDBNull(datLST("KVPmwst"), enumObjectType.CurType)
                rKVP.KVPbrutto = CheckDBNull(datLST("KVPbrutto"), enumObjectType.CurType)

                If rKVP.KVParechnungsnr = 0 Then strStatus = ""
                If rKVP.KVPirechnungsnr = 0 Then lngStatusIR = 0

                ' Among positions with a real outgoing invoice (not 0 and not 999999), the highest
                ' KVPzahlung is kept. Padding both sides to width 3 makes shorter values sort
                ' lower: "5" becomes "  5" and loses to " 10". strLZ keeps the unpadded text.
                If rKVP.KVParechnungsnr > 0 And rKVP.KVParechnungsnr <> 999999 Then
                    If rKVP.KVPzahlung.PadLeft(3) > strLZ.PadLeft(3) Then strLZ = rKVP.KVPzahlung
                End If
                If rKVP.KVPirechnungsnr = 0 And rKVP.KVPpositionsart = "V" Then bMP = False
                'Summen ermitteln
                If rKV.KVKvertragsart <> "2" Then
                    ' For contract types other than "2", positions numbered 999999 are left out. V
                    ' positions other than number 99 feed the contract sums, and every other
                    ' position type feeds the MP sums.
                    If rKVP.KVParechnungsnr <> 999999 Then
                        If rKVP.KVPpositionsart = "V" Then
                            If rKVP.KVPposnr <> 99 Then
                                dNetto += rKVP.KVPnetto
                                dMwst += rKVP.KVPmwst
                                dBrutto += rKVP.KVPbrutto
                            End If
                        Else
                            dNetto_MP += rKVP.KVPnetto
                            dMwst_MP += rKVP.KVPmwst
                            dBrutto_MP += rKVP.KVPbrutto
                        End If
                    End If
                Else
                    ' Contract type "2" puts every position into the contract sums, including
                    ' 999999 and position 99. Its MP sums then come only from KVERTRAG_SWK.
                    dNetto += rKVP.KVPnetto
                    dMwst += rKVP.KVPmwst
                    dBrutto += rKVP.KVPbrutto
                End If
                If rKVP.KVParechnungsnr > 0 And rKVP.KVParechnungsnr <> 999999 Then
                    If rKV.KVKsteuertyp = "2" And bTA Then
                        If rKVP.KVPposnr <> 99 Then
                            If rKVP.KVPpositionsart = "V" Then
                                dNetto1 = dNetto1 + rKVP.KVPnetto
                                dBrutto1 = dBrutto1 + rKVP.KVPnetto
                            Else
                                dNetto1 = dNetto1 + rKVP.KVPnetto
                                dMwst1 = dMwst1 + rKVP.KVPmwst
                                dBrutto1 = dBrutto1 + rKVP.KVPbrutto
                            End If
                        Else
                            dMwst1 = dMwst1 + rKVP.KVPmwst
                            dBrutto1 = dBrutto1 + rKVP.KVPmwst
                        End If
                    Else
                        dNetto1 = dNetto1 + rKVP.KVPnetto
                        dMwst1 = dMwst1 + rKVP.KVPmwst
                        dBrutto1 = dBrutto1 + rKVP.KVPbrutto
                    End If
                End If

            End While

            ' The reader is closed before oCmd runs the next query on the same connection.
            datLST.Close()

            'Zus.ausgaben aus KVERTRAG_SWK dazu aufaddieren (Montagepreis)
            Try
                ' Extra costs from KVERTRAG_SWK are added to the MP sums. An aggregate without
                ' GROUP BY returns one row even when nothing matches, so the fields can arrive as
                ' NULL. Errors here are swallowed by the empty Catch, and the update goes on with
                ' the sums gathered so far.
                oCmd.CommandText = "SELECT sum(KSKnetto) as net, sum(KSKmwst) as mwst, sum(KSKbrutto) as brut " &
                                    "FROM KVERTRAG_SWK WHERE KSKvertragsnr = " & rKV.KVKvertragsnr
                datLST = oCmd.ExecuteReader
                If datLST.HasRows Then
                    datLST.Read()
                    dNetto_MP += CheckDBNull(datLST("net"), enumObjectType.DouType)
                    dMwst_MP += CheckDBNull(datLST("mwst"), enumObjectType.DouType)
                    dBrutto_MP += CheckDBNull(datLST("brut"), enumObjectType.DouType)
                End If
                datLST.Close()
            Catch ex As Exception

            End Try

            'Rechnungssummen aktualisieren
            oCmd.CommandText = "Select sum(ARKnetto) As net, sum(ARKmwst) As mwst, sum(ARKbrutto) As brut FROM AR " &
                                 "WHERE ARKvertragsnr = " & rKV.KVKvertragsnr & " And ARKstatus <> '4' and ARKrechart <> 'I'"
            ' The invoice totals count only AR rows of this contract whose status is not '4' and
            ' whose type is not 'I'. They overwrite the stored RE totals.
            datLST = oCmd.ExecuteReader
            If datLST.HasRows Then
                datLST.Read()
                rKV.KVKnettoRE = CheckDBNull(datLST("net"), enumObjectType.DouType)
                rKV.KVKmwstRE = CheckDBNull(datLST("mwst"), enumObjectType.DouType)
                rKV.KVKbruttoRE = CheckDBNull(datLST("brut"), enumObjectType.DouType)
            End If
            datLST.Close()

            'Update KV

            rKV.KVKstatus = strStatus
            ' KVKstatusIR keeps its lower part and gains or loses 2 according to lngStatusIR. A
            ' stored 1 with all incoming invoice numbers set becomes 3, and a stored 3 with one
            ' missing becomes 1. A stored 2 or 3 with all set stays unchanged, as does a stored 0
            ' or 1 with one missing.
            If lngStatusIR = 0 And rKV.KVKstatusIR > 1 Then
                rKV.KVKstatusIR = rKV.KVKstatusIR - 2
            ElseIf rKV.KVKstatusIR < 2 Then
                rKV.KVKstatusIR += lngStatusIR
            End If

            ' A V position without an incoming invoice number also clears a remaining 1. For
            ' example, a stored 3 drops to 1 above and to 0 here.
            If bMP = False And rKV.KVKstatusIR = 1 Then rKV.KVKstatusIR = 0

            rKV.KVKletztzahltermin = strLZ

            rKV.KVKnetto = dNetto
            rKV.KVKmwst = dMwst
            rKV.KVKbrutto = dBrutto

            rKV.KVKnettoMP = dNetto_MP
            rKV.KVKmwstMP = dMwst_MP
            rKV.KVKbruttoMP = dBrutto_MP

            ' Within this method, the values set above reach the database only through this call.
            rKV.Update_KVERTRAG_Summen(rKV)

        Catch ex As Exception
            rC = MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in KVERTRAG_UpdateStatus")
        End Try

    End Function

    ''' <summary>
    ''' Derives a unit's overall sales status from all its TOP_STATUS rows and writes it to TOPS,
    ''' together with the separate "6" marker in TOPehstatus2. Does nothing for an empty unit
    ''' number.
    ''' </summary>
    Public Shared Function TOPS_UpdateVKstatus(ByVal xProjektnr As Long, ByVal xEinheitennr As String)

        '********************************************************************************************
        'Funktion: Verkaufsstatus der Gesamteinheit setzen
        '            letzter gesetzter Status wird in TOPS übertragen
        'Parameter: 
        '        xProjektnr = lfd. Nr. des Projektes
        '        xEinheitennr = lfd. Einheitennummer aus TOPS, TOP_STATUS oder RENOUT usw.
        '
        'Übergabe: keine 
        '
        'Returns:   
        '
        'Bearbeitungsverlauf:
        '
        '     09.02.2018
        '
        '********************************************************************************************

        Dim oCmd As New OleDb.OleDbCommand
        Dim x As Int32
        Dim datLST As OleDb.OleDbDataReader
        Dim strStatus As String = ""

        Dim strStatus6 As String = ""
        Dim strStatus1B As String = ""
        Dim lngAdnr As Long
        Dim lngAdr1 As Long = 0
        Dim lngAdr2 As Long = 0
        Dim rTOPS As New TOPS
        Dim strStatus2 As String = ""

        On Error GoTo Fehler

        If xEinheitennr = "" Then Exit Function
        'Read Positions
        oCmd.CommandText = "SELECT * FROM TOP_STATUS WHERE TSTprojektnr = " & xProjektnr & " AND TSTeinheitennr = ? ORDER BY TSTvkstatus"
        oCmd.Connection = gCnn
        ' The unit number fills the ? placeholder as a parameter, while the numeric project number
        ' is concatenated into the text.
        oCmd.Parameters.AddWithValue("TSTeinheitennr", xEinheitennr)
        datLST = oCmd.ExecuteReader

        While datLST.Read = True
            x += 1

            ' strStatus becomes the highest status in string order that lies between "0" and "6",
            ' excluding 5, 5A, 5B, 1B and 3B. For example, rows 1, 3 and 6 give "3" here, because
            ' "6" is not below "6".
            If strStatus < datLST("TSTvkstatus") And datLST("TSTvkstatus") > "0" And datLST("TSTvkstatus") < "6" And
                     datLST("TSTvkstatus") <> "5" And datLST("TSTvkstatus") <> "5A" And datLST("TSTvkstatus") <> "5B" And
                         datLST("TSTvkstatus") <> "1B" And datLST("TSTvkstatus") <> "3B" Then
                strStatus = datLST("TSTvkstatus")
            End If

            ' Any 6 or 6A row sets the second status to "6", regardless of the main status.
            If datLST("TSTvkstatus") = "6" Or datLST("TSTvkstatus") = "6A" Then
                strStatus2 = "6"
            End If

            ' 1B and 3B are held aside and used only when no other status was found. If there are
            ' several, the last one in sort order wins.
            If datLST("TSTvkstatus") = "1B" Or datLST("TSTvkstatus") = "3B" Then strStatus1B = datLST("TSTvkstatus")

            ' An A row sets the main status to A. Because "A" sorts after the digits, later digit
            ' statuses cannot replace it through the comparison above.
            If datLST("TSTvkstatus") = "A" Then strStatus = "A"

            If datLST("TSTvkstatus") = "4" Or datLST("TSTvkstatus") = "8A" Or datLST("TSTvkstatus") = "8B" Then
                If lngAdr1 = 0 Then
                    lngAdr1 = CheckDBNull(datLST("TSTadnr"), enumObjectType.LngType)
                Else
                    If lngAdr2 = 0 Then lngAdr2 = CheckDBNull(datLST("TSTadnr"), enumObjectType.LngType)
                End If
            End If

        End While

        datLST.Close()

        ' A 6 row overrides every main status except 4. Rows 1, 3 and 6 end as "6", while rows 1,
        ' 4 and 6 stay "4" with TOPehstatus2 "6".
        If strStatus <> "4" And strStatus2 = "6" Then strStatus = "6"

        'Status der Einheit ist immer der letzte gefundene
        If strStatus = "" And strStatus1B <> "" Then strStatus = strStatus1B

        ' The keys are set again after reading, so that Update_TOPS_Status targets the given
        ' project and unit.
        rTOPS = rTOPS.Read_TOPS(xProjektnr, xEinheitennr, "")
        rTOPS.TOPprojektnr = xProjektnr
        rTOPS.TOPeinheitennr = xEinheitennr

        rTOPS.TOPehstatus = strStatus
        rTOPS.TOPehstatus2 = strStatus2

        rTOPS.Update_TOPS_Status(rTOPS)


        ' Keeps the normal path from running into the On Error handler below.
        Exit Function
Fehler:
        rC = MsgBox(Err().Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in TOPS_UpdateVKstatus")

    End Function

    ''' <summary>
    ''' Undoes a sale for every unit of a purchase contract, or only for xEinheitennr. The
    ''' TOP_STATUS rows of xAdnr and xAdnr2 go back to status 1 with no contract, the rows of the
    ''' contract's address numbers for the unit are deleted, and the unit status is derived again.
    ''' </summary>
    Public Shared Function TOP_STATUS_ResetVerkauft(ByVal xVertragsnr As Long, ByVal xAdnr As Long,
                                              ByVal xAdnr2 As Long, Optional ByVal xEinheitennr As String = "")

        '********************************************************************************************
        'Funktion: Verkaufsstatus der Einheit auf 1 zurücksetzen
        'Parameter: 
        '           xvertragsnr = lfd. Vertragsnr. aus TOP_STATUS
        '           xadnr = lfd. Nr des Interessenten
        '           xeinheitennummer = Einheitennummer
        'Übergabe: 
        'Returns:   
        '
        'Bearbeitungsverlauf:
        '
        '     25.06.2019
        '
        '********************************************************************************************

        Dim oCmd As New OleDb.OleDbCommand
        Dim rKVTListe As New KVERTRAG_TOPListe
        Dim rAListe As New KVERTRAG_ADListe

        On Error GoTo Fehler

        ' The contract's address numbers are loaded once and reused for every unit below.
        rAListe.Load_KVERTRAG_AD_Liste("", "WHERE KVAvertragsnr = " & xVertragsnr)

        If xEinheitennr = "" Then
            rKVTListe.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & xVertragsnr, False)
        Else
            ' Quotes in the unit number are doubled before it goes into the SQL text.
            rKVTListe.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & xVertragsnr & " AND KVTeinheitennr = '" & Replace(xEinheitennr, "'", "''") & "'", False)
        End If

        For w = 1 To rKVTListe.Count_KVERTRAG_TOP
            Dim rKT As New KVERTRAG_TOP
            Dim rTS As New TOP_STATUS


            rKT = rKVTListe.Get_KVERTRAG_TOP(w)

            rTS = rTS.Read_TOP_STATUS(rKT.KVTprojektnr, rKT.KVTeinheitennr, xAdnr)


            If rTS IsNot Nothing Then
                ' Removes the contract note. A remark of exactly "Kaufvertrag N" is cleared;
                ' otherwise that text is cut out of a longer remark, so "Kaufvertrag 12
                ' reserviert" becomes " reserviert".
                If rTS.TSTbemerkung = "Kaufvertrag " & Trim(xVertragsnr) Then
                    rTS.TSTbemerkung = ""
                End If
                If InStr(rTS.TSTbemerkung, "Kaufvertrag " & xVertragsnr) > 0 Then
                    rTS.TSTbemerkung = rTS.TSTbemerkung.Replace("Kaufvertrag " & Trim(xVertragsnr), "")
                End If
                rTS.TSTvkstatus = "1"
                rTS.TSTvertragsnr = 0
                rTS.Update_TOP_STATUS(rTS, rTS.TSTprojektnr, rTS.TSTeinheitennr, rTS.TSTadnr)
            End If
            ' The second address only has its status and contract number reset; its remark stays
            ' as it is.
            If xAdnr2 <> 0 Then
                rTS = New TOP_STATUS
                rTS = rTS.Read_TOP_STATUS(rKT.KVTprojektnr, rKT.KVTeinheitennr, xAdnr2)
                If rTS IsNot Nothing Then
                    rTS.TSTvkstatus = "1"
                    rTS.TSTvertragsnr = 0
                    rTS.Update_TOP_STATUS(rTS, rTS.TSTprojektnr, rTS.TSTeinheitennr, rTS.TSTadnr)
                End If
            End If

            ' rTS is Nothing when a read found no row, so a fresh object is created to carry the
            ' keys for the deletes.
            If rTS Is Nothing Then rTS = New TOP_STATUS
            ' Each contract address number is combined with this unit's project and unit number
            ' and passed to Delete_TOP_STATUS.
            For wwwad = 1 To rAListe.Count_KVERTRAG_AD
                rTS.TSTprojektnr = rKT.KVTprojektnr
                rTS.TSTeinheitennr = rKT.KVTeinheitennr
                rTS.TSTadnr = rAListe.Get_KVERTRAG_AD(wwwad).KVAadnr
                rTS.Delete_TOP_STATUS(rTS)
            Next

            ' Runs after all changes to this unit, so that the derived TOPS status reflects them.
            TOPS_UpdateVKstatus(rKT.KVTprojektnr, rKT.KVTeinheitennr)
        Next

        Exit Function
Fehler:
        rC = MsgBox(Err().Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in TOP_STATUS_ResetVerkauf")


    End Function

    ''' <summary>
    ''' Ends a rental for every unit of rMVK, or only for xEinheitennr. It acts only on TOP_STATUS
    ''' rows with status 6 that carry this contract number.
    ''' </summary>
    Public Shared Function TOP_STATUS_ResetVermietet(ByVal rMVK As MVERTRAG, ByVal xAdnr As Long,
                                              ByVal xAdnr2 As Long, Optional ByVal xEinheitennr As String = "")

        '********************************************************************************************
        'Funktion: Mietstatus der Einheit auf 7 zurücksetzen
        'Parameter: 
        '           xadnr = lfd. Nr des Interessenten
        '           xeinheitennummer = Einheitennummer
        'Übergabe: 
        'Returns:   
        '
        'Bearbeitungsverlauf:
        '
        '     10.07.2019
        '
        '********************************************************************************************
        Dim oCmd As New OleDb.OleDbCommand
        Dim rMTLst As New MVERTRAG_TOPListe
        Dim rAListe As New MVERTRAG_ADListe
        Dim sStatus As String

        On Error GoTo Fehler

        'Einmal - und nur einmal - hier abfragen
        rAListe.Load_MVERTRAG_AD_Liste("", "WHERE MVAvertragsnr = " & rMVK.MVKvertragsnr)

        If xEinheitennr = "" Then
            rMTLst.Load_MVERTRAG_TOP_Liste("", "WHERE MVTvertragsnr = " & rMVK.MVKvertragsnr)
        Else
            rMTLst.Load_MVERTRAG_TOP_Liste("", "WHERE MVTvertragsnr = " & rMVK.MVKvertragsnr & " AND MVTeinheitennr = '" & Replace(xEinheitennr, "'", "''") & "'")
        End If

        ' The question is asked only when all units of the contract are processed and at least one
        ' exists. sStatus then holds the MsgBoxResult as text, and Yes has the value 6.
        If xEinheitennr = "" And rMTLst.Count_MVERTRAG_TOP > 0 Then
            sStatus = MsgBox("Status der Mieter auf Vormieter setzen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Mietstatus ändern oder löschen")
        End If

        For w = 1 To rMTLst.Count_MVERTRAG_TOP
            Dim rKT As New MVERTRAG_TOP
            Dim rTS As New TOP_STATUS
            Dim rTT As New TOPS

            rKT = rMTLst.Get_MVERTRAG_TOP(w)

            Dim xTSListe As New TOP_STATUSListe

            ' Only this unit's rows that are linked to the contract and have status '6' are
            ' loaded. Rows of other parties stay untouched.
            xTSListe.Load_TOP_STATUS_Liste("", "WHERE TSTprojektnr = " & rKT.MVTprojektnr & " AND TSTeinheitennr = '" & Replace(rKT.MVTeinheitennr, "'", "''") & "'" &
                                           " AND TSTvertragsnr = " & rKT.MVTvertragsnr & " AND TSTvkstatus = '6'", Nothing)

            For ts = 1 To xTSListe.Count_TOP_STATUS

                rTS = xTSListe.Get_TOP_STATUS(ts)

                ' With Yes, the rows are kept as former tenants with status 7 and the rental
                ' period in the remark; otherwise they are deleted.
                If sStatus = 6 Then ' Status wird auf Vormieter gesetzt

                    ' For contract 8, a remark of exactly "Mietvertrag 8" is replaced by the begin
                    ' date, " bis " and the end. A longer remark loses "Mietvertrag 8" and gets
                    ' the period added on a new line.
                    If rTS.TSTbemerkung = "Mietvertrag " & Trim(rMVK.MVKvertragsnr) Then
                        rTS.TSTbemerkung = ""
                        rTS.TSTbemerkung = rMVK.MVKbeginn.ToShortDateString & " bis " & rMVK.MVKende
                    End If
                    If InStr(rTS.TSTbemerkung, "Mietvertrag " & rMVK.MVKvertragsnr) > 0 Then
                        rTS.TSTbemerkung = rTS.TSTbemerkung.Replace("Mietvertrag " & Trim(rMVK.MVKvertragsnr), "")
                        rTS.TSTbemerkung &= vbNewLine & rMVK.MVKbeginn.ToShortDateString & " bis " & rMVK.MVKende
                    End If

                    rTS.TSTvkstatus = "7"
                    rTS.TSTvertragsnr = 0
                    rTS.Update_TOP_STATUS(rTS, rTS.TSTprojektnr, rTS.TSTeinheitennr, rTS.TSTadnr)

                Else

                    rTS.Delete_TOP_STATUS(rTS)

                End If
            Next


            ' Recomputes the unit status after its rows were changed or deleted.
            TOPS_UpdateVKstatus(rKT.MVTprojektnr, rKT.MVTeinheitennr)

        Next

        Exit Function
Fehler:
        rC = MsgBox(Err().Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in TOP_STATUS_ResetVermietet")


    End Function

    ''' <summary>
    ''' Stamps TSTaeda with the current time and TSTaeuser with the Windows user on all rows of the
    ''' address number whose status is below '4'. It covers one project, or all projects when
    ''' xProjektnr is 0, and returns False when OleCommand reports failure.
    ''' </summary>
    Public Shared Function TOP_STATUS_RefreshDate(ByVal xProjektnr As Long, ByVal xAdnr As Long)
        '********************************************************************************************
        'Funktion: Refresh fürs Edit-Datum über TOP_STATUS
        '            Notwendig für Sync der Clients
        'Parameter: 
        '           xProjektnr = Projektnummer
        '           xAdnr   = lfd. Nr des Interessenten
        '************************************************************************************************

        Dim oCmd As New OleDb.OleDbCommand
        Dim rLST As OleDb.OleDbDataReader
        Dim rKVT As New KVERTRAG_TOPListe
        Dim a As Long
        Dim tmpSTR As String

        Try

            ' '4' is compared as a string, so values such as 1B or 3B also count as below it,
            ' while A does not.
            If xProjektnr = 0 Then
                ' The timestamp comes from Now.ToString, so its text follows the current culture's
                ' date format.
                tmpSTR = "UPDATE TOP_STATUS set TSTaeda = " & gAZ & Now.ToString & gAZ & ", " &
                    "TSTaeuser = ?" &
                    "  WHERE TSTvkstatus < '4' AND TSTadnr = " & xAdnr
            Else
                tmpSTR = "UPDATE TOP_STATUS set TSTaeda = " & gAZ & Now.ToString & gAZ & ", " &
                    "TSTaeuser = ?" &
                    "  WHERE TSTvkstatus < '4' AND TSTprojektnr = " & xProjektnr &
                    " AND TSTadnr = " & xAdnr
            End If


            oCmd = New OleDb.OleDbCommand(tmpSTR, gCnn)
            ' The single ? placeholder receives the user name, or an empty string when gWinUser is
            ' Nothing.
            oCmd.Parameters.AddWithValue("TSTaeuser", If(gWinUser, ""))

            If OleCommand(oCmd, "TOP_STATUS") = False Then
                Return False
            End If

        Catch ex As Exception
            rC = MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in TOP_STATUS_RefereshDate")
        End Try

    End Function

    ''' <summary>
    ''' Writes or removes a single TOP_STATUS row for project, unit and address. Action D deletes
    ''' it, and A deletes it and then inserts it with the given status and zeroed contract, EH
    ''' status, binding and credit fields. Any other action changes nothing, and address number 0 is
    ''' ignored.
    ''' </summary>
    Shared Sub TOP_STATUS_update(ByVal xProjektnr As Long, ByVal xEinheitennr As String,
                                  ByVal xAdnr As Long, ByVal xStatus As String, ByVal xAction As String)

        If xAdnr = 0 Then Exit Sub

        Dim rTS As New TOP_STATUS

        With rTS

            .TSTprojektnr = xProjektnr
            .TSTeinheitennr = xEinheitennr
            .TSTadnr = xAdnr
            .TSTvkstatus = xStatus
            .TSTvertragsnr = 0
            .TSTvkstatusEH = "0"
            .TSTbindung = "0"
            .TSTbonitaet = "0"

            If xAction = "D" Then
                rTS.Delete_TOP_STATUS(rTS)
            End If

            If xAction = "A" Then
                rTS.Delete_TOP_STATUS(rTS)
                rTS.Insert_TOP_STATUS(rTS)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Returns the text that TOPS_ReadInteressent gives for status "4" of the unit. On an error,
    ''' the message box is shown and the function falls through without a value.
    ''' </summary>
    Public Shared Function TOPS_ReadKäufer(ByVal xProjektnr As Long, ByVal xEinheitennr As String) As String

        '********************************************************************************************
        'Funktion: Käufer einer Einheit lesen
        '
        'Parameter: 
        '           xProjektnr = lfd. Projektnummer
        'Returns:   
        '
        'Bearbeitungsverlauf:
        '
        '     27.04.2018
        '
        '********************************************************************************************

        Dim oCmd As New OleDb.OleDbCommand
        Dim strText As String
        Dim datLST As OleDb.OleDbDataReader
        Dim strKäufer As String

        On Error GoTo Fehler

        'Read Käufer
        If strKäufer = "" Then
            ' strKäufer is never assigned before the test, and Nothing compares equal to "" in
            ' Visual Basic, so this call always runs.
            strKäufer = TOPS_ReadInteressent(xProjektnr, xEinheitennr, "4")
        End If

        Return strKäufer

Fehler:
        rC = MsgBox(Err().Number & " - " & ErrorToString, MsgBoxStyle.Critical, "Fehler in TOP_ReadKäufer")

    End Function

#End Region


End Class
