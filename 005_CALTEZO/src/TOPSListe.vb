Imports GCON

''' <summary>
''' Holds an in-memory list of TOPS objects that one of two loaders fills from the database, and
''' that Get_TOPS and Count_TOPS read back by position. Each load empties the list first, so the
''' list only reflects the most recent call. Both loaders build the SQL text, stream the rows
''' through a data reader, copy the columns onto a new TOPS object and add it under the next row
''' number.
''' </summary>
Public Class TOPSListe
    ''' <summary>
    ''' Non-generic SortedList whose keys are boxed Long row numbers starting at 1 and whose values
    ''' are TOPS objects. Because the keys rise in read order, enumerating the list gives the rows
    ''' in the order the query returned them.
    ''' </summary>
    Private lstTOP As SortedList 'SortedList(Of Long, TOPS)   '(sort, TOP-Class)

    Sub New()
        ' The list exists from construction on, so Count_TOPS returns 0 and Get_TOPS returns
        ' Nothing before any loader has run.
        lstTOP = New SortedList    ' <Long, TOPS>  '(sort, TOP-Class)
    End Sub

    ''' <summary>
    ''' Replaces the list with one TOPS per result row. gSQLlimit is inserted directly after SELECT,
    ''' so it must be empty or a valid row-limit clause such as "TOP 50"; gSQLwhere is the tail of
    ''' the statement. nMIETE chooses the sale query (False, the default) or the rental query
    ''' (True). The mapping below reads different columns in each branch, so it must stay in step
    ''' with the chosen SELECT.
    ''' </summary>
    Sub Load_TOPS_Liste(gSQLlimit As String, gSQLwhere As String, Optional nMIETE As Boolean = False)
        Dim mTOPS As TOPS
        Dim tCmd As OleDb.OleDbCommand
        Dim tReader As OleDb.OleDbDataReader
        Dim strSelect As String
        ' Row counter and list key. As a local it starts at 0 on each call, so keys run 1, 2, 3
        ' and so on.
        Dim myI As Long

        ' The list is cleared before error handling is armed. If an error occurs later, the list
        ' holds the rows added up to that point, not the previous load's rows.
        lstTOP.Clear()
        ' From here on, any runtime error jumps to ERR_Renamed instead of reaching the caller.
        ' This includes a failed query, a missing column or a failed conversion.
        On Error GoTo ERR_Renamed

        ' The filter passes through gSQLwhereComplete with the column name TOPprojektnr, and the
        ' result is appended verbatim after the last join, so its text must be valid as the end of
        ' the statement. The parameter is ByVal, so the caller's string is not changed.
        gSQLwhere = gSQLwhereComplete("TOPprojektnr", gSQLwhere)                        'select in SQL -> global where
        ' False selects the sale query. True selects the rental query in the Else branch, which
        ' joins MVERTRAG_TOP only where MVTstatus is '0'. That condition sits in the ON clause, so
        ' units without such a link still appear, with Null contract columns. The rental query
        ' adds two subqueries that return '6' and the ADsube of that TOP_STATUS row's address when
        ' a status '6' row exists. It has no WWW, KVERTRAG, AD1email or ADsprache columns.
        If nMIETE = False Then
            ' Sale query. The Access-style dialect needs every further join wrapped in its own
            ' parentheses, hence the stack of opening brackets; adding a join means adding one
            ' more bracket at the front. ADRESSE is joined several times under different aliases
            ' so that TOPvkadnr, TOPvkadnr2, KVKadnr, KVKadnr2 and PJadbauherr each yield their
            ' own ADsube column. The TSTbindung subquery takes one TOP_STATUS row of the same
            ' project and unit with TSTvkstatus '3'. Because these are LEFT JOINs, a unit linked
            ' to several KVERTRAG_TOP rows appears once per link.
            strSelect = "SELECT " & gSQLlimit & " TOPS.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, " &
                 "PROJEKT.PJmandant, PROJEKT.PJland, PROJEKT.PJwbf, PROJEKT.PJwbfmax, PROJEKT.PJwbffix, PROJEKT.PJustproz, " &
                 "PROJEKT.PJprojektstatus, PROJEKT.PJuegabe, PROJEKT.PJweb, PROJEKT.PJprojektart, " &
                 "PROJEKT.PJstrasse, PROJEKT.PJplz, PROJEKT.PJort, " &
                 "BAULOS.BLwbf, BAULOS.BLanschrift, " &
                 "ADRESSE.ADsube, " &
                 "[Abfrage CODE_POS EINHEITENART].CTPtxt3, [Abfrage CODE_POS EINHEITENART].CTPtxt4, " &
                 "KVERTRAG.KVKvertragsnr, KVERTRAG.KVKadnr, KVERTRAG.KVKsteuertyp, " &
                 "KVERTRAG.KVKunterschrift, KVERTRAG.KVKdatum, KVERTRAG.KVKuebergabe, " &
                 "KVERTRAG.KVKwbf, KVERTRAG.KVKfreikonv, " &
                 "(SELECT TOP 1 TSTbindung from TOP_STATUS WHERE TOPS.TOPprojektnr = TOP_STATUS.TSTprojektnr and TOPS.TOPeinheitennr = TOP_STATUS.TSTeinheitennr and TSTvkstatus = '3') as TSTbindung, " &
                 "WWW.WWsort, WWW.WWtext1, WWW.WWtext3, WWW.WWportale, " &
                 "WWW.WWvktopz, WWW.WWvktop, WWW.WWhaus, " &
                 "ADRESSE1.ADsprache as ADsprache, ADRESSE1.ADemail as AD1email, ADRESSE1.ADsube as AD1sube, " &
                 "ADRESSE2.ADsube as AD2sube, " &
                 "ADRESSE3.ADsube as AD3sube, " &
                 "ADRESSE4.ADsube as AD4sube, " &
                 "ADRESSE5.ADsube as ADsube " &
            "FROM (((((((((((TOPS LEFT JOIN PROJEKT on TOPS.TOPprojektnr = PROJEKT.PJprojektnr) " &
            " LEFT JOIN BAULOS on TOPS.TOPprojektnr = BAULOS.BLprojektnr and TOPS.TOPbaulos = BAULOS.BLbaulos) " &
            " LEFT JOIN ADRESSE on TOPS.TOPvkadnr = ADRESSE.ADadnr) " &
            " LEFT JOIN KVERTRAG_TOP on TOPS.TOPprojektnr = KVERTRAG_TOP.KVTprojektnr and TOPS.TOPeinheitennr = KVERTRAG_TOP.KVTeinheitennr) " &
            "LEFT JOIN KVERTRAG on KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) " &
            " LEFT JOIN WWW on TOPS.TOPprojektnr = WWW.WWprojektnr and TOPS.TOPeinheitennr = WWW.WWeinheitennr) " &
            " LEFT JOIN ADRESSE as ADRESSE1 on KVERTRAG.KVKadnr = ADRESSE1.ADadnr) " &
            " LEFT JOIN ADRESSE as ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr) " &
            " LEFT JOIN ADRESSE as ADRESSE3 on TOPS.TOPvkadnr = ADRESSE3.ADadnr) " &
            " LEFT JOIN ADRESSE as ADRESSE4 on TOPS.TOPvkadnr2 = ADRESSE4.ADadnr) " &
            " LEFT JOIN ADRESSE as ADRESSE5 on PROJEKT.PJadbauherr = ADRESSE5.ADadnr) " &
            " LEFT JOIN [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex " &
            gSQLwhere
        Else
            '--------------------------------------------
            strSelect = "SELECT " & gSQLlimit & " TOPS.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, " &
                "PROJEKT.PJmandant, PROJEKT.PJland, " &
                "PROJEKT.PJwbf, PROJEKT.PJwbfmax, PROJEKT.PJwbffix, PROJEKT.PJustproz, " &
                "PROJEKT.PJprojektstatus, PROJEKT.PJuegabe, PROJEKT.PJweb, PROJEKT.PJprojektart, " &
                "PROJEKT.PJstrasse, PROJEKT.PJplz, PROJEKT.PJort, " &
                "BAULOS.BLwbf, BAULOS.BLanschrift, " &
                "MVERTRAG.MVKtopstatus, " &
                "[Abfrage CODE_POS EINHEITENART].CTPtxt3, [Abfrage CODE_POS EINHEITENART].CTPtxt4, " &
                "ADRESSE1.ADsube as AD1sube, " &
                "ADRESSE2.ADsube as AD2sube, " &
                "ADRESSE3.ADsube as AD3sube, " &
                "ADRESSE4.ADsube as AD4sube, " &
                "(SELECT TOP 1 TSTvkstatus from TOP_STATUS WHERE TOPS.TOPprojektnr = TOP_STATUS.TSTprojektnr and TOPS.TOPeinheitennr = TOP_STATUS.TSTeinheitennr and TSTvkstatus = '6') as TSTvkstatus, " &
                "(SELECT TOP 1 ADRESSE.ADsube from TOP_STATUS left join ADRESSE on TSTadnr = ADadnr WHERE TOPS.TOPprojektnr = TOP_STATUS.TSTprojektnr and TOPS.TOPeinheitennr = TOP_STATUS.TSTeinheitennr and TSTvkstatus = '6') as TSTsube " &
                "FROM ((((((((TOPS LEFT JOIN PROJEKT on TOPS.TOPprojektnr = PROJEKT.PJprojektnr) " &
                " LEFT JOIN BAULOS on TOPS.TOPprojektnr = BAULOS.BLprojektnr and TOPS.TOPbaulos = BAULOS.BLbaulos) " &
                " LEFT JOIN MVERTRAG_TOP on TOPS.TOPprojektnr = MVERTRAG_TOP.MVTprojektnr and TOPS.TOPeinheitennr = MVERTRAG_TOP.MVTeinheitennr and MVERTRAG_TOP.MVTstatus='0') " &
                "LEFT JOIN MVERTRAG on MVERTRAG_TOP.MVTvertragsnr = MVERTRAG.MVKvertragsnr) " &
                " LEFT JOIN ADRESSE as ADRESSE1 on MVERTRAG.MVKadnr = ADRESSE1.ADadnr) " &
                " LEFT JOIN ADRESSE as ADRESSE2 on MVERTRAG.MVKadnr2 = ADRESSE2.ADadnr) " &
                " LEFT JOIN ADRESSE as ADRESSE3 on TOPS.TOPvkadnr = ADRESSE3.ADadnr) " &
                " LEFT JOIN ADRESSE as ADRESSE4 on TOPS.TOPvkadnr2 = ADRESSE4.ADadnr) " &
                " LEFT JOIN [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex " &
            gSQLwhere
        End If

        ' Writes the complete statement to the trace listeners, so the generated SQL, including
        ' the caller's limit and filter, can be inspected. The portal loader has no such line.
        Trace.WriteLine(strSelect)                                                  'Debug

        ' Uses the shared connection gCnn, which must already be open. Otherwise ExecuteReader
        ' throws and control goes to the error handler with the list empty.
        tCmd = New OleDb.OleDbCommand(strSelect, gCnn)
        ' Rows are streamed forward-only, and the reader occupies its connection until it is
        ' closed at the end or in the handler.
        tReader = tCmd.ExecuteReader

        ' Read returns False after the last row, so an empty result leaves the list empty without
        ' any error.
        While tReader.Read

            '---------------------------------
            '1.0. In-Objekt:
            If nMIETE Then
                '1.1. In-Objekt: mvertragsobjekt
            End If
            '---------------------------------

            myI += 1
            ' A fresh object for every row; reusing one instance would make every list entry refer
            ' to the same object.
            mTOPS = New TOPS()
            ' Each column is fetched by name through CheckDBNull with the target type. A name that
            ' is not in the result set raises an error and ends the load through the handler, so
            ' renaming a column in the SELECT or the table requires the same change here.
            mTOPS.TOPprojektnr = CheckDBNull(tReader.Item("TOPprojektnr"), enumObjectType.TYPElong)
            mTOPS.TOPeinheitennr = CheckDBNull(tReader.Item("TOPeinheitennr"), enumObjectType.TYPEstring)
            mTOPS.TOPbaulos = CheckDBNull(tReader.Item("TOPbaulos"), enumObjectType.TYPEstring)
            mTOPS.TOPparifizierung = CheckDBNull(tReader.Item("TOPparifizierung"), enumObjectType.TYPEstring)
            mTOPS.TOPbezeichnung = CheckDBNull(tReader.Item("TOPbezeichnung"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitenart = CheckDBNull(tReader.Item("TOPeinheitenart"), enumObjectType.TYPEstring)
            mTOPS.TOPgeschoss = CheckDBNull(tReader.Item("TOPgeschoss"), enumObjectType.TYPEstring)
            mTOPS.TOPzimmer = CheckDBNull(tReader.Item("TOPzimmer"), enumObjectType.TYPEcurrency)
            mTOPS.TOPnutzwert = CheckDBNull(tReader.Item("TOPnutzwert"), enumObjectType.TYPElong)
            mTOPS.TOPgrundbuchsanteil = CheckDBNull(tReader.Item("TOPgrundbuchsanteil"), enumObjectType.TYPEcurrency)
            mTOPS.TOPwohnflaeche = CheckDBNull(tReader.Item("TOPwohnflaeche"), enumObjectType.TYPEcurrency)
            mTOPS.TOPnutzflaeche = CheckDBNull(tReader.Item("TOPnutzflaeche"), enumObjectType.TYPEcurrency)
            mTOPS.TOPterasse = CheckDBNull(tReader.Item("TOPterasse"), enumObjectType.TYPEcurrency)
            mTOPS.TOPterrbox = CheckDBNull(tReader.Item("TOPterrbox"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbalkon = CheckDBNull(tReader.Item("TOPbalkon"), enumObjectType.TYPEcurrency)
            mTOPS.TOPloggia = CheckDBNull(tReader.Item("TOPloggia"), enumObjectType.TYPEcurrency)
            mTOPS.TOPgarten = CheckDBNull(tReader.Item("TOPgarten"), enumObjectType.TYPEcurrency)
            mTOPS.TOPkellerabteil = CheckDBNull(tReader.Item("TOPkellerabteil"), enumObjectType.TYPEcurrency)
            mTOPS.TOPsonstflaeche = CheckDBNull(tReader.Item("TOPsonstflaeche"), enumObjectType.TYPEstring)
            mTOPS.TOPsonstige = CheckDBNull(tReader.Item("TOPsonstige"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkpreisbrutto = CheckDBNull(tReader.Item("TOPvkpreisbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkMODbrutto = CheckDBNull(tReader.Item("TOPvkMODbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkSOLbrutto = CheckDBNull(tReader.Item("TOPvkSOLbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkISTbrutto = CheckDBNull(tReader.Item("TOPvkISTbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkbembrutto = CheckDBNull(tReader.Item("TOPvkbembrutto"), enumObjectType.TYPEstring)
            mTOPS.TOPvkpreisnetto = CheckDBNull(tReader.Item("TOPvkpreisnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkMODnetto = CheckDBNull(tReader.Item("TOPvkMODnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkSOLnetto = CheckDBNull(tReader.Item("TOPvkSOLnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkISTnetto = CheckDBNull(tReader.Item("TOPvkISTnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkbemnetto = CheckDBNull(tReader.Item("TOPvkbemnetto"), enumObjectType.TYPEstring)
            mTOPS.TOPvkZUBbrutto = CheckDBNull(tReader.Item("TOPvkZUBbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkZUBnetto = CheckDBNull(tReader.Item("TOPvkZUBnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPwbf = CheckDBNull(tReader.Item("TOPwbf"), enumObjectType.TYPEinteger)
            mTOPS.TOPwbfauto = CheckDBNull(tReader.Item("TOPwbfauto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPwbfB = CheckDBNull(tReader.Item("TOPwbfB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPrzrate = CheckDBNull(tReader.Item("TOPrzrate"), enumObjectType.TYPEcurrency)
            mTOPS.TOPehstatus = CheckDBNull(tReader.Item("TOPehstatus"), enumObjectType.TYPEstring)
            mTOPS.TOPehstatus2 = CheckDBNull(tReader.Item("TOPehstatus2"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitennrTG = CheckDBNull(tReader.Item("TOPeinheitennrTG"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitennrKE = CheckDBNull(tReader.Item("TOPeinheitennrKE"), enumObjectType.TYPEstring)
            mTOPS.TOPobjektart = CheckDBNull(tReader.Item("TOPobjektart"), enumObjectType.TYPEstring)
            mTOPS.TOPobjektKurz = CheckDBNull(tReader.Item("TOPobjektKurz"), enumObjectType.TYPEstring)
            mTOPS.TOPobjekt = CheckDBNull(tReader.Item("TOPobjekt"), enumObjectType.TYPEstring)
            mTOPS.TOPregion = CheckDBNull(tReader.Item("TOPregion"), enumObjectType.TYPEstring)
            mTOPS.TOPvkadnr = CheckDBNull(tReader.Item("TOPvkadnr"), enumObjectType.TYPElong)
            mTOPS.TOPvkadnr2 = CheckDBNull(tReader.Item("TOPvkadnr2"), enumObjectType.TYPElong)
            mTOPS.TOPland = CheckDBNull(tReader.Item("TOPland"), enumObjectType.TYPEstring)     'aus TOPS
            mTOPS.TOPstrasse = CheckDBNull(tReader.Item("TOPstrasse"), enumObjectType.TYPEstring)
            mTOPS.TOPplz = CheckDBNull(tReader.Item("TOPplz"), enumObjectType.TYPEstring)
            mTOPS.TOPort = CheckDBNull(tReader.Item("TOPort"), enumObjectType.TYPEstring)
            ' The unit's own street, postal code and town are read first and kept only when
            ' PJprojektart is "M". For any other project type they are overwritten with PJstrasse,
            ' PJplz and PJort. Example: PJprojektart "M", TOPort X and PJort Y keeps X;
            ' PJprojektart "E" with the same values gives Y.
            If CheckDBNull(tReader.Item("PJprojektart"), enumObjectType.TYPEstring) <> "M" Then
                mTOPS.TOPstrasse = CheckDBNull(tReader.Item("PJstrasse"), enumObjectType.TYPEstring)
                mTOPS.TOPplz = CheckDBNull(tReader.Item("PJplz"), enumObjectType.TYPEstring)
                mTOPS.TOPort = CheckDBNull(tReader.Item("PJort"), enumObjectType.TYPEstring)
            End If

            mTOPS.TOPweb = CheckDBNull(tReader.Item("TOPweb"), enumObjectType.TYPEinteger)
            mTOPS.TOPmiete = CheckDBNull(tReader.Item("TOPmiete"), enumObjectType.TYPEinteger)
            mTOPS.TOPschluessel = CheckDBNull(tReader.Item("TOPschluessel"), enumObjectType.TYPEstring)
            mTOPS.TOPausstattung = CheckDBNull(tReader.Item("TOPausstattung"), enumObjectType.TYPEstring)
            mTOPS.TOPausführung = CheckDBNull(tReader.Item("TOPausführung"), enumObjectType.TYPEstring)
            mTOPS.TOPmieteN = CheckDBNull(tReader.Item("TOPmieteN"), enumObjectType.TYPEcurrency)
            mTOPS.TOPmieteB = CheckDBNull(tReader.Item("TOPmieteB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkN = CheckDBNull(tReader.Item("TOPbkN"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkB = CheckDBNull(tReader.Item("TOPbkB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPmieteMwstP = CheckDBNull(tReader.Item("TOPmieteMwstP"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkMwstP = CheckDBNull(tReader.Item("TOPbkMwstP"), enumObjectType.TYPEcurrency)
            mTOPS.TOPausrichtung = CheckDBNull(tReader.Item("TOPausrichtung"), enumObjectType.TYPEstring)
            mTOPS.TOPuegabe = CheckDBNull(tReader.Item("TOPuegabe"), enumObjectType.TYPElong)
            mTOPS.TOPkostst = CheckDBNull(tReader.Item("TOPkostst"), enumObjectType.TYPEstring)
            mTOPS.TOPhnr = CheckDBNull(tReader.Item("TOPhnr"), enumObjectType.TYPEstring)         '881
            mTOPS.TOPtgsuv = CheckDBNull(tReader.Item("TOPtgsuv"), enumObjectType.TYPEstring)
            mTOPS.TOPparkett = CheckDBNull(tReader.Item("TOPparkett"), enumObjectType.TYPEcurrency)
            mTOPS.TOPfliesenb = CheckDBNull(tReader.Item("TOPfliesenb"), enumObjectType.TYPEcurrency)
            mTOPS.TOPfliesenw = CheckDBNull(tReader.Item("TOPfliesenw"), enumObjectType.TYPEcurrency)
            mTOPS.TOPtüren = CheckDBNull(tReader.Item("TOPtüren"), enumObjectType.TYPElong)
            mTOPS.TOPbäder = CheckDBNull(tReader.Item("TOPbäder"), enumObjectType.TYPElong)
            mTOPS.TOPwannen = CheckDBNull(tReader.Item("TOPwannen"), enumObjectType.TYPElong)
            mTOPS.TOPwc = CheckDBNull(tReader.Item("TOPwc"), enumObjectType.TYPElong)
            mTOPS.TOPwcraum = CheckDBNull(tReader.Item("TOPwcraum"), enumObjectType.TYPElong)
            mTOPS.TOPduschen = CheckDBNull(tReader.Item("TOPduschen"), enumObjectType.TYPElong)
            mTOPS.TOPhwbwert = CheckDBNull(tReader.Item("TOPhwbwert"), enumObjectType.TYPEcurrency)
            mTOPS.TOPhwbklasse = CheckDBNull(tReader.Item("TOPhwbklasse"), enumObjectType.TYPEstring)
            mTOPS.TOPbaueinheit = CheckDBNull(tReader.Item("TOPbaueinheit"), enumObjectType.TYPEstring)
            mTOPS.TOPloek = CheckDBNull(tReader.Item("TOPloek"), enumObjectType.TYPEstring)
            mTOPS.TOPaeda = CheckDBNull(tReader.Item("TOPaeda"), enumObjectType.TYPEdate)
            mTOPS.TOPaeuser = CheckDBNull(tReader.Item("TOPaeuser"), enumObjectType.TYPEstring)
            mTOPS.TOPerda = CheckDBNull(tReader.Item("TOPerda"), enumObjectType.TYPEdate)
            mTOPS.TOPeruser = CheckDBNull(tReader.Item("TOPeruser"), enumObjectType.TYPEstring)
            ' PROJEKT:
            mTOPS._PJname = CheckDBNull(tReader.Item("PJname"), enumObjectType.TYPEstring)
            mTOPS._PJkurzzeichen = CheckDBNull(tReader.Item("PJkurzzeichen"), enumObjectType.TYPEstring)
            mTOPS._PJmandant = CheckDBNull(tReader.Item("PJmandant"), enumObjectType.TYPEstring)
            mTOPS._PJbereich = CheckDBNull(tReader.Item("PJbereich"), enumObjectType.TYPEstring)
            mTOPS._PJland = CheckDBNull(tReader.Item("PJland"), enumObjectType.TYPEstring)
            mTOPS._PJwbf = CheckDBNull(tReader.Item("PJwbf"), enumObjectType.TYPEcurrency)
            mTOPS._PJwbfmax = CheckDBNull(tReader.Item("PJwbfmax"), enumObjectType.TYPEcurrency)
            ' A stored PJwbfmax of 0 is replaced by 9999: 0 becomes 9999, while 250 stays 250. The
            ' portal loader applies the same rule.
            If mTOPS._PJwbfmax = 0 Then mTOPS._PJwbfmax = 9999

            mTOPS._PJwbffix = CheckDBNull(tReader.Item("PJwbffix"), enumObjectType.TYPEcurrency)
            mTOPS._PJustproz = CheckDBNull(tReader.Item("PJustproz"), enumObjectType.TYPEcurrency)
            mTOPS._PJprojektstatus = CheckDBNull(tReader.Item("PJprojektstatus"), enumObjectType.TYPEstring)
            mTOPS._PJuegabe = CheckDBNull(tReader.Item("PJuegabe"), enumObjectType.TYPEdate)
            mTOPS._PJweb = CheckDBNull(tReader.Item("PJweb"), enumObjectType.TYPEinteger)
            mTOPS._PJprojektart = CheckDBNull(tReader.Item("PJprojektart"), enumObjectType.TYPEstring)

            ' The building lot's BLwbf takes precedence over the project's PJwbf when it is
            ' greater than 0. PJwbf 3 with BLwbf 5 gives 5; with BLwbf 0 it stays 3. This must run
            ' after PJwbf has been read above, or the project value would overwrite it.
            If CheckDBNull(tReader.Item("BLwbf"), enumObjectType.TYPEcurrency) > 0 Then mTOPS._PJwbf = CheckDBNull(tReader.Item("BLwbf"), enumObjectType.TYPEcurrency)        'besser BLwbf !!

            mTOPS._BLanschrift = CheckDBNull(tReader.Item("BLanschrift"), enumObjectType.TYPEstring)
            ' AD1sube to AD4sube exist under the same aliases in both queries, so these four reads
            ' are shared. AD1sube and AD2sube come from KVKadnr/KVKadnr2 in the sale query or
            ' MVKadnr/MVKadnr2 in the rental query; AD3sube and AD4sube come from TOPvkadnr and
            ' TOPvkadnr2.
            mTOPS._ADsube1 = CheckDBNull(tReader.Item("AD1sube"), enumObjectType.TYPEstring)
            mTOPS._ADsube2 = CheckDBNull(tReader.Item("AD2sube"), enumObjectType.TYPEstring)
            mTOPS._ADsube3 = CheckDBNull(tReader.Item("AD3sube"), enumObjectType.TYPEstring)
            mTOPS._ADsube4 = CheckDBNull(tReader.Item("AD4sube"), enumObjectType.TYPEstring)

            ' CTPtxt3 and CTPtxt4 come from the lookup query matched on TOPeinheitenart =
            ' CTPindex.
            mTOPS._TOPeinheitenart3 = CheckDBNull(tReader.Item("CTPtxt3"), enumObjectType.TYPEstring)
            mTOPS._TOPeinheitenart4 = CheckDBNull(tReader.Item("CTPtxt4"), enumObjectType.TYPEstring)
            ' When the lookup yields no CTPtxt4, the raw TOPeinheitenart code is used instead, so
            ' this field carries the code whenever no text exists.
            If mTOPS._TOPeinheitenart4 = "" Then mTOPS._TOPeinheitenart4 = mTOPS.TOPeinheitenart
            ' These columns exist only in the sale query. Reading them in rental mode would raise
            ' a missing-column error and end the load, which is why this branch follows nMIETE
            ' exactly.
            If nMIETE = False Then
                mTOPS._ADemail1 = CheckDBNull(tReader.Item("AD1email"), enumObjectType.TYPEstring)
                mTOPS._ADsube = CheckDBNull(tReader.Item("ADsube"), enumObjectType.TYPEstring)
                mTOPS._ADsprache = CheckDBNull(tReader.Item("ADsprache"), enumObjectType.TYPEstring)
                ' Comes from the KVERTRAG row reached through KVERTRAG_TOP, as does KVKvertragsnr
                ' below. Both reflect whichever contract link this particular result row carries.
                mTOPS._KVKadnr = CheckDBNull(tReader.Item("KVKadnr"), enumObjectType.TYPElong)

                mTOPS._KVKvertragsnr = CheckDBNull(tReader.Item("KVKvertragsnr"), enumObjectType.TYPElong)
                mTOPS._KVKsteuertyp = CheckDBNull(tReader.Item("KVKsteuertyp"), enumObjectType.TYPEstring)        '4544
                mTOPS._KVKunterschrift = CheckDBNull(tReader.Item("KVKunterschrift"), enumObjectType.TYPEdate)
                mTOPS._KVKdatum = CheckDBNull(tReader.Item("KVKdatum"), enumObjectType.TYPEdate)
                mTOPS._KVKuebergabe = CheckDBNull(tReader.Item("KVKuebergabe"), enumObjectType.TYPEdate)
                mTOPS._KVKwbf = CheckDBNull(tReader.Item("KVKwbf"), enumObjectType.TYPEstring)
                mTOPS._KVKfreikonv = CheckDBNull(tReader.Item("KVKfreikonv"), enumObjectType.TYPEstring)
                ' When the contract gives no KVKfreikonv, the TSTbindung value from the status '3'
                ' subquery is used instead.
                If mTOPS._KVKfreikonv = "" Then mTOPS._KVKfreikonv = CheckDBNull(tReader.Item("TSTbindung"), enumObjectType.TYPEstring)

                mTOPS._WWsort = CheckDBNull(tReader.Item("WWsort"), enumObjectType.TYPElong)
                mTOPS._WWtext1 = CheckDBNull(tReader.Item("WWtext1"), enumObjectType.TYPEstring)
                mTOPS._WWtext3 = CheckDBNull(tReader.Item("WWtext3"), enumObjectType.TYPEstring)
                mTOPS._WWvktop = CheckDBNull(tReader.Item("WWvktop"), enumObjectType.TYPEstring)            '20
                ' An empty WWvktop is stored as "N", so sale-mode consumers see "N" rather than an
                ' empty string. The portal loader keeps the raw value.
                If mTOPS._WWvktop = "" Then mTOPS._WWvktop = "N"
                mTOPS._WWvktopz = CheckDBNull(tReader.Item("WWvktopz"), enumObjectType.TYPEcurrency)
                mTOPS._WWhaus = CheckDBNull(tReader.Item("WWhaus"), enumObjectType.TYPEstring)
                mTOPS._WWportale = CheckDBNull(tReader.Item("WWportale"), enumObjectType.TYPEstring)
                ' An empty WWportale is replaced by the twenty-character all-'0' string, so later
                ' code always gets a value of that length.
                If mTOPS._WWportale = "" Then mTOPS._WWportale = "00000000000000000000"
            Else
                ' Rental mode keeps AD1sube and AD2sube only when the unit has a TOP_STATUS row
                ' with TSTvkstatus '6'. Without one, the subquery gives nothing and both names are
                ' blanked, even when a rental contract with MVTstatus '0' was joined.
                If CheckDBNull(tReader.Item("TSTvkstatus"), enumObjectType.TYPEstring) <> "6" Then
                    mTOPS._ADsube1 = ""
                    mTOPS._ADsube2 = ""
                End If

                ' Name from the address of that status '6' row. TOP 1 in the subquery picks one
                ' row when several match.
                mTOPS._ADsube5 = CheckDBNull(tReader.Item("TSTsube"), enumObjectType.TYPEstring)
            End If

            ' Entries are keyed by the counter rather than by project and unit. Two result rows
            ' for the same unit therefore become two separate entries.
            lstTOP.Add(myI, mTOPS)

        End While

        ' On the normal path the reader is closed to free the connection. Exit Sub keeps control
        ' from running into the handler below.
        tReader.Close()
        Exit Sub

' Error path for every failing step after On Error. It does not rethrow; the caller sees only the
' message box and whatever rows were added before the error.
ERR_Renamed:
        ' tReader is still Nothing if the error happened before ExecuteReader returned, hence the
        ' check before closing. A reader that is already closed is left alone.
        If tReader IsNot Nothing AndAlso Not tReader.IsClosed Then tReader.Close()
        ' Shows the VB error number and description in a critical message box.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_TOPS")

    End Sub

    ''' <summary>
    ''' Portal variant. It joins only PROJEKT, BAULOS and WWW and has no sale/rental switch. It
    ''' keeps the unit's own street, postal code and town without the project override and reads no
    ''' contract or address names. It does not set TOPhwbwert, TOPhwbklasse or TOPbaueinheit.
    ''' Otherwise it clears and fills the same list with the same 1-based keys, so Get_TOPS and
    ''' Count_TOPS work after either loader.
    ''' </summary>
    Sub Load_TOPS_Liste_Portale(gSQLlimit As String, gSQLwhere As String)
        Dim mTOPS As TOPS
        Dim tCmd As OleDb.OleDbCommand
        Dim tReader As OleDb.OleDbDataReader
        Dim strSelect As String
        Dim myI As Long

        ' As in the main loader, clearing happens before On Error, so a later failure leaves only
        ' the rows read so far.
        lstTOP.Clear()
        On Error GoTo ERR_Renamed

        ' Same filter completion as the main loader; the result forms the tail of the statement
        ' after the WWW join.
        gSQLwhere = gSQLwhereComplete("TOPprojektnr", gSQLwhere)               'select in SQL -> global where
        ' Three joins, so three opening brackets. Any column read below must appear here, because
        ' TOPS.* covers only the unit table.
        strSelect = "SELECT " & gSQLlimit & " TOPS.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, " &
             "PROJEKT.PJmandant, PROJEKT.PJland, " &
            "PROJEKT.PJwbf, PROJEKT.PJwbfmax, PROJEKT.PJwbffix, PROJEKT.PJustproz, " &
            "PROJEKT.PJprojektstatus, PROJEKT.PJuegabe, PROJEKT.PJweb, PROJEKT.PJprojektart, " &
            "BAULOS.BLwbf, " &
            "WWW.WWsort, WWW.WWtext1, WWW.WWtext3, WWW.WWportale, " &
            "WWW.WWvktopz, WWW.WWvktop, WWW.WWhaus " &
            "FROM (((TOPS LEFT JOIN PROJEKT on TOPS.TOPprojektnr = PROJEKT.PJprojektnr) " &
            " LEFT JOIN BAULOS on TOPS.TOPprojektnr = BAULOS.BLprojektnr and TOPS.TOPbaulos = BAULOS.BLbaulos) " &
            " LEFT JOIN WWW on TOPS.TOPprojektnr = WWW.WWprojektnr and TOPS.TOPeinheitennr = WWW.WWeinheitennr) " &
        gSQLwhere

        ' Needs the open shared connection gCnn, just like the main loader.
        tCmd = New OleDb.OleDbCommand(strSelect, gCnn)
        tReader = tCmd.ExecuteReader

        While tReader.Read
            ' The first row gets key 1, matching the main loader's numbering.
            myI += 1
            mTOPS = New TOPS()
            mTOPS.TOPprojektnr = CheckDBNull(tReader.Item("TOPprojektnr"), enumObjectType.TYPElong)
            mTOPS.TOPeinheitennr = CheckDBNull(tReader.Item("TOPeinheitennr"), enumObjectType.TYPEstring)
            mTOPS.TOPbaulos = CheckDBNull(tReader.Item("TOPbaulos"), enumObjectType.TYPEstring)
            mTOPS.TOPparifizierung = CheckDBNull(tReader.Item("TOPparifizierung"), enumObjectType.TYPEstring)
            mTOPS.TOPbezeichnung = CheckDBNull(tReader.Item("TOPbezeichnung"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitenart = CheckDBNull(tReader.Item("TOPeinheitenart"), enumObjectType.TYPEstring)
            mTOPS.TOPgeschoss = CheckDBNull(tReader.Item("TOPgeschoss"), enumObjectType.TYPEstring)
            mTOPS.TOPzimmer = CheckDBNull(tReader.Item("TOPzimmer"), enumObjectType.TYPEcurrency)
            mTOPS.TOPnutzwert = CheckDBNull(tReader.Item("TOPnutzwert"), enumObjectType.TYPElong)
            mTOPS.TOPgrundbuchsanteil = CheckDBNull(tReader.Item("TOPgrundbuchsanteil"), enumObjectType.TYPEcurrency)
            mTOPS.TOPwohnflaeche = CheckDBNull(tReader.Item("TOPwohnflaeche"), enumObjectType.TYPEcurrency)
            mTOPS.TOPnutzflaeche = CheckDBNull(tReader.Item("TOPnutzflaeche"), enumObjectType.TYPEcurrency)
            mTOPS.TOPterasse = CheckDBNull(tReader.Item("TOPterasse"), enumObjectType.TYPEcurrency)
            mTOPS.TOPterrbox = CheckDBNull(tReader.Item("TOPterrbox"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbalkon = CheckDBNull(tReader.Item("TOPbalkon"), enumObjectType.TYPEcurrency)
            mTOPS.TOPloggia = CheckDBNull(tReader.Item("TOPloggia"), enumObjectType.TYPEcurrency)
            mTOPS.TOPgarten = CheckDBNull(tReader.Item("TOPgarten"), enumObjectType.TYPEcurrency)
            mTOPS.TOPkellerabteil = CheckDBNull(tReader.Item("TOPkellerabteil"), enumObjectType.TYPEcurrency)
            mTOPS.TOPsonstflaeche = CheckDBNull(tReader.Item("TOPsonstflaeche"), enumObjectType.TYPEstring)
            mTOPS.TOPsonstige = CheckDBNull(tReader.Item("TOPsonstige"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkpreisbrutto = CheckDBNull(tReader.Item("TOPvkpreisbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkMODbrutto = CheckDBNull(tReader.Item("TOPvkMODbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkSOLbrutto = CheckDBNull(tReader.Item("TOPvkSOLbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkISTbrutto = CheckDBNull(tReader.Item("TOPvkISTbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkbembrutto = CheckDBNull(tReader.Item("TOPvkbembrutto"), enumObjectType.TYPEstring)
            mTOPS.TOPvkpreisnetto = CheckDBNull(tReader.Item("TOPvkpreisnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkMODnetto = CheckDBNull(tReader.Item("TOPvkMODnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkSOLnetto = CheckDBNull(tReader.Item("TOPvkSOLnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkISTnetto = CheckDBNull(tReader.Item("TOPvkISTnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkZUBbrutto = CheckDBNull(tReader.Item("TOPvkZUBbrutto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkZUBnetto = CheckDBNull(tReader.Item("TOPvkZUBnetto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPvkbemnetto = CheckDBNull(tReader.Item("TOPvkbemnetto"), enumObjectType.TYPEstring)
            mTOPS.TOPwbf = CheckDBNull(tReader.Item("TOPwbf"), enumObjectType.TYPEinteger)
            mTOPS.TOPwbfauto = CheckDBNull(tReader.Item("TOPwbfauto"), enumObjectType.TYPEcurrency)
            mTOPS.TOPwbfB = CheckDBNull(tReader.Item("TOPwbfB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPrzrate = CheckDBNull(tReader.Item("TOPrzrate"), enumObjectType.TYPEcurrency)
            mTOPS.TOPehstatus = CheckDBNull(tReader.Item("TOPehstatus"), enumObjectType.TYPEstring)
            mTOPS.TOPehstatus2 = CheckDBNull(tReader.Item("TOPehstatus2"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitennrTG = CheckDBNull(tReader.Item("TOPeinheitennrTG"), enumObjectType.TYPEstring)
            mTOPS.TOPeinheitennrKE = CheckDBNull(tReader.Item("TOPeinheitennrKE"), enumObjectType.TYPEstring)
            mTOPS.TOPobjektart = CheckDBNull(tReader.Item("TOPobjektart"), enumObjectType.TYPEstring)
            mTOPS.TOPobjektKurz = CheckDBNull(tReader.Item("TOPobjektKurz"), enumObjectType.TYPEstring)
            mTOPS.TOPobjekt = CheckDBNull(tReader.Item("TOPobjekt"), enumObjectType.TYPEstring)
            mTOPS.TOPregion = CheckDBNull(tReader.Item("TOPregion"), enumObjectType.TYPEstring)
            mTOPS.TOPvkadnr = CheckDBNull(tReader.Item("TOPvkadnr"), enumObjectType.TYPElong)
            mTOPS.TOPvkadnr2 = CheckDBNull(tReader.Item("TOPvkadnr2"), enumObjectType.TYPElong)
            ' The unit's own address fields are taken as stored. PJstrasse, PJplz and PJort are
            ' not selected here, so nothing replaces them.
            mTOPS.TOPland = CheckDBNull(tReader.Item("TOPland"), enumObjectType.TYPEstring)     'aus TOPS
            mTOPS.TOPplz = CheckDBNull(tReader.Item("TOPplz"), enumObjectType.TYPEstring)
            mTOPS.TOPort = CheckDBNull(tReader.Item("TOPort"), enumObjectType.TYPEstring)
            mTOPS.TOPweb = CheckDBNull(tReader.Item("TOPweb"), enumObjectType.TYPEinteger)
            mTOPS.TOPmiete = CheckDBNull(tReader.Item("TOPmiete"), enumObjectType.TYPEinteger)
            mTOPS.TOPschluessel = CheckDBNull(tReader.Item("TOPschluessel"), enumObjectType.TYPEstring)
            mTOPS.TOPausstattung = CheckDBNull(tReader.Item("TOPausstattung"), enumObjectType.TYPEstring)
            mTOPS.TOPausführung = CheckDBNull(tReader.Item("TOPausführung"), enumObjectType.TYPEstring)
            mTOPS.TOPmieteN = CheckDBNull(tReader.Item("TOPmieteN"), enumObjectType.TYPEcurrency)
            mTOPS.TOPmieteB = CheckDBNull(tReader.Item("TOPmieteB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkN = CheckDBNull(tReader.Item("TOPbkN"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkB = CheckDBNull(tReader.Item("TOPbkB"), enumObjectType.TYPEcurrency)
            mTOPS.TOPmieteMwstP = CheckDBNull(tReader.Item("TOPmieteMwstP"), enumObjectType.TYPEcurrency)
            mTOPS.TOPbkMwstP = CheckDBNull(tReader.Item("TOPbkMwstP"), enumObjectType.TYPEcurrency)
            mTOPS.TOPausrichtung = CheckDBNull(tReader.Item("TOPausrichtung"), enumObjectType.TYPEstring)
            mTOPS.TOPuegabe = CheckDBNull(tReader.Item("TOPuegabe"), enumObjectType.TYPElong)
            mTOPS.TOPkostst = CheckDBNull(tReader.Item("TOPkostst"), enumObjectType.TYPEstring)
            mTOPS.TOPstrasse = CheckDBNull(tReader.Item("TOPstrasse"), enumObjectType.TYPEstring)
            mTOPS.TOPhnr = CheckDBNull(tReader.Item("TOPhnr"), enumObjectType.TYPEstring)         '881
            mTOPS.TOPtgsuv = CheckDBNull(tReader.Item("TOPtgsuv"), enumObjectType.TYPEstring)
            mTOPS.TOPparkett = CheckDBNull(tReader.Item("TOPparkett"), enumObjectType.TYPEcurrency)
            mTOPS.TOPfliesenb = CheckDBNull(tReader.Item("TOPfliesenb"), enumObjectType.TYPEcurrency)
            mTOPS.TOPfliesenw = CheckDBNull(tReader.Item("TOPfliesenw"), enumObjectType.TYPEcurrency)
            mTOPS.TOPtüren = CheckDBNull(tReader.Item("TOPtüren"), enumObjectType.TYPElong)
            mTOPS.TOPbäder = CheckDBNull(tReader.Item("TOPbäder"), enumObjectType.TYPElong)
            mTOPS.TOPwannen = CheckDBNull(tReader.Item("TOPwannen"), enumObjectType.TYPElong)
            mTOPS.TOPwc = CheckDBNull(tReader.Item("TOPwc"), enumObjectType.TYPElong)
            mTOPS.TOPwcraum = CheckDBNull(tReader.Item("TOPwcraum"), enumObjectType.TYPElong)
            mTOPS.TOPduschen = CheckDBNull(tReader.Item("TOPduschen"), enumObjectType.TYPElong)
            mTOPS.TOPloek = CheckDBNull(tReader.Item("TOPloek"), enumObjectType.TYPEstring)
            mTOPS.TOPaeda = CheckDBNull(tReader.Item("TOPaeda"), enumObjectType.TYPEdate)
            mTOPS.TOPaeuser = CheckDBNull(tReader.Item("TOPaeuser"), enumObjectType.TYPEstring)
            mTOPS.TOPerda = CheckDBNull(tReader.Item("TOPerda"), enumObjectType.TYPEdate)
            mTOPS.TOPeruser = CheckDBNull(tReader.Item("TOPeruser"), enumObjectType.TYPEstring)
            ' PROJEKT:
            mTOPS._PJname = CheckDBNull(tReader.Item("PJname"), enumObjectType.TYPEstring)
            mTOPS._PJkurzzeichen = CheckDBNull(tReader.Item("PJkurzzeichen"), enumObjectType.TYPEstring)
            mTOPS._PJmandant = CheckDBNull(tReader.Item("PJmandant"), enumObjectType.TYPEstring)
            mTOPS._PJbereich = CheckDBNull(tReader.Item("PJbereich"), enumObjectType.TYPEstring)
            mTOPS._PJland = CheckDBNull(tReader.Item("PJland"), enumObjectType.TYPEstring)
            mTOPS._PJwbf = CheckDBNull(tReader.Item("PJwbf"), enumObjectType.TYPEcurrency)
            ' A BLwbf greater than 0 replaces PJwbf, as in the main loader; for example, PJwbf 2
            ' with BLwbf 4 gives 4.
            If CheckDBNull(tReader.Item("BLwbf"), enumObjectType.TYPEcurrency) > 0 Then mTOPS._PJwbf = CheckDBNull(tReader.Item("BLwbf"), enumObjectType.TYPEcurrency)        'besser BLwbf !!
            mTOPS._PJwbfmax = CheckDBNull(tReader.Item("PJwbfmax"), enumObjectType.TYPEcurrency)
            ' Same replacement of 0 by 9999 as in the main loader.
            If mTOPS._PJwbfmax = 0 Then mTOPS._PJwbfmax = 9999
            mTOPS._PJwbffix = CheckDBNull(tReader.Item("PJwbffix"), enumObjectType.TYPEcurrency)
            mTOPS._PJustproz = CheckDBNull(tReader.Item("PJustproz"), enumObjectType.TYPEcurrency)
            mTOPS._PJprojektstatus = CheckDBNull(tReader.Item("PJprojektstatus"), enumObjectType.TYPEstring)
            mTOPS._PJuegabe = CheckDBNull(tReader.Item("PJuegabe"), enumObjectType.TYPEdate)
            mTOPS._PJweb = CheckDBNull(tReader.Item("PJweb"), enumObjectType.TYPEinteger)
            mTOPS._PJprojektart = CheckDBNull(tReader.Item("PJprojektart"), enumObjectType.TYPEstring)
            mTOPS._WWsort = CheckDBNull(tReader.Item("WWsort"), enumObjectType.TYPElong)
            mTOPS._WWtext1 = CheckDBNull(tReader.Item("WWtext1"), enumObjectType.TYPEstring)
            mTOPS._WWtext3 = CheckDBNull(tReader.Item("WWtext3"), enumObjectType.TYPEstring)
            ' No "N" default here, so an empty WWvktop stays empty.
            mTOPS._WWvktop = CheckDBNull(tReader.Item("WWvktop"), enumObjectType.TYPEstring)
            mTOPS._WWvktopz = CheckDBNull(tReader.Item("WWvktopz"), enumObjectType.TYPEcurrency)
            mTOPS._WWhaus = CheckDBNull(tReader.Item("WWhaus"), enumObjectType.TYPEstring)
            mTOPS._WWportale = CheckDBNull(tReader.Item("WWportale"), enumObjectType.TYPEstring)
            ' Same all-'0' default for an empty WWportale as in the sale branch of the main
            ' loader.
            If mTOPS._WWportale = "" Then mTOPS._WWportale = "00000000000000000000"

            ' Added under the running counter, so the keys follow read order.
            lstTOP.Add(myI, mTOPS)
        End While

        ' Closing before Exit Sub frees the connection for the next command, and Exit Sub keeps
        ' the handler from running on success.
        tReader.Close()
        Exit Sub

ERR_Renamed:
        ' Same cleanup and message as the main loader.
        If tReader IsNot Nothing AndAlso Not tReader.IsClosed Then tReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_TOPS")

    End Sub

    ''' <summary>
    ''' The argument is compared with the list keys, which the loaders assign as 1-based row
    ''' positions. Values 1 through Count_TOPS return the rows in read order.
    ''' </summary>
    Function Get_TOPS(mTOPprojektnr As Long) As TOPS
        Try
            ' On the non-generic SortedList, reading Item with a key that is not present returns
            ' Nothing. The boxed Long argument compares with the boxed Long keys.
            Get_TOPS = lstTOP.Item(mTOPprojektnr)
        Catch ex As Exception
            ' Any exception during the lookup is also reported as Nothing, so callers must test
            ' the result for Nothing rather than catch errors.
            Get_TOPS = Nothing
        End Try
    End Function

    Public Property Count_TOPS() As Long
        Get
            ' Number of entries from the last load. It is 0 after construction and when the last
            ' query returned no rows.
            Count_TOPS = lstTOP.Count

        End Get
        Set(value As Long)

        End Set
    End Property
End Class
