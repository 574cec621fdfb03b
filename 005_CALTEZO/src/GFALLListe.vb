Imports GCON

''' <summary>
''' Loads GFALL rows into an in-memory list for display and lookup. Each Load_* method rebuilds the
''' same private list from its own query, so the list holds only the result of the most recent load.
''' Get_GFALL and Count_GFALL read whatever that load left behind.
''' </summary>
Public Class GFALLListe
    ''' <summary>
    ''' Non-generic SortedList whose keys are Long counters 1, 2, 3 … assigned in the order records
    ''' are stored. Ordering by key therefore reproduces the row order of the query, not any GFALL
    ''' column. The values are GFALL objects, one per stored record.
    ''' </summary>
    Private lstGFALL As New SortedList

    ''' <summary>
    ''' Runs the main list query and collapses its rows into one GFALL per GFgfnummer. Because GFALL
    ''' is left-joined to GFALL_VTL, one GFALL row comes back once per GFALL_VTL match. The loop
    ''' merges consecutive rows with the same number and joins their GFVsort values into one string.
    ''' Rows failing the confidentiality check, and KV rows when gSecVKpreise is set, are dropped
    ''' before grouping. A record is stored only when a row with a different number arrives, or
    ''' after the loop for the last group.
    ''' </summary>
    Public Sub Load_GFALL_Liste(gSQLlimit As String, gSQLwhere As String)

        Dim mRec As GFALL
        Dim mRecAlt As GFALL
        ' GFgfnummer of the group currently held in mRec. A value of 0 means no group has been
        ' started yet, which sends the next kept row into the first-row branch.
        Dim intAnzTxt As Long
        ' Number of rows read so far for the current group, starting at 1 for its first row. It
        ' limits how many GFVsort values are joined into FBsort.
        Dim intAnzSort As Long
        ' Running key for lstGFALL. It is incremented before every Add, so the first stored record
        ' gets key 1 and keys never repeat within one load.
        Dim lngCountGefundeneDS As Long '---  Anzahl gefundener DS
        Dim cmd As OleDb.OleDbCommand
        Dim daReader As OleDb.OleDbDataReader
        Dim Sql As String
        ' GFVsort values of the current group, joined with " | ". It lives outside mRec and is
        ' only written into the stored copy as _GFVsort.
        Dim FBsort As String

        ' The list is emptied before the query runs. A failed load therefore leaves only the
        ' records stored before the error, not those of an earlier load.
        Call lstGFALL.Clear()
        mRec = New GFALL()
        ' From here on, any runtime error jumps to L1, which closes the reader and reports the
        ' error instead of raising it to the caller.
        On Error GoTo L1

        ' The caller's filter text is passed through gSQLwhereComplete together with the column
        ' name GFprojektnr. The result is what gets appended after the FROM clause.
        gSQLwhere = gSQLwhereComplete("GFprojektnr", gSQLwhere)

        '---  Das TOP TMNid gibt's nur beim Laden von GFALL_Liste!!
        Sql = "SELECT " & gSQLlimit & " (SELECT TOP 1 TMNid from WIEDERVORLAGE WHERE GFALL.GFgfnummer = WIEDERVORLAGE.TMNgfnummer and TMNerledigt = 0) as TMNid, GFALL_VTL.GFVsort, PROJEKT.PJkurzzeichen, PROJEKT.PJname, GFALL.* " &
              "FROM ((GFALL LEFT JOIN GFALL_VTL on GFALL.GFgfnummer = GFALL_VTL.GFVgfnummer) LEFT JOIN PROJEKT on GFALL.GFprojektnr = PROJEKT.PJprojektnr) " & gSQLwhere

        ' gSQLlimit is placed verbatim right after SELECT and gSQLwhere right after the joins, so
        ' both must be complete SQL fragments. The correlated subquery yields at most one TMNid
        ' per row, from a WIEDERVORLAGE entry with the same GFgfnummer and TMNerledigt = 0.
        ' Grouping needs all rows of one GFgfnummer to arrive next to each other, which only the
        ' ordering in gSQLwhere can ensure. If they are split, the same number is stored more than
        ' once.
        cmd = New OleDb.OleDbCommand(Sql, gCnn)

        ' Timing markers go to the trace listeners before and after query execution and after the
        ' list is built. Each is tab-separated with the time of day, so the duration of each stage
        ' can be read off.
        Trace.WriteLine("GF" & vbTab & "vor ExecuteReader" & vbTab & Now.TimeOfDay.ToString)
        daReader = cmd.ExecuteReader()
        Trace.WriteLine("GF" & vbTab & "nach ExecuteReader" & vbTab & Now.TimeOfDay.ToString)

        FBsort = ""

        ' With no rows, the whole grouping block is skipped, including the final store, so the
        ' list stays empty.
        If daReader.HasRows Then
            Do While daReader.Read()

                '---  keine vertraulichen anzeigen, oder eigene anzeigen
                If CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) > "0" Then
                    ' A row counts as confidential when its GFvertraulich text compares above "0".
                    ' It is kept if the current Windows user created it (GFeruser equals gWinUser)
                    ' or if gUSRvertraulich reaches the row's level. Otherwise Continue Do drops
                    ' it before it can touch intAnzTxt, mRec or FBsort. The two empty branches
                    ' exist only to fall through to the grouping code.
                    If CheckDBNull(daReader!GFeruser, enumObjectType.StrType) = gWinUser Then
                        '---  eigen > anzeigen
                    ElseIf gUSRvertraulich >= CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) Then
                        '---  OK
                    Else
                        '---  wer nicht die nötige vertraulichkeit hat, wird nicht angezeigt
                        Continue Do
                    End If
                Else
                    '---  SecVKP >>> Kein Vorlageneinkauf anzeigen.   >>> KV
                    If gSecVKpreise And CheckDBNull(daReader!GFlink, enumObjectType.StrType) = "KV" Then
                        ' Only non-confidential rows reach this check: with gSecVKpreise set, rows
                        ' whose GFlink is "KV" are dropped. Confidential rows that passed the
                        ' check above are kept whatever their GFlink.
                        Continue Do
                    End If
                End If

                ' First kept row of the whole result. It opens the first group by filling mRec
                ' from this row, without storing anything yet.
                If intAnzTxt = 0 Then
                    intAnzSort = 1
                    ' If this row's GFgfnummer is 0, intAnzTxt stays 0. The next kept row then
                    ' takes this branch again and overwrites mRec, so such a row is never stored
                    ' on its own.
                    intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)
                    mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                    mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                    mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                    mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                    mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                    mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
                    mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                    mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                    mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                    mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                    mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                    mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                    mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                    mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                    mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                    mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                    mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                    mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                    mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                    mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                    mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                    mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                    mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                    mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                    mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                    mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                    '----------------------
                    '  weitere Werte
                    mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    ' _TMNid comes from the subquery column and is read only in this loader; the
                    ' other loaders do not select TMNid.
                    mRec._TMNid = CheckDBNull(daReader!TMNid, enumObjectType.LngType)
                    mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                    mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                    mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                Else
                    ' A different GFgfnummer ends the current group: the finished group in mRec is
                    ' copied out and stored, then mRec is refilled from the current row. For
                    ' example, rows numbered 7, 7, 9 store the 7 record, with both GFVsort values,
                    ' when the 9 row arrives. The 9 record is stored only after the loop.
                    If intAnzTxt <> CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType) Then

                        ' mRec is one object reused for every group, so a fresh GFALL receives the
                        ' field values. Storing mRec itself would leave every list entry pointing
                        ' at the same, last-filled object.
                        mRecAlt = New GFALL
                        mRecAlt.GFprojektnr = mRec.GFprojektnr
                        mRecAlt.GFgfnummer = mRec.GFgfnummer
                        mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                        mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                        mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                        mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                        mRecAlt.GFerposnr = mRec.GFerposnr
                        mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                        mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                        mRecAlt.GFbemerkung = mRec.GFbemerkung
                        mRecAlt.GFdatum = mRec.GFdatum
                        mRecAlt.GFwvdatum = mRec.GFwvdatum
                        mRecAlt.GFsortierung = mRec.GFsortierung
                        mRecAlt.GFkategorie = mRec.GFkategorie
                        mRecAlt.GFstatus = mRec.GFstatus
                        mRecAlt.GFmangelId = mRec.GFmangelId
                        mRecAlt.GFfiletype = mRec.GFfiletype
                        mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                        mRecAlt.GFlink = mRec.GFlink
                        mRecAlt.GFvertraulich = mRec.GFvertraulich
                        mRecAlt.GFvbez = mRec.GFvbez
                        mRecAlt.GFklasse = mRec.GFklasse
                        mRecAlt.GFdocs = mRec.GFdocs
                        mRecAlt.GFloek = mRec.GFloek
                        mRecAlt.GFaeda = mRec.GFaeda
                        mRecAlt.GFaeuser = mRec.GFaeuser
                        mRecAlt.GFerda = mRec.GFerda
                        mRecAlt.GFeruser = mRec.GFeruser
                        '----------------------
                        '  weitere Werte
                        mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                        mRecAlt._TMNid = mRec._TMNid
                        ' The joined GFVsort text of the finished group is taken from FBsort here,
                        ' before FBsort is reset for the next group further down.
                        mRecAlt._GFVsort = FBsort
                        mRecAlt.GFAstoreid = mRec.GFAstoreid
                        ' The project short name and name are copied only when GFprojektnr is
                        ' non-zero, since the numeric value is tested as a Boolean. A value of 0
                        ' leaves those two fields as New GFALL set them.
                        If mRecAlt.GFprojektnr Then
                            mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                            mRecAlt._PJname = mRec._PJname
                        End If

                        ' The counter is raised before Add, so keys run 1, 2, 3 … and Add never
                        ' meets an existing key.
                        lngCountGefundeneDS += 1
                        lstGFALL.Add(lngCountGefundeneDS, mRecAlt)

                        ' Refill mRec from the current row, which is the first row of the new
                        ' group.
                        mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                        mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                        mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                        mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                        mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                        mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)

                        mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                        mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                        mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                        mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                        mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                        mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                        mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                        mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                        mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                        mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                        mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                        mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                        mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                        mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                        mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                        mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                        mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                        mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                        mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                        mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                        '----------------------
                        '  weitere Werte
                        mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec._TMNid = CheckDBNull(daReader!TMNid, enumObjectType.LngType)
                        mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                        mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                        mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                        ' The new group's number and first GFVsort value replace the old ones.
                        ' This must come after the copy above, which still needed the old FBsort.
                        intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)

                        ' Reset to 1 because the current row is the first of the new group.
                        intAnzSort = 1

                    Else
                        ' Same GFgfnummer as the current group, so only the GFVsort value is used
                        ' and all other columns of the repeated row are ignored. Rows 2 to 39 of a
                        ' group each append their value, row 40 appends "weitere ..." instead, and
                        ' later rows add nothing. A group of 45 rows thus ends with 39 sort values
                        ' followed by "weitere ...".
                        intAnzSort += 1
                        If intAnzSort < 40 Then
                            FBsort = String.Format("{0} | {1}", FBsort, CheckDBNull(daReader!GFVsort, enumObjectType.StrType))
                        End If
                        If intAnzSort = 40 Then
                            FBsort = String.Format("{0} | {1}", FBsort, "weitere ...")
                        End If
                    End If
                End If
            Loop

            ' Groups are stored only when the next group begins, so the last group is still in
            ' mRec after the loop and is stored here. The test treats GFgfnummer as a Boolean and
            ' skips the store when it is 0.
            If mRec.GFgfnummer Then
                mRecAlt = New GFALL
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFgfnummer = mRec.GFgfnummer
                mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                mRecAlt.GFerposnr = mRec.GFerposnr
                mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                mRecAlt.GFbemerkung = mRec.GFbemerkung
                mRecAlt.GFdatum = mRec.GFdatum
                mRecAlt.GFwvdatum = mRec.GFwvdatum
                mRecAlt.GFsortierung = mRec.GFsortierung
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFkategorie = mRec.GFkategorie
                mRecAlt.GFstatus = mRec.GFstatus
                mRecAlt.GFmangelId = mRec.GFmangelId
                mRecAlt.GFfiletype = mRec.GFfiletype
                mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                mRecAlt.GFlink = mRec.GFlink
                mRecAlt.GFvertraulich = mRec.GFvertraulich
                mRecAlt.GFvbez = mRec.GFvbez
                mRecAlt.GFklasse = mRec.GFklasse
                mRecAlt.GFdocs = mRec.GFdocs
                mRecAlt.GFloek = mRec.GFloek
                mRecAlt.GFaeda = mRec.GFaeda
                mRecAlt.GFaeuser = mRec.GFaeuser
                mRecAlt.GFerda = mRec.GFerda
                mRecAlt.GFeruser = mRec.GFeruser
                '----------------------
                '  weitere Werte
                mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                mRecAlt._TMNid = mRec._TMNid
                ' FBsort still holds the joined values of this last group, because no later row
                ' reset it.
                mRecAlt._GFVsort = FBsort
                mRecAlt.GFAstoreid = mRec.GFAstoreid
                If mRecAlt.GFprojektnr Then
                    mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                    mRecAlt._PJname = mRec._PJname
                End If

                lngCountGefundeneDS += 1
                lstGFALL.Add(lngCountGefundeneDS, mRecAlt)
            End If

        End If

        ' Closing here means no open reader is left on gCnn after a normal run; the error path
        ' closes it at L1 instead.
        Call daReader.Close()

        Trace.WriteLine("GF" & vbTab & "nach laden SortedList" & vbTab & Now.TimeOfDay.ToString)

        ' Ends the normal path so execution does not fall into the error handler below.
        Exit Sub

L1:
        ' daReader is Nothing when the error happened before ExecuteReader returned, hence the
        ' check before closing.
        If daReader IsNot Nothing AndAlso Not daReader.IsClosed Then daReader.Close()
        ' The error is shown to the user and swallowed. The caller gets no exception and finds
        ' lstGFALL holding whatever was stored before the failure.
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Load_GFALL")

    End Sub
    ''' <summary>
    ''' Variant of Load_GFALL_Liste whose query also left-joins GFALL_MG, so gSQLwhere can filter on
    ''' its columns. It uses the same grouping by consecutive GFgfnummer and the same
    ''' confidentiality check. It has no KV filter, no limit on joined GFVsort values, no TMNid
    ''' subquery and no trace output, and the filter text is used exactly as passed.
    ''' </summary>
    Public Sub Load_GFALL_Liste_MNG(gSQLlimit As String, gSQLwhere As String)
        Dim mRec As GFALL
        Dim mRecAlt As GFALL
        Dim intAnzTxt As Long
        Dim lngCountGefundeneDS As Long '---  Anzahl gefundener DS
        Dim cmd As OleDb.OleDbCommand
        Dim daReader As OleDb.OleDbDataReader
        Dim Sql As String
        Dim FBsort As String

        Call lstGFALL.Clear()
        mRec = New GFALL()
        On Error GoTo L1

        ' Each GFALL row now comes back once for every combination of matching GFALL_MG and
        ' GFALL_VTL rows, and all of them fall into one group. For example, two GFALL_MG rows and
        ' three GFALL_VTL rows give six rows for one GFgfnummer. Each GFVsort value is then
        ' appended to FBsort once per GFALL_MG match.
        Sql = "SELECT " & gSQLlimit &
              " GFALL.*, GFALL_VTL.GFVsort, PROJEKT.PJkurzzeichen, PROJEKT.PJname " &
              "FROM ((( GFALL LEFT JOIN GFALL_MG ON GFALL.GFgfnummer = GFALL_MG.GFMgfnummer)      " &
                      "LEFT JOIN GFALL_VTL on GFALL.GFgfnummer = GFALL_VTL.GFVgfnummer)       " &
                      "LEFT JOIN PROJEKT on GFALL.GFprojektnr = PROJEKT.PJprojektnr) " & gSQLwhere
        cmd = New OleDb.OleDbCommand(Sql, gCnn)

        daReader = cmd.ExecuteReader()

        If daReader.HasRows Then
            Do While daReader.Read()

                '---  keine für andere vertrauliche anzeigen, oder eigene anzeigen
                If CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) > "0" Then
                    ' Same rule as in Load_GFALL_Liste: confidential rows stay only for their
                    ' creator or for a user whose gUSRvertraulich reaches the row's level. This
                    ' loader has no GFlink check.
                    If CheckDBNull(daReader!GFeruser, enumObjectType.StrType) = gWinUser Then
                        '---  eigen > anzeigen
                    ElseIf gUSRvertraulich >= CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) Then
                        '---  OK
                    Else
                        '---  wer nicht die nötige vertraulichkeit hat, wird nicht angezeigt
                        Continue Do
                    End If
                End If

                ' No row counter is kept here, so nothing limits the length of FBsort.
                If intAnzTxt = 0 Then
                    intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)
                    mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                    mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                    mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                    mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                    mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                    mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
                    mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                    mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                    mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                    mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                    mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                    mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                    mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                    mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                    mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                    mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                    mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                    mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                    mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                    mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                    mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                    mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                    mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                    mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                    mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                    mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                    '----------------------
                    '  weitere Werte
                    mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                    mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                    mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                Else
                    ' Group change handled as in Load_GFALL_Liste: copy mRec into a new object,
                    ' store it under the next key, then refill mRec from the current row.
                    If intAnzTxt <> CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType) Then
                        mRecAlt = New GFALL
                        mRecAlt.GFprojektnr = mRec.GFprojektnr
                        mRecAlt.GFgfnummer = mRec.GFgfnummer
                        mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                        mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                        mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                        mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                        mRecAlt.GFerposnr = mRec.GFerposnr
                        mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                        mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                        mRecAlt.GFbemerkung = mRec.GFbemerkung
                        mRecAlt.GFdatum = mRec.GFdatum
                        mRecAlt.GFwvdatum = mRec.GFwvdatum
                        mRecAlt.GFsortierung = mRec.GFsortierung
                        mRecAlt.GFkategorie = mRec.GFkategorie
                        mRecAlt.GFstatus = mRec.GFstatus
                        mRecAlt.GFmangelId = mRec.GFmangelId
                        mRecAlt.GFfiletype = mRec.GFfiletype
                        mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                        mRecAlt.GFlink = mRec.GFlink
                        mRecAlt.GFvertraulich = mRec.GFvertraulich
                        mRecAlt.GFvbez = mRec.GFvbez
                        mRecAlt.GFklasse = mRec.GFklasse
                        mRecAlt.GFdocs = mRec.GFdocs
                        mRecAlt.GFloek = mRec.GFloek
                        mRecAlt.GFaeda = mRec.GFaeda
                        mRecAlt.GFaeuser = mRec.GFaeuser
                        mRecAlt.GFerda = mRec.GFerda
                        mRecAlt.GFeruser = mRec.GFeruser
                        '----------------------
                        '  weitere Werte
                        mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                        ' This loader reads no TMNid column, so mRec._TMNid keeps whatever value
                        ' it was given when mRec was created.
                        mRecAlt._TMNid = mRec._TMNid
                        mRecAlt._GFVsort = FBsort
                        ' Project short name and name are copied unconditionally here, without the
                        ' non-zero GFprojektnr test used in Load_GFALL_Liste.
                        mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                        mRecAlt._PJname = mRec._PJname
                        mRecAlt.GFAstoreid = mRec.GFAstoreid

                        lngCountGefundeneDS = lngCountGefundeneDS + 1
                        lstGFALL.Add(lngCountGefundeneDS, mRecAlt)

                        mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                        mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                        mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                        mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                        mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                        mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
                        mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                        mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                        mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                        mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                        mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                        mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                        mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                        mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                        mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                        mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                        mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                        mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                        mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                        mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                        mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                        mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                        mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                        mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                        mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                        mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                        '----------------------
                        '  weitere Werte
                        mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                        mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                        mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                        ' The new group's number and sort text are set only after the copy above
                        ' has taken the old FBsort.
                        intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)

                    Else
                        ' Every further row of the same group appends its GFVsort value with no
                        ' cap, so a group of 100 rows yields 100 values separated by " | ".
                        FBsort = String.Format("{0} | {1}", FBsort, CheckDBNull(daReader!GFVsort, enumObjectType.StrType))
                    End If
                End If
            Loop
            ' Stores the last group, which no following row could trigger; skipped when
            ' mRec.GFgfnummer is 0.
            If mRec.GFgfnummer Then
                mRecAlt = New GFALL
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFgfnummer = mRec.GFgfnummer
                mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                mRecAlt.GFerposnr = mRec.GFerposnr
                mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                mRecAlt.GFbemerkung = mRec.GFbemerkung
                mRecAlt.GFdatum = mRec.GFdatum
                mRecAlt.GFwvdatum = mRec.GFwvdatum
                mRecAlt.GFsortierung = mRec.GFsortierung
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFkategorie = mRec.GFkategorie
                mRecAlt.GFstatus = mRec.GFstatus
                mRecAlt.GFmangelId = mRec.GFmangelId
                mRecAlt.GFfiletype = mRec.GFfiletype
                mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                mRecAlt.GFlink = mRec.GFlink
                mRecAlt.GFvertraulich = mRec.GFvertraulich
                mRecAlt.GFvbez = mRec.GFvbez
                mRecAlt.GFklasse = mRec.GFklasse
                mRecAlt.GFdocs = mRec.GFdocs
                mRecAlt.GFloek = mRec.GFloek
                mRecAlt.GFaeda = mRec.GFaeda
                mRecAlt.GFaeuser = mRec.GFaeuser
                mRecAlt.GFerda = mRec.GFerda
                mRecAlt.GFeruser = mRec.GFeruser

                '----------------------
                '  weitere Werte
                mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                ' This final copy sets no _TMNid, unlike the copy made at a group change.
                mRecAlt._GFVsort = FBsort
                mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                mRecAlt._PJname = mRec._PJname
                mRecAlt.GFAstoreid = mRec.GFAstoreid

                lngCountGefundeneDS = lngCountGefundeneDS + 1
                lstGFALL.Add(lngCountGefundeneDS, mRecAlt)
            End If

        End If
        ' The reader is closed before leaving, so no open reader is left on gCnn.
        daReader.Close()

        Exit Sub
L1:
        ' Closes the reader only if it was opened and is still open, then reports the error. The
        ' caller receives no exception.
        If daReader IsNot Nothing AndAlso Not daReader.IsClosed Then daReader.Close()
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Load_GFALL_Liste_MNG")
    End Sub

    ''' <summary>
    ''' Same grouping and confidentiality rules as Load_GFALL_Liste_MNG, but without the GFALL_MG
    ''' join, so each GFALL row repeats only once per GFALL_VTL match. The filter text is used as
    ''' passed. There is no KV filter and no cap on joined GFVsort values.
    ''' </summary>
    Public Sub Load_GFALL_Liste_MVK(gSQLlimit As String, gSQLwhere As String)
        Dim mRec As GFALL
        Dim mRecAlt As GFALL
        Dim intAnzTxt As Long
        Dim lngCountGefundeneDS As Long '---  Anzahl gefundener DS
        Dim cmd As OleDb.OleDbCommand
        Dim daReader As OleDb.OleDbDataReader
        Dim Sql As String
        Dim FBsort As String

        Call lstGFALL.Clear()
        mRec = New GFALL
        On Error GoTo L1

        ' gSQLlimit and gSQLwhere are inserted verbatim. Rows of one GFgfnummer must be adjacent
        ' in the result, which depends on the ordering supplied in gSQLwhere.
        Sql = "SELECT " & gSQLlimit &
              " GFALL.*, GFALL_VTL.GFVsort, PROJEKT.PJkurzzeichen, PROJEKT.PJname " &
              "FROM (( GFALL LEFT JOIN GFALL_VTL on GFALL.GFgfnummer = GFALL_VTL.GFVgfnummer)       " &
                     "LEFT JOIN PROJEKT on GFALL.GFprojektnr = PROJEKT.PJprojektnr) " & gSQLwhere

        cmd = New OleDb.OleDbCommand(Sql, gCnn)
        daReader = cmd.ExecuteReader()

        If daReader.HasRows Then
            Do While daReader.Read()

                '---  keine für andere vertrauliche anzeigen, oder eigene anzeigen
                If CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) > "0" Then
                    ' Confidential rows are dropped unless the user created them or
                    ' gUSRvertraulich reaches their level. Continue Do skips them before they
                    ' affect intAnzTxt or FBsort.
                    If CheckDBNull(daReader!GFeruser, enumObjectType.StrType) = gWinUser Then
                        '---  eigen > anzeigen
                    ElseIf gUSRvertraulich >= CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType) Then
                        '---  OK
                    Else
                        '---  wer nicht die nötige vertraulichkeit hat, wird nicht angezeigt
                        Continue Do
                    End If
                End If

                ' The first kept row opens the first group. A GFgfnummer of 0 keeps intAnzTxt at
                ' 0, so the next row would open the group again.
                If intAnzTxt = 0 Then
                    intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)
                    mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                    mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                    mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                    mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                    mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                    mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                    mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
                    mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                    mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                    mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                    mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                    mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                    mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                    mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                    mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                    mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                    mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                    mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                    mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                    mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                    mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                    mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                    mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                    mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                    mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                    mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                    mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                    '----------------------
                    '  weitere Werte
                    mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                    mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                    mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                    mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                Else
                    ' Different number: the finished group is copied to a new GFALL and stored
                    ' under the next key before mRec is reused for the current row.
                    If intAnzTxt <> CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType) Then
                        mRecAlt = New GFALL
                        mRecAlt.GFprojektnr = mRec.GFprojektnr
                        mRecAlt.GFgfnummer = mRec.GFgfnummer
                        mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                        mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                        mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                        mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                        mRecAlt.GFerposnr = mRec.GFerposnr
                        mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                        mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                        mRecAlt.GFbemerkung = mRec.GFbemerkung
                        mRecAlt.GFdatum = mRec.GFdatum
                        mRecAlt.GFwvdatum = mRec.GFwvdatum
                        mRecAlt.GFsortierung = mRec.GFsortierung
                        mRecAlt.GFkategorie = mRec.GFkategorie
                        mRecAlt.GFstatus = mRec.GFstatus
                        mRecAlt.GFmangelId = mRec.GFmangelId
                        mRecAlt.GFfiletype = mRec.GFfiletype
                        mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                        mRecAlt.GFlink = mRec.GFlink
                        mRecAlt.GFvertraulich = mRec.GFvertraulich
                        mRecAlt.GFvbez = mRec.GFvbez
                        mRecAlt.GFklasse = mRec.GFklasse
                        mRecAlt.GFdocs = mRec.GFdocs
                        mRecAlt.GFloek = mRec.GFloek
                        mRecAlt.GFaeda = mRec.GFaeda
                        mRecAlt.GFaeuser = mRec.GFaeuser
                        mRecAlt.GFerda = mRec.GFerda
                        mRecAlt.GFeruser = mRec.GFeruser
                        '----------------------
                        '  weitere Werte
                        mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                        ' mRec._TMNid is not filled by this loader's query, so the stored value is
                        ' the one mRec received at creation.
                        mRecAlt._TMNid = mRec._TMNid
                        mRecAlt._GFVsort = FBsort
                        mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                        mRecAlt._PJname = mRec._PJname
                        mRecAlt.GFAstoreid = mRec.GFAstoreid

                        lngCountGefundeneDS = lngCountGefundeneDS + 1
                        lstGFALL.Add(lngCountGefundeneDS, mRecAlt)

                        mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
                        mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
                        mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
                        mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
                        mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
                        mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
                        mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
                        mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
                        mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
                        mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
                        mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
                        mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
                        mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
                        mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
                        mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
                        mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
                        mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
                        mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
                        mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
                        mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
                        mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
                        mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
                        mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
                        mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
                        mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
                        mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
                        '----------------------
                        '  weitere Werte
                        mRec._GVLbezeichnung = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
                        mRec._PJkurzzeichen = CheckDBNull(daReader!PJkurzzeichen, enumObjectType.StrType)
                        mRec._PJname = CheckDBNull(daReader!PJname, enumObjectType.StrType)
                        mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)

                        ' Taken after the copy above, so the stored record keeps the old group's
                        ' joined sort text.
                        intAnzTxt = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
                        FBsort = CheckDBNull(daReader!GFVsort, enumObjectType.StrType)

                    Else
                        ' Further rows of the same group contribute only their GFVsort value, with
                        ' no upper limit.
                        FBsort = String.Format("{0} | {1}", FBsort, CheckDBNull(daReader!GFVsort, enumObjectType.StrType))
                    End If
                End If
            Loop
            ' Stores the last group held in mRec. Without this block, the final GFgfnummer of the
            ' result would never reach the list.
            If mRec.GFgfnummer Then
                mRecAlt = New GFALL
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFgfnummer = mRec.GFgfnummer
                mRecAlt.GFgfvorlagenr = mRec.GFgfvorlagenr
                mRecAlt.GFkvertragsnr = mRec.GFkvertragsnr
                mRecAlt.GFmvertragsnr = mRec.GFmvertragsnr
                mRecAlt.GFwvertragsnr = mRec.GFwvertragsnr
                mRecAlt.GFerposnr = mRec.GFerposnr
                mRecAlt.GFeinheitennr = mRec.GFeinheitennr
                mRecAlt.GFbezeichnung = mRec.GFbezeichnung
                mRecAlt.GFbemerkung = mRec.GFbemerkung
                mRecAlt.GFdatum = mRec.GFdatum
                mRecAlt.GFwvdatum = mRec.GFwvdatum
                mRecAlt.GFsortierung = mRec.GFsortierung
                mRecAlt.GFprojektnr = mRec.GFprojektnr
                mRecAlt.GFkategorie = mRec.GFkategorie
                mRecAlt.GFstatus = mRec.GFstatus
                mRecAlt.GFmangelId = mRec.GFmangelId
                mRecAlt.GFfiletype = mRec.GFfiletype
                mRecAlt.GFbenutzerFuer = mRec.GFbenutzerFuer
                mRecAlt.GFlink = mRec.GFlink
                mRecAlt.GFvertraulich = mRec.GFvertraulich
                mRecAlt.GFvbez = mRec.GFvbez
                mRecAlt.GFklasse = mRec.GFklasse
                mRecAlt.GFdocs = mRec.GFdocs
                mRecAlt.GFloek = mRec.GFloek
                mRecAlt.GFaeda = mRec.GFaeda
                mRecAlt.GFaeuser = mRec.GFaeuser
                mRecAlt.GFerda = mRec.GFerda
                mRecAlt.GFeruser = mRec.GFeruser
                '----------------------
                '  weitere Werte
                mRecAlt._GVLbezeichnung = mRec._GVLbezeichnung
                mRecAlt._GFVsort = FBsort
                mRecAlt._PJkurzzeichen = mRec._PJkurzzeichen
                mRecAlt._PJname = mRec._PJname
                mRecAlt.GFAstoreid = mRec.GFAstoreid

                lngCountGefundeneDS = lngCountGefundeneDS + 1
                lstGFALL.Add(lngCountGefundeneDS, mRecAlt)
            End If
        End If
        ' Closes the reader on the normal path; L1 handles it when an error occurs.
        daReader.Close()

        Exit Sub

L1:
        ' daReader is still Nothing if ExecuteReader never returned, so it is closed only when it
        ' exists and is open. The message box then swallows the error.
        If daReader IsNot Nothing AndAlso Not daReader.IsClosed Then daReader.Close()
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Load_GFALL_Liste_MVK")
    End Sub
    ''' <summary>
    ''' Returns the record stored under the given key, or Nothing. Keys are the load-order counters
    ''' assigned by the Load_* methods, not GFgfnummer values, so valid arguments run from 1 to
    ''' Count_GFALL. After Load_GFALL_Liste, key 1 is the first group in query order.
    ''' </summary>
    Public Function Get_GFALL(mGFgfnummer As Long) As GFALL
        '-- Soll den Datensatz zum übergebenen Key zurückgeben, wenn vorhanden
        Try
            ' The non-generic SortedList indexer returns Nothing for a key that is not present.
            ' Any exception during the lookup is also turned into Nothing by the Catch.
            Get_GFALL = lstGFALL.Item(mGFgfnummer)
        Catch
            Get_GFALL = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Number of records from the most recent load, which is also the highest valid key for
    ''' Get_GFALL. The setter is empty, so assigning to this property has no effect.
    ''' </summary>
    Public Property Count_GFALL() As Long
        Get
            '-- Soll die die Anzahl Einträge in der SortedList zurückgeben
            Count_GFALL = lstGFALL.Count
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Plain loader: every row of the query becomes its own GFALL record, without grouping. It
    ''' applies no confidentiality or KV filter, so every row that gSQLwhere lets through is stored.
    ''' </summary>
    Public Sub Load_GFALL_Liste_PUR(gSQLlimit As String, gSQLwhere As String)

        Dim mRec As GFALL
        ' Load-order key; the first row gets 1.
        Dim intKey As Long
        Dim cmd As OleDb.OleDbCommand
        Dim daReader As OleDb.OleDbDataReader
        Dim Sql As String

        Call lstGFALL.Clear()
        mRec = New GFALL
        ' Any runtime error jumps to L0, which closes the reader and shows the message.
        On Error GoTo L0

        ' GFALL is left-joined to GFALL_VORLAGE on the template number. SELECT * returns the
        ' columns of both tables, and each field below is read by name from that combined row.
        Sql = "SELECT " & gSQLlimit & " * FROM (GFALL LEFT JOIN GFALL_VORLAGE ON GFALL.GFgfvorlagenr = GFALL_VORLAGE.GVLgfvorlagenr) " & gSQLwhere
        cmd = New OleDb.OleDbCommand(Sql, gCnn)
        daReader = cmd.ExecuteReader()
        ' Read returns False at once for an empty result, so no HasRows test is needed and the
        ' list simply stays empty.
        Do While daReader.Read()

            ' A new GFALL per row lets it be stored directly, with no copy step as in the grouping
            ' loaders.
            mRec = New GFALL
            mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
            mRec.GFgfnummer = CheckDBNull(daReader!GFgfnummer, enumObjectType.LngType)
            mRec.GFgfvorlagenr = CheckDBNull(daReader!GFgfvorlagenr, enumObjectType.LngType)
            mRec.GFkvertragsnr = CheckDBNull(daReader!GFkvertragsnr, enumObjectType.LngType)
            mRec.GFmvertragsnr = CheckDBNull(daReader!GFmvertragsnr, enumObjectType.LngType)
            mRec.GFwvertragsnr = CheckDBNull(daReader!GFwvertragsnr, enumObjectType.LngType)
            mRec.GFerposnr = CheckDBNull(daReader!GFerposnr, enumObjectType.LngType)
            mRec.GFeinheitennr = CheckDBNull(daReader!GFeinheitennr, enumObjectType.StrType)
            mRec.GFbezeichnung = CheckDBNull(daReader!GFbezeichnung, enumObjectType.StrType)
            mRec.GFbemerkung = CheckDBNull(daReader!GFbemerkung, enumObjectType.StrType)
            mRec.GFdatum = CheckDBNull(daReader!GFdatum, enumObjectType.datetype)
            mRec.GFwvdatum = CheckDBNull(daReader!GFwvdatum, enumObjectType.datetype)
            mRec.GFsortierung = CheckDBNull(daReader!GFsortierung, enumObjectType.StrType)
            mRec.GFprojektnr = CheckDBNull(daReader!GFprojektnr, enumObjectType.LngType)
            mRec.GFkategorie = CheckDBNull(daReader!GFkategorie, enumObjectType.StrType)
            mRec.GFstatus = CheckDBNull(daReader!GFstatus, enumObjectType.StrType)
            mRec.GFmangelId = CheckDBNull(daReader!GFmangelId, enumObjectType.LngType)
            mRec.GFfiletype = CheckDBNull(daReader!GFfiletype, enumObjectType.StrType)
            mRec.GFbenutzerFuer = CheckDBNull(daReader!GFbenutzerFuer, enumObjectType.StrType)
            mRec.GFlink = CheckDBNull(daReader!GFlink, enumObjectType.StrType)
            mRec.GFvertraulich = CheckDBNull(daReader!GFvertraulich, enumObjectType.StrType)
            mRec.GFvbez = CheckDBNull(daReader!GFvbez, enumObjectType.StrType)
            mRec.GFklasse = CheckDBNull(daReader!GFklasse, enumObjectType.StrType)
            mRec.GFdocs = CheckDBNull(daReader!GFdocs, enumObjectType.LngType)
            mRec.GFloek = CheckDBNull(daReader!GFloek, enumObjectType.StrType)
            mRec.GFaeda = CheckDBNull(daReader!GFaeda, enumObjectType.datetype)
            mRec.GFaeuser = CheckDBNull(daReader!GFaeuser, enumObjectType.StrType)
            mRec.GFerda = CheckDBNull(daReader!GFerda, enumObjectType.datetype)
            ' After the GFALL columns, _GVLbezeichnung is taken from GVLbezeichnung of the joined
            ' GFALL_VORLAGE row, whereas the grouping loaders fill it from GFvbez.
            mRec.GFeruser = CheckDBNull(daReader!GFeruser, enumObjectType.StrType)
            '----------------------
            '  weitere Werte
            mRec._GVLbezeichnung = CheckDBNull(daReader!GVLbezeichnung, enumObjectType.StrType)
            ' Of the GFA fields, only GFAstoreid is also read by the grouping loaders. GFAjournal
            ' is converted with IntType rather than LngType.
            mRec.GFAart = CheckDBNull(daReader!GFAart, enumObjectType.StrType)
            mRec.GFAvorlage = CheckDBNull(daReader!GFAvorlage, enumObjectType.StrType)
            mRec.GFAstoreid = CheckDBNull(daReader!GFAstoreid, enumObjectType.LngType)
            mRec.GFApgm = CheckDBNull(daReader!GFApgm, enumObjectType.StrType)
            mRec.GFAjournal = CheckDBNull(daReader!GFAjournal, enumObjectType.IntType)

            ' The key is raised before Add, so keys run 1 … n in reader order with no duplicates.
            intKey += 1
            lstGFALL.Add(intKey, mRec)
        Loop
        ' Closes the reader on the normal path, so no open reader is left on gCnn.
        Call daReader.Close()

        Exit Sub
L0:
        ' Closes the reader if it exists and is open, then shows the error. The list keeps the
        ' rows stored before the failure, and the caller gets no exception.
        If daReader IsNot Nothing AndAlso Not daReader.IsClosed Then daReader.Close()
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Load_GFALL_Liste_PUR")
    End Sub

End Class
