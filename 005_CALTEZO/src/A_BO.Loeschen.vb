' Deletes or retires unit (TOPS) records, addresses and stored files, and moves user assignments
' from one user to another, all through OLE DB commands on the shared gCnn connection.
' Einheit_löschen and Adresse_löschen first run a left-join query to find rows in other tables
' that still refer to the key. They then refuse, ask the user, or go ahead; going ahead removes or
' flags the main record and then clears dependent tables through Delete_ALL. Delete_ALL,
' Delete_ALL_user and SetLoeschKz each turn a table name and a WHERE text into one DELETE or
' UPDATE, hand it to OleCommand and report errors in a message box. String values inside those
' WHERE texts must already have their quotes doubled by the caller.
Imports System.IO
Imports GCON

Partial Public Class A_BO

#Region "TOPS"

    ''' <summary>
    ''' Returns True only after the unit row and its dependent rows have been deleted. It returns
    ''' False when a blocking reference exists or the user answers No. When Read_TOPS finds no unit,
    ''' nothing is assigned and the Boolean default False is returned.
    ''' </summary>
    Public Shared Function Einheit_löschen(ByVal xProjektnr As Long, ByVal xEinheitennr As String) As Boolean

        Dim TOP1 As New TOPS
        Dim GFAnh As New DOK_TOPListe

        TOP1 = TOP1.Read_TOPS(xProjektnr, xEinheitennr, "")
        If TOP1 IsNot Nothing Then

            ' Single quotes are doubled so the number can sit inside the quoted SQL literals here
            ' and in the Delete_ALL conditions below; for example a'b becomes a''b.
            xEinheitennr = Replace(xEinheitennr, "'", "''")
            ' Every join uses only the TOPS key, so the result is the product of each table's
            ' matches, with NULL where a table has none. Any table that has a match therefore
            ' shows a value in every row, which is why reading the first row is enough.
            Dim CheckString As String = "SELECT GFALL.GFprojektnr, KVERTRAG_TOP.KVTprojektnr, MVERTRAG_TOP.MVTprojektnr, DOK_TOP.DTOprojektnr, TOP_STATUS.TSTprojektnr, MAENGEL.MNGprojektnr " &
                                "FROM ((((((TOPS left join GFALL on TOPS.TOPprojektnr = GFALL.GFprojektnr and TOPS.TOPeinheitennr = GFALL.GFeinheitennr) " &
                                "left join KVERTRAG_TOP on TOPS.TOPprojektnr = KVERTRAG_TOP.KVTprojektnr and TOPS.TOPeinheitennr = KVERTRAG_TOP.KVTeinheitennr) " &
                                "left join MVERTRAG_TOP on TOPS.TOPprojektnr = MVERTRAG_TOP.MVTprojektnr and TOPS.TOPeinheitennr = MVERTRAG_TOP.MVTeinheitennr) " &
                                "left join DOK_TOP on TOPS.TOPprojektnr = DOK_TOP.DTOprojektnr and TOPS.TOPeinheitennr = DOK_TOP.DTOeinheitennr) " &
                                "left join TOP_STATUS on TOPS.TOPprojektnr = TOP_STATUS.TSTprojektnr and TOPS.TOPeinheitennr = TOP_STATUS.TSTeinheitennr) " &
                                "left join MAENGEL on TOPS.TOPprojektnr = MAENGEL.MNGprojektnr and TOPS.TOPeinheitennr = MAENGEL.MNGeinheitennr) " &
                                "WHERE TOPS.TOPprojektnr = " & xProjektnr & " AND TOPS.TOPeinheitennr = '" & xEinheitennr & "'"
            ' The reader runs on gCnn and is closed before Delete_TOPS and Delete_ALL issue
            ' further commands on the same connection.
            Dim CheckCmd As System.Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(CheckString, gCnn)
            Dim CheckRead As System.Data.OleDb.OleDbDataReader = CheckCmd.ExecuteReader
            ' DelCheckstring collects references that block the deletion outright. DelFragestring
            ' collects references that only lead to a Yes/No question. Both are built as lines
            ' starting with "- " and separated by vbCrLf.
            Dim DelCheckstring As String = ""
            Dim DelFragestring As String = ""

            If CheckRead.HasRows Then

                CheckRead.Read()

                ' A non-zero key means the joined table holds at least one row for this unit. With
                ' hits in GFALL and MAENGEL, the text becomes "- Geschäftsfälle" vbCrLf "-
                ' Mängelverwaltung".
                If syFunktionen.CheckDBNull(CheckRead("GFprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelCheckstring) = 0 Then
                        DelCheckstring = "- Geschäftsfälle"
                    Else
                        DelCheckstring = DelCheckstring & vbCrLf & "- Geschäftsfälle"
                    End If
                End If

                If syFunktionen.CheckDBNull(CheckRead("KVTprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelCheckstring) = 0 Then
                        DelCheckstring = "- Kaufverträge"
                    Else
                        DelCheckstring = DelCheckstring & vbCrLf & "- Kaufverträge"
                    End If
                End If

                If syFunktionen.CheckDBNull(CheckRead("MVTprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelCheckstring) = 0 Then
                        DelCheckstring = "- Mietverträge"
                    Else
                        DelCheckstring = DelCheckstring & vbCrLf & "- Mietverträge"
                    End If
                End If

                ' Documents and sales status go into the question list, so they do not block on
                ' their own.
                If syFunktionen.CheckDBNull(CheckRead("DTOprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelFragestring) = 0 Then
                        DelFragestring = "- Dokumente"
                    Else
                        DelFragestring = DelFragestring & vbCrLf & "- Dokumente"
                    End If
                End If

                If syFunktionen.CheckDBNull(CheckRead("TSTprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelFragestring) = 0 Then
                        DelFragestring = "- Verkaufsstatus"
                    Else
                        DelFragestring = DelFragestring & vbCrLf & "- Verkaufsstatus"
                    End If
                End If

                ' Defects are added to the blocking list, not the question list.
                If syFunktionen.CheckDBNull(CheckRead("MNGprojektnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                    If Len(DelCheckstring) = 0 Then
                        DelCheckstring = "- Mängelverwaltung"
                    Else
                        DelCheckstring = DelCheckstring & vbCrLf & "- Mängelverwaltung"
                    End If
                End If

            End If
            CheckRead.Close()

            ' Blocking references are checked first. If any exist, the question about documents or
            ' status is never shown, even when both lists are filled.
            If Len(DelCheckstring) > 0 Then
                DelCheckstring = "Einheit wird in folgenden Bereichen noch verwendet:" & vbCrLf & vbCrLf & DelCheckstring
                MsgBox(DelCheckstring, , "Einheit löschen")
                Einheit_löschen = False
                Exit Function
            Else
                If Len(DelFragestring) > 0 Then
                    DelFragestring = "Einheit wird in folgenden Bereichen noch verwendet:" & vbCrLf & vbCrLf & DelFragestring & vbCrLf & vbCrLf & "Einheit trotzdem löschen?"
                    ' DefaultButton2 makes No the preselected answer, so confirming with Enter
                    ' keeps the unit.
                    If MsgBox(DelFragestring, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Einheit löschen") = MsgBoxResult.No Then
                        Einheit_löschen = False
                        Exit Function
                    End If
                End If
            End If

            ' The two status fields are blanked on the object before it is handed to Delete_TOPS.
            TOP1.TOPehstatus = ""
            TOP1.TOPehstatus2 = ""
            TOP1.Delete_TOPS(TOP1)

            ' These tables are cleared only after the TOPS row is gone. The function returns True
            ' whatever these Delete_ALL calls report.
            Delete_ALL("TOPZST", "TZSprojektnr = " & xProjektnr & " AND TZSeinheitennr = '" & xEinheitennr & "'")
            Delete_ALL("TOPSNU", "TSNprojektnr = " & xProjektnr & " AND TSNeinheitennr = '" & xEinheitennr & "'")
            Delete_ALL("WIEDERVORLAGE", "TMNprojektnr = " & xProjektnr & " AND TMNeinheitennr = '" & xEinheitennr & "'")
            Delete_ALL("WWW", "WWprojektnr = " & xProjektnr & " AND WWeinheitennr = '" & xEinheitennr & "'")
            Delete_ALL("WWW_ANHANG", "WAprojektnr = " & xProjektnr & " AND WAeinheitennr = '" & xEinheitennr & "'")

            Einheit_löschen = True

        Else
            ' nicht gefunden
        End If
    End Function

#End Region

#Region "ADRESSE"

    ''' <summary>
    ''' With DelCheck True, the reference checks and questions run before the address is flagged.
    ''' With DelCheck False, all checks are skipped and the contact data is blanked instead. In both
    ''' cases the ADRESSE row itself is kept and only marked with ADloek = "*".
    ''' </summary>
    Public Shared Function Adresse_löschen(ByVal xAdnr As Long, Optional ByVal DelCheck As Boolean = True) As Boolean

        Dim Adr As New ADRESSE
        Dim rsADRESSE As System.Data.OleDb.OleDbDataReader

        Adr = Adr.Read_ADRESSE(xAdnr, False)
        If Adr IsNot Nothing Then

            If DelCheck Then
                Dim DelCheckstring As String = ""
                Dim AdresseListe As New ADRESSEListe
                ' An address whose ADfadnr points to this one and is not flagged as deleted blocks
                ' the deletion before any other check is made.
                AdresseListe.Load_ADRESSE_Liste("", "WHERE ADRESSE.ADfadnr = " & xAdnr & " AND ADRESSE.ADloek <> '*'", #1/1/1900#)
                If AdresseListe.Count_ADRESSE > 0 Then
                    DelCheckstring = "Diesem Kontakt sind andere Adressen zugeordnet"
                    MsgBox(DelCheckstring, , "Adresse löschen")
                    Adresse_löschen = False
                    Exit Function
                End If

                ' The joins all use ADadnr, so as in Einheit_löschen the first row already shows
                ' whether each table has any match. The only exception is TOP_STATUS, whose status
                ' value differs from row to row.
                Dim CheckString As String = "SELECT ADRESSE.ADadnr, KVERTRAG.KVKadnr, KVERTRAG1.KVKadnr2, AR.ARKadnr, WVERTRAG.WVadnr, ER.ERadnr, " &
                            "TOPS.TOPvkadnr, TOPS1.TOPvkadnr2, PJA1.PJAadnr, PJA2.PJAadnr2, MAENGEL.MNGadnrWV, " &
                            "TOP_STATUS.TSTadnr, TOP_STATUS.TSTvkstatus " &
                            "FROM (((((((((((ADRESSE left join KVERTRAG on ADRESSE.ADadnr = KVERTRAG.KVKadnr) " &
                            "left join KVERTRAG as KVERTRAG1 on ADRESSE.ADadnr = KVERTRAG1.KVKadnr2) " &
                            "left join AR on ADRESSE.ADadnr = AR.ARKadnr) " &
                            "left join WVERTRAG on ADRESSE.ADadnr = WVERTRAG.WVadnr) " &
                            "left join ER on ADRESSE.ADadnr = ER.ERadnr) " &
                            "left join TOPS on ADRESSE.ADadnr = TOPS.TOPvkadnr) " &
                            "left join TOPS as TOPS1 on ADRESSE.ADadnr = TOPS1.TOPvkadnr2) " &
                            "left join PROJEKT_AD as PJA1 on ADRESSE.ADadnr = PJA1.PJAadnr) " &
                            "left join PROJEKT_AD as PJA2 on ADRESSE.ADadnr = PJA2.PJAadnr2) " &
                            "left join MAENGEL on ADRESSE.ADadnr = MAENGEL.MNGadnrWV) " &
                            "left join TOP_STATUS on ADRESSE.ADadnr = TOP_STATUS.TSTadnr) " &
                            "WHERE ADRESSE.ADadnr = " & xAdnr
                Dim CheckCmd As System.Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(CheckString, gCnn)
                Dim CheckRead As System.Data.OleDb.OleDbDataReader = CheckCmd.ExecuteReader

                If CheckRead.HasRows Then

                    CheckRead.Read()

                    ' Purchase contracts block whether the address is stored as the first or the
                    ' second party (KVKadnr or KVKadnr2); unit and project links are checked on
                    ' both columns in the same way.
                    If syFunktionen.CheckDBNull(CheckRead("KVKadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Or
                       syFunktionen.CheckDBNull(CheckRead("KVKadnr2"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Kaufverträge", DelCheckstring & vbCrLf & "- Kaufverträge")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("TOPvkadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Or
                       syFunktionen.CheckDBNull(CheckRead("TOPvkadnr2"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Einheiten", DelCheckstring & vbCrLf & "- Einheiten")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("ARKadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Ausgangsrechnungen", DelCheckstring & vbCrLf & "- Ausgangsrechnungen")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("WVadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Werkverträge", DelCheckstring & vbCrLf & "- Werkverträge")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("ERadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Eingangsrechnungen", DelCheckstring & vbCrLf & "- Eingangsrechnungen")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("PJAadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Or
                       syFunktionen.CheckDBNull(CheckRead("PJAadnr2"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Projektadressen", DelCheckstring & vbCrLf & "- Projektadressen")
                    End If

                    If syFunktionen.CheckDBNull(CheckRead("MNGadnrWV"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Mängelverwaltung", DelCheckstring & vbCrLf & "- Mängelverwaltung")
                    End If

                    ' A status row counts only when its TSTvkstatus is "4". Other status rows do
                    ' not block and are deleted further down.
                    ' Several status rows may exist, so every joined row is checked.
                    Dim TstKaeufer As Boolean = False
                    ' The loop starts on the row already read above and reads on until a buyer
                    ' status is found or the rows run out. A Do...Loop While is used so the first
                    ' row is checked without calling Read again.
                    Do
                        If syFunktionen.CheckDBNull(CheckRead("TSTadnr"), syKonstanten.enumObjectType.OTYPE_INTEGER) <> 0 And
                           syFunktionen.CheckDBNull(CheckRead("TSTvkstatus"), syKonstanten.enumObjectType.OTYPE_STRING) = "4" Then
                            TstKaeufer = True
                        End If
                    Loop While Not TstKaeufer AndAlso CheckRead.Read()
                    If TstKaeufer Then
                        DelCheckstring = IIf(Len(DelCheckstring) = 0, "- Verkaufsstatus (Käufer)", DelCheckstring & vbCrLf & "- Verkaufsstatus (Käufer)")
                    End If

                End If
                CheckRead.Close()

                ' Any entry here refuses the deletion without offering a choice.
                If Len(DelCheckstring) > 0 Then
                    DelCheckstring = "Adresse wird in folgenden Bereichen noch verwendet:" & vbCrLf & vbCrLf & DelCheckstring
                    MsgBox(DelCheckstring, , "Adresse löschen")
                    Adresse_löschen = False
                    Exit Function
                End If

                ' GF
                CheckString = "SELECT * FROM GFALL_VTL WHERE GFVadnr = " & xAdnr
                CheckCmd = New OleDb.OleDbCommand(CheckString, gCnn)
                CheckRead = CheckCmd.ExecuteReader
                If CheckRead.HasRows Then
                    ' The reader is closed before the message box in both branches, so gCnn is
                    ' free for the later commands.
                    CheckRead.Close()
                    If MsgBox("A C H T U N G:" & vbCrLf & "Zu diesem Kontakt vorhandene Geschäftsfälle werden ebenfalls gelöscht !" & vbCrLf & "Soll der Kontakt trotzdem gelöscht werden?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Adresse löschen - WARNUNG") = MsgBoxResult.Yes Then

                    Else
                        Adresse_löschen = False
                        Exit Function
                    End If
                Else
                    CheckRead.Close()
                End If

            End If

            With Adr
                ' Only the DelCheck False path blanks address, phone, fax and mail fields and
                ' prefixes the remark. This keeps a visible trace of why the record was emptied.
                If DelCheck = False Then
                    .ADstrasse = ""
                    .ADplz = ""
                    .ADort = ""
                    .ADemail = ""
                    .ADtelf = ""
                    .ADtelp = ""
                    .ADmobil1 = ""
                    .ADmobil2 = ""
                    .ADfaxf = ""
                    .ADfaxp = ""
                    .ADbemerkung = "gelöscht wg. DSGVO" & vbCrLf & .ADbemerkung
                End If
                ' The address is flagged, not deleted, so rows elsewhere that still hold ADadnr
                ' can still find it.
                .ADloek = "*"
                .Update_ADRESSE(Adr)
            End With

            ' The remaining link tables are hard-deleted by address number. Their results do not
            ' affect the True returned below.
            Delete_ALL("AD_CI", "ACIadnr = " & xAdnr)
            Delete_ALL("AD_INT", "ADIadnr = " & xAdnr)
            Delete_ALL("AD_FLD", "ADFadnr = " & xAdnr)

            Delete_ALL("BENUTZER_AD", "USAadnr = " & xAdnr)
            ' Verlauf
            Delete_ALL("DOK_AD", "DADadnr = " & xAdnr)

            Delete_ALL("GFALL_VTL", "GFVadnr = " & xAdnr)
            Delete_ALL("GRUPPE_MBR", "GRMadnr = " & xAdnr)
            Delete_ALL("PROJEKT_AD", "PJAadnr = " & xAdnr)

            ' All status rows for the address are removed here. When checks ran, a buyer status
            ' with "4" would already have stopped the deletion above.
            Delete_ALL("TOP_STATUS", "TSTadnr = " & xAdnr)

            Delete_ALL("WIEDERVORLAGE", "TMNadnr = " & xAdnr)

            Adresse_löschen = True

        Else

        End If

    End Function


    ' Löschen eines Datensatzes
    Public Shared Function Delete_ALL(ByVal nFromTable As String, ByVal gSQLwhere As String) As Boolean
        On Error GoTo errors

        Dim cmd As String
        Dim OleCmd As System.Data.OleDb.OleDbCommand

        cmd = "DELETE FROM " & nFromTable & " WHERE " & gSQLwhere
        OleCmd = New System.Data.OleDb.OleDbCommand(cmd, gCnn)
        If OleCommand(OleCmd, nFromTable) = False Then
            Delete_ALL = False
            Exit Function
        End If

        Delete_ALL = True
        Exit Function

errors:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ALL (" & nFromTable & ")")
        Delete_ALL = False

    End Function

    ' dto. Übergabe der Connection
    Public Shared Function Delete_ALL(ByVal nFromTable As String, ByVal gSQLwhere As String, ByVal nCnnThread As System.Data.OleDb.OleDbConnection) As Boolean
        On Error GoTo errors

        Dim cmd As String
        Dim OleCmd As System.Data.OleDb.OleDbCommand

        cmd = "DELETE FROM " & nFromTable & " WHERE " & gSQLwhere
        OleCmd = New System.Data.OleDb.OleDbCommand(cmd, nCnnThread)
        If OleCommand(OleCmd, nFromTable) = False Then
            Delete_ALL = False
            Exit Function
        End If

        Delete_ALL = True
        Exit Function

errors:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ALL (" & nFromTable & ")")
        Delete_ALL = False

    End Function

    ''' <summary>
    ''' Appends "AND ReportUser = '&lt;gWinUser&gt;'", so only rows of the current Windows user are
    ''' removed. For example, ("T", "X = 1") gives "DELETE FROM T WHERE X = 1 AND ReportUser =
    ''' 'name'". Because AND binds tighter than OR, a condition containing OR must be put in
    ''' parentheses by the caller.
    ''' </summary>
    Public Shared Function Delete_ALL_user(ByVal nFromTable As String, ByVal gSQLwhere As String) As Boolean
        On Error GoTo errors

        Dim cmd As String
        Dim OleCmd As System.Data.OleDb.OleDbCommand

        cmd = "DELETE FROM " & nFromTable & " WHERE " & gSQLwhere & " AND ReportUser = '" & Replace(gWinUser, "'", "''") & "'"
        OleCmd = New System.Data.OleDb.OleDbCommand(cmd, gCnn)
        If OleCommand(OleCmd, nFromTable) = False Then
            Delete_ALL_user = False
            Exit Function
        End If

        Delete_ALL_user = True
        Exit Function

errors:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ALL_user (" & nFromTable & ")")
        Delete_ALL_user = False

    End Function

    ''' <summary>
    ''' Marks rows as deleted instead of removing them. nPfx is the table's column prefix: with "AD"
    ''' the UPDATE sets ADloek = '*', ADaeda to the current time and ADaeuser to gWinUser. Date and
    ''' user are wrapped in gAZ, and Now() is turned into text in the current culture's format.
    ''' </summary>
    Public Shared Function SetLoeschKz(ByVal nFromTable As String, ByVal nPfx As String, ByVal gSQLwhere As String) As Boolean
        On Error GoTo errors

        Dim cmd As String
        Dim OleCmd As System.Data.OleDb.OleDbCommand

        cmd = "UPDATE " & nFromTable & " SET " & nPfx & "loek = '*', " & nPfx & "aeda = " & gAZ & Now() & gAZ & ", " & nPfx & "aeuser = " & gAZ & gWinUser & gAZ & " WHERE " & gSQLwhere
        OleCmd = New System.Data.OleDb.OleDbCommand(cmd, gCnn)
        If OleCommand(OleCmd, nFromTable) = False Then
            SetLoeschKz = False
            Exit Function
        End If

        SetLoeschKz = True
        Exit Function

errors:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in DeleteKz_ALL (" & nFromTable & ")")
        SetLoeschKz = False

    End Function

#End Region

#Region "SYSTORE"

    ''' <summary>
    ''' Deletes the stored file first and the SYSTORE record afterwards. The record is deleted even
    ''' when neither file deletion attempt succeeds.
    ''' </summary>
    Public Shared Function syStore_löschen(ByVal xStoreid As Long)
        Dim syS As New SYSTORE


        syS = syS.Read_SYSTORE(xStoreid)
        If syS IsNot Nothing Then

            If syFunktionen.FileDelete(syFunktionen.xFilePath(gFilePath & syS.STfilename)) = False Then
                Try
                    ' The fallback keeps the first 12 characters of the resolved path and appends
                    ' "*". Any exception from this attempt is swallowed, so control always reaches
                    ' Delete_SYSTORE.
                    File.Delete(syFunktionen.xFilePath(gFilePath & syS.STfilename).Substring(0, 12) & "*")
                Catch ex As Exception
                End Try
            End If
            syS.Delete_SYSTORE(syS)
        End If

    End Function

#End Region

#Region "Kommunikation"

    ''' <summary>
    ''' Moves every assignment of user xBenutzer to yBenutzer across project, address, defect,
    ''' follow-up and incoming-invoice columns. Each UPDATE is executed on its own, one after
    ''' another.
    ''' </summary>
    Public Shared Sub Benutzer_umbuchen(ByVal xBenutzer As String, ByVal yBenutzer As String)

        Dim cmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim GBCom As String

        Try

            ' Quote doubling here covers all the statements below, since every one embeds the two
            ' names as quoted literals.
            xBenutzer = Replace(xBenutzer, "'", "''")
            yBenutzer = Replace(yBenutzer, "'", "''")

            GBCom = "UPDATE PROJEKT set PJsachb = '" & yBenutzer & "' where PJsachb = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE PROJEKT set PJuserfibu = '" & yBenutzer & "' where PJuserfibu = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE PROJEKT set PJuserfibu2 = '" & yBenutzer & "' where PJuserfibu2 = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE PROJEKT set PJuserZF = '" & yBenutzer & "' where PJuserZF = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE PROJEKT set PJuserZF2 = '" & yBenutzer & "' where PJuserZF2 = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE PROJEKT set PJuserPF1 = '" & yBenutzer & "' where PJuserPF1 = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()
            GBCom = "UPDATE PROJEKT set PJuserPF2 = '" & yBenutzer & "' where PJuserPF2 = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE ADRESSE set ADzustaendig = '" & yBenutzer & "' where ADzustaendig = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE MAENGEL set MNGzustaendig = '" & yBenutzer & "' where MNGzustaendig = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            GBCom = "UPDATE WIEDERVORLAGE set TMNbenutzer = '" & yBenutzer & "' where TMNbenutzer = '" & xBenutzer & "'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

            ' For incoming invoices, ERfbuser is moved only where ERfbstatus is '1' and ERfbuser2
            ' only where it is '0'. Invoices with any other status keep their user.
            GBCom = "UPDATE ER set ERfbuser = '" & yBenutzer & "' where ERfbuser = '" & xBenutzer & "' and ERfbstatus = '1'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()
            GBCom = "UPDATE ER set ERfbuser2 = '" & yBenutzer & "' where ERfbuser2 = '" & xBenutzer & "' and ERfbstatus = '0'"
            cmd = New OleDb.OleDbCommand(GBCom, gCnn)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ' GBCom still holds the statement that failed. Updates executed before it stay in
            ' effect, and those after it are not run.
            MsgBox("Fehler beim Umschreiben der Benutzer" & vbCrLf & ex.ToString & vbCrLf & GBCom, , "Benutzer umschreiben")
        End Try

    End Sub


#End Region

End Class
