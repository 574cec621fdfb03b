Imports System.Collections.Generic
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
''' <summary>
''' Loads contract rows from the database into a sorted list keyed by a running number, and hands
''' them out by key or as a count. Each of the three loaders clears the list and passes the caller's
''' filter through gSQLwhereComplete. It then picks a query by the global gDBsql flag, converts
''' every row it keeps through CheckDBNull into a new KVERTRAG, and adds it under keys 1, 2, 3 in
''' reader order. Load_KVERTRAG_Liste fills the broad set of contract fields plus computed payment
''' and unit totals. The two _BG loaders fill a smaller field set with guarantee sums and unit
''' lists, and only load anything when gDBsql is "S". The list is shared by all members, so each
''' load replaces the previous result and Get_KVERTRAG and Count_KVERTRAG always reflect the most
''' recent call.
''' </summary>
Public Class KVERTRAGListe
    ''' <summary>
    ''' Holds the loaded KVERTRAG objects under Long keys 1..n, assigned in the order the reader
    ''' returned the rows. Because SortedList orders by key, iterating it keeps the query's row
    ''' order.
    ''' </summary>
    Private lstKVERTRAG As New System.Collections.SortedList()
    ''' <summary>
    ''' Fills the list with the full contract record, the joined address and project columns, and
    ''' per-contract aggregates. gSQLlimit is placed directly after SELECT, so it must be empty or a
    ''' valid select modifier such as a TOP clause. gSQLwhere is appended after the FROM part, so it
    ''' must start with its own WHERE or be empty.
    ''' </summary>
    Sub Load_KVERTRAG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lst As KVERTRAG
        ' Cleared outside the Try, so even a failing query leaves no rows from an earlier load
        ' behind.
        lstKVERTRAG.Clear()
        Try
            ' Completes the filter for the project-number column before it is concatenated into
            ' either query variant.
            gSQLwhere = gSQLwhereComplete("KVKprojektnr", gSQLwhere)
            Dim gSQL As String
            ' The "S" variant uses STUFF and FOR XML PATH, both SQL Server constructs, and
            ' computes every aggregate inside the query. The other variant selects fewer columns,
            ' and its payment and unit totals are recomputed per contract after the read when
            ' gDBsql is "A".
            If gDBsql = "S" Then
                ' Each correlated subquery yields one value per contract. Docs is 1 if any DOK_KV
                ' row exists, otherwise NULL. TMNid is the first open WIEDERVORLAGE entry
                ' (TMNerledigt = 0) for the contract's kvgfnummer. ZahlungKundeNetto removes the
                ' tax per invoice: a payment of 120 on an invoice with 20 percent gives
                ' 120/(20+100)*100 = 100. KVKeinbehalt sums brutto/anteilproz*einbehalt, so
                ' 10000/10*2 = 2000. TopsPar joins the units' parifizierung with " | " and
                ' STUFF(...,1,3,'') strips the leading separator, so " | A | B" becomes "A | B".
                ' Several KVERTRAG_BG rows with art 'E' repeat the contract row.
                gSQL = "SELECT " & gSQLlimit & " KVERTRAG.*, 
 (SELECT TOP 1 1 from DOK_KV WHERE KVERTRAG.KVKvertragsnr = DOK_KV.DVKvertragsnr) as Docs, 
 (SELECT TOP 1 TMNid from WIEDERVORLAGE WHERE KVERTRAG.KVKkvgfnummer = WIEDERVORLAGE.TMNgfnummer and TMNerledigt = 0) as TMNid, 
 ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache, ADRESSE2.ADsube as AD2sube, 
 PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich, 
 (SELECT TOP 1 KVPposnr FROM KVERTRAG_POS where KVERTRAG_POS.KVPvertragsnr = KVERTRAG.KVKvertragsnr and KVPpositionsart = 'M') as KVPmmxls, 
 (SELECT SUM(ZAHLUNG.ZLGbetrag) FROM ZAHLUNG WHERE ZAHLUNG.ZLGART='K' and ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr) as ZahlungKunde, 
 (SELECT SUM(ZAHLUNG.ZLGbetrag/(ARKmwstproz+100)*100) FROM ZAHLUNG left join AR on ZLGarechnungsnr = ARKarechnungsnr WHERE ZAHLUNG.ZLGART='K' and ZLGvertragsnr = KVERTRAG.KVKvertragsnr) as ZahlungKundeNetto, 
 (SELECT SUM(ZAHLUNG.ZLGbetrag) FROM ZAHLUNG WHERE ZAHLUNG.ZLGART='T' and ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr) as ZahlungTH, 
 (SELECT SUM(KVERTRAG_TOP.KVTnetto) FROM KVERTRAG_TOP WHERE KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) as TopNetto, 
 (SELECT SUM(KVERTRAG_TOP.KVTbrutto) FROM KVERTRAG_TOP WHERE KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) as TopBrutto, 
 (SELECT SUM(KVERTRAG_POS.KVPbrutto / KVERTRAG_POS.KVPanteilproz * KVERTRAG_POS.KVPeinbehalt) from KVERTRAG_POS where KVERTRAG_POS.KVPvertragsnr = KVERTRAG.KVKvertragsnr and KVPeinbehalt <> 0 and KVERTRAG_POS.KVParechnungsnr > 0) as KVKeinbehalt, 
 (SELECT SUM(KVERTRAG_POS.KVPanteilproz) from KVERTRAG_POS where KVERTRAG_POS.KVPvertragsnr = KVERTRAG.KVKvertragsnr and KVERTRAG_POS.KVParechnungsnr > 0 and KVERTRAG_POS.KVParechnungsnr <> 999999 and KVPposnr > 0) as BTVGp, 
 (SELECT MAX(ARKdatum) from AR where AR.ARKvertragsnr = KVERTRAG.KVKvertragsnr and ARKstatus <> '4') as LetzteRechnung,  
 STUFF((SELECT ' | ' + TOPparifizierung AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as TopsPar, 
 KVERTRAG_BG.KVBadnrbank, ADRESSE3.ADsube as AD3sube 
 FROM ((((KVERTRAG 
 LEFT JOIN ADRESSE ON KVERTRAG.KVKadnr = ADRESSE.ADadnr) 
 LEFT JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) 
 LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr)
 LEFT JOIN KVERTRAG_BG on KVERTRAG.KVKvertragsnr = KVERTRAG_BG.KVBvertragsnr and KVERTRAG_BG.KVBgarantieart='E') 
 LEFT JOIN ADRESSE AS ADRESSE3 on KVERTRAG_BG.KVBadnrbank = ADRESSE3.ADadnr " & gSQLwhere

            Else
                ' This query lacks KVPmmxls, ZahlungKundeNetto, KVKeinbehalt, BTVGp,
                ' LetzteRechnung, TopsPar and AD3sube. The reads of those columns below are
                ' therefore wrapped in empty Try blocks.
                gSQL = "SELECT " & gSQLlimit & " KVERTRAG.*, 
 (SELECT TOP 1 1 from DOK_KV WHERE KVERTRAG.KVKvertragsnr = DOK_KV.DVKvertragsnr) as Docs, 
 (SELECT TOP 1 TMNid from WIEDERVORLAGE WHERE KVERTRAG.KVKkvgfnummer = WIEDERVORLAGE.TMNgfnummer and TMNerledigt = 0) as TMNid, 
 ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache, ADRESSE2.ADsube as AD2sube, 
 PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich, 
 (SELECT SUM(ZAHLUNG.ZLGbetrag) FROM ZAHLUNG WHERE ZAHLUNG.ZLGART='K' and ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr) as ZahlungKunde, 
 (SELECT SUM(ZAHLUNG.ZLGbetrag) FROM ZAHLUNG WHERE ZAHLUNG.ZLGART='T' and ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr) as ZahlungTH, 
 (SELECT SUM(KVERTRAG_TOP.KVTnetto) FROM KVERTRAG_TOP WHERE KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) as TopNetto, 
 (SELECT SUM(KVERTRAG_TOP.KVTbrutto) FROM KVERTRAG_TOP WHERE KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) as TopBrutto 
 FROM (((KVERTRAG 
 LEFT JOIN ADRESSE ON KVERTRAG.KVKadnr = ADRESSE.ADadnr) 
 LEFT JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) 
 LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr) " & gSQLwhere

            End If

            ' Runs on the shared connection gCnn, and the reader must be closed before further
            ' commands run on it, as the "A" pass below does.
            Dim olecmd As OleDbCommand = New OleDbCommand(gSQL, gCnn)
            Dim ole_dtr As OleDbDataReader = olecmd.ExecuteReader()
            ' Starts at 0 and is incremented before each Add, so the first contract is stored
            ' under key 1.
            Dim lfdnr As Long
            While (ole_dtr.Read())
                lfdnr += 1
                lst = New KVERTRAG
                ' The contract's own columns come from KVERTRAG.* and are read by name. Every
                ' value goes through CheckDBNull with the target type, so NULL columns are
                ' converted rather than assigned directly.
                lst.KVKvertragsnr = CheckDBNull(ole_dtr("KVKvertragsnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr = CheckDBNull(ole_dtr("KVKadnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr2 = CheckDBNull(ole_dtr("KVKadnr2"), enumObjectType.CaltezoLong)
                lst.KVKadnr3 = CheckDBNull(ole_dtr("KVKadnr3"), enumObjectType.CaltezoLong)
                lst.KVKvertragsart = CheckDBNull(ole_dtr("KVKvertragsart"), enumObjectType.CaltezoVarchar)
                lst.KVKdatum = CheckDBNull(ole_dtr("KVKdatum"), enumObjectType.CaltezoDate)
                lst.KVKvorlagenr = CheckDBNull(ole_dtr("KVKvorlagenr"), enumObjectType.CaltezoLong)
                lst.KVKzpname = CheckDBNull(ole_dtr("KVKzpname"), enumObjectType.CaltezoVarchar)
                lst.KVKsteuertyp = CheckDBNull(ole_dtr("KVKsteuertyp"), enumObjectType.CaltezoVarchar)
                lst.KVKwbf = CheckDBNull(ole_dtr("KVKwbf"), enumObjectType.CaltezoVarchar)
                lst.KVKmwstproz = CheckDBNull(ole_dtr("KVKmwstproz"), enumObjectType.CaltezoDecimal)
                lst.KVKbesonderes = CheckDBNull(ole_dtr("KVKbesonderes"), enumObjectType.CaltezoVarchar)
                lst.KVKletztzahltermin = CheckDBNull(ole_dtr("KVKletztzahltermin"), enumObjectType.CaltezoVarchar)
                lst.KVKvvgfnummer = CheckDBNull(ole_dtr("KVKvvgfnummer"), enumObjectType.CaltezoLong)
                lst.KVKvvgfnrpos = CheckDBNull(ole_dtr("KVKvvgfnrpos"), enumObjectType.CaltezoLong)
                lst.KVKkvgfnummer = CheckDBNull(ole_dtr("KVKkvgfnummer"), enumObjectType.CaltezoLong)
                lst.KVKkvgfnrpos = CheckDBNull(ole_dtr("KVKkvgfnrpos"), enumObjectType.CaltezoLong)

                lst.KVKthbankbez = CheckDBNull(ole_dtr("KVKthbankbez"), enumObjectType.CaltezoVarchar)
                lst.KVKthbank = CheckDBNull(ole_dtr("KVKthbank"), enumObjectType.CaltezoVarchar)
                lst.KVKthkonto = CheckDBNull(ole_dtr("KVKthkonto"), enumObjectType.CaltezoVarchar)
                lst.KVKthkontobez = CheckDBNull(ole_dtr("KVKthkontobez"), enumObjectType.CaltezoVarchar)
                lst.KVKthbic = CheckDBNull(ole_dtr("KVKthbic"), enumObjectType.CaltezoVarchar)
                lst.KVKthiban = CheckDBNull(ole_dtr("KVKthiban"), enumObjectType.CaltezoVarchar)

                lst.KVKprojektnr = CheckDBNull(ole_dtr("KVKprojektnr"), enumObjectType.CaltezoLong)
                lst.KVKstatus = CheckDBNull(ole_dtr("KVKstatus"), enumObjectType.CaltezoVarchar)
                lst.KVKstatusIR = CheckDBNull(ole_dtr("KVKstatusIR"), enumObjectType.CaltezoLong)
                lst.KVKunterschrift = CheckDBNull(ole_dtr("KVKunterschrift"), enumObjectType.CaltezoDate)
                lst.KVKpar40ra = CheckDBNull(ole_dtr("KVKpar40ra"), enumObjectType.CaltezoDate)
                lst.KVKgrundbuch = CheckDBNull(ole_dtr("KVKgrundbuch"), enumObjectType.CaltezoDate)
                lst.KVKuebergabe = CheckDBNull(ole_dtr("KVKuebergabe"), enumObjectType.CaltezoDate)
                lst.KVKbezeichnung = CheckDBNull(ole_dtr("KVKbezeichnung"), enumObjectType.CaltezoVarchar)
                lst.KVKbemerkungen = CheckDBNull(ole_dtr("KVKbemerkungen"), enumObjectType.CaltezoVarchar)
                lst.KVKglvertrag = CheckDBNull(ole_dtr("KVKglvertrag"), enumObjectType.CaltezoVarchar)
                lst.KVKglrecht = CheckDBNull(ole_dtr("KVKglrecht"), enumObjectType.CaltezoVarchar)
                lst.KVKkunde = CheckDBNull(ole_dtr("KVKkunde"), enumObjectType.CaltezoVarchar)
                lst.KVKrabatt = CheckDBNull(ole_dtr("KVKrabatt"), enumObjectType.CaltezoDecimal)
                lst.KVKskonto = CheckDBNull(ole_dtr("KVKskonto"), enumObjectType.CaltezoDecimal)
                lst.KVKskontotage = CheckDBNull(ole_dtr("KVKskontotage"), enumObjectType.CaltezoLong)
                lst.KVKzahlziel = CheckDBNull(ole_dtr("KVKzahlziel"), enumObjectType.CaltezoLong)
                lst.KVKnetto = CheckDBNull(ole_dtr("KVKnetto"), enumObjectType.CaltezoDecimal)
                lst.KVKmwst = CheckDBNull(ole_dtr("KVKmwst"), enumObjectType.CaltezoDecimal)
                lst.KVKbrutto = CheckDBNull(ole_dtr("KVKbrutto"), enumObjectType.CaltezoDecimal)
                lst.KVKnettoMP = CheckDBNull(ole_dtr("KVKnettoMP"), enumObjectType.CaltezoDecimal)
                lst.KVKmwstMP = CheckDBNull(ole_dtr("KVKmwstMP"), enumObjectType.CaltezoDecimal)
                lst.KVKbruttoMP = CheckDBNull(ole_dtr("KVKbruttoMP"), enumObjectType.CaltezoDecimal)
                lst.KVKnettoRE = CheckDBNull(ole_dtr("KVKnettoRE"), enumObjectType.CaltezoDecimal)
                lst.KVKmwstRE = CheckDBNull(ole_dtr("KVKmwstRE"), enumObjectType.CaltezoDecimal)
                lst.KVKbruttoRE = CheckDBNull(ole_dtr("KVKbruttoRE"), enumObjectType.CaltezoDecimal)
                lst.KVKtops = CheckDBNull(ole_dtr("KVKtops"), enumObjectType.CaltezoVarchar)
                lst.KVKunterzeichnet = CheckDBNull(ole_dtr("KVKunterzeichnet"), enumObjectType.CaltezoInteger2)
                lst.KVKzinssatz = CheckDBNull(ole_dtr("KVKzinssatz"), enumObjectType.CaltezoDecimal)
                lst.KVKzinsdatum = CheckDBNull(ole_dtr("KVKzinsdatum"), enumObjectType.CaltezoDate)
                lst.KVKbaulos = CheckDBNull(ole_dtr("KVKbaulos"), enumObjectType.CaltezoVarchar)
                lst.KVKobjadresse = CheckDBNull(ole_dtr("KVKobjadresse"), enumObjectType.CaltezoVarchar)
                lst.KVKgarantie = CheckDBNull(ole_dtr("KVKgarantie"), enumObjectType.CaltezoVarchar)
                lst.KVKgueterstand = CheckDBNull(ole_dtr("KVKgueterstand"), enumObjectType.CaltezoVarchar)
                lst.KVKfreikonv = CheckDBNull(ole_dtr("KVKfreikonv"), enumObjectType.CaltezoVarchar)
                lst.KVKkonto = CheckDBNull(ole_dtr("KVKkonto"), enumObjectType.CaltezoVarchar)
                lst.KVKchkbefr = CheckDBNull(ole_dtr("KVKchkbefr"), enumObjectType.CaltezoVarchar)
                lst.KVKtopstatus = CheckDBNull(ole_dtr("KVKtopstatus"), enumObjectType.CaltezoVarchar)
                lst.KVKverkaeufer = CheckDBNull(ole_dtr("KVKverkaeufer"), enumObjectType.CaltezoVarchar)
                lst.KVKpauschRG = CheckDBNull(ole_dtr("KVKpauschRG"), enumObjectType.CaltezoLong)
                lst.KVKloek = CheckDBNull(ole_dtr("KVKloek"), enumObjectType.CaltezoVarchar)
                lst.KVKaeda = CheckDBNull(ole_dtr("KVKaeda"), enumObjectType.CaltezoDate)
                lst.KVKaeuser = CheckDBNull(ole_dtr("KVKaeuser"), enumObjectType.CaltezoVarchar)
                lst.KVKerda = CheckDBNull(ole_dtr("KVKerda"), enumObjectType.CaltezoDate)
                lst.KVKeruser = CheckDBNull(ole_dtr("KVKeruser"), enumObjectType.CaltezoVarchar)
                ' The column exists only in the "S" query. Reading a missing name from an
                ' OleDbDataReader throws, and the empty Catch leaves the field at its default so
                ' the row is still added.
                Try
                    lst._KVKeinbehalt = CheckDBNull(ole_dtr("KVKeinbehalt"), enumObjectType.CaltezoDecimal)
                Catch
                End Try
                Try
                    lst._KVPmmxls = CheckDBNull(ole_dtr("KVPmmxls"), enumObjectType.CaltezoLong)
                Catch
                End Try
                ' The joined address and project columns are read under the aliases given in the
                ' SELECT. Because the joins are LEFT JOINs, a contract without a matching address
                ' or project still loads, with these fields converted from NULL.
                lst._ADsube = CheckDBNull(ole_dtr("AD1sube"), enumObjectType.CaltezoVarchar)
                lst._ADsube2 = CheckDBNull(ole_dtr("AD2sube"), enumObjectType.CaltezoVarchar)
                lst._ADsprache = CheckDBNull(ole_dtr("ADsprache"), enumObjectType.CaltezoVarchar)
                lst._PJname = CheckDBNull(ole_dtr("PJname"), enumObjectType.CaltezoVarchar)
                lst._PJkurzzeichen = CheckDBNull(ole_dtr("PJkurzzeichen"), enumObjectType.CaltezoVarchar)
                lst._PJland = CheckDBNull(ole_dtr("PJland"), enumObjectType.CaltezoVarchar)
                lst._PJbereich = CheckDBNull(ole_dtr("PJbereich"), enumObjectType.CaltezoVarchar)

                ' Present in both queries. For "A" it is overwritten afterwards by the grouped
                ' payment query.
                lst._ZahlungKunde = CheckDBNull(ole_dtr("ZahlungKunde"), enumObjectType.CaltezoDecimal)
                Try
                    ' Only the "S" query divides each payment by its invoice's tax rate. Without
                    ' it the field keeps its default.
                    lst._ZahlungKundeNetto = CheckDBNull(ole_dtr("ZahlungKundeNetto"), enumObjectType.CaltezoDecimal)
                Catch
                End Try

                ' Payments of art 'T' in the "S" query. In the "A" pass, any art other than 'K' is
                ' assigned here.
                lst._ZahlungTH = CheckDBNull(ole_dtr("ZahlungTH"), enumObjectType.CaltezoDecimal)

                ' Sums of the contract's unit rows in KVERTRAG_TOP. A contract without units
                ' yields NULL, which CheckDBNull converts.
                lst._TopNetto = CheckDBNull(ole_dtr("TopNetto"), enumObjectType.CaltezoDecimal)
                lst._TopBrutto = CheckDBNull(ole_dtr("TopBrutto"), enumObjectType.CaltezoDecimal)
                ' Each of these three fields is read from a column only the "S" query supplies, so
                ' a missing column is swallowed and the field stays at its default.
                Try
                    lst._TopsPar = CheckDBNull(ole_dtr("TopsPar"), enumObjectType.CaltezoVarchar)
                Catch
                End Try
                Try
                    lst._BTVGp = CheckDBNull(ole_dtr("BTVGp"), enumObjectType.CaltezoDecimal)
                Catch
                End Try
                Try
                    lst._LetzteRechnung = CheckDBNull(ole_dtr("LetzteRechnung"), enumObjectType.CaltezoDate)
                Catch
                End Try

                ' Docs acts as a presence flag (1 or NULL) and TMNid as the id of one open
                ' follow-up entry; neither is a count.
                lst._Docs = CheckDBNull(ole_dtr("Docs"), enumObjectType.CaltezoLong)
                lst._TMNid = CheckDBNull(ole_dtr("TMNid"), enumObjectType.CaltezoLong)

                ' Further contract columns read from KVERTRAG.*, so they are present in both query
                ' variants.
                lst.KVKTHaktenzahl = CheckDBNull(ole_dtr("KVKTHaktenzahl"), enumObjectType.CaltezoVarchar)
                lst.KVKTHfinanzierung = CheckDBNull(ole_dtr("KVKTHfinanzierung"), enumObjectType.CaltezoVarchar)
                lst.KVKTHeigenmittel = CheckDBNull(ole_dtr("KVKTHeigenmittel"), enumObjectType.CaltezoDecimal)
                lst.KVKTHeigenmittelRE = CheckDBNull(ole_dtr("KVKTHeigenmittelRE"), enumObjectType.CaltezoDecimal)
                lst.KVKTHdatanbot = CheckDBNull(ole_dtr("KVKTHdatanbot"), enumObjectType.CaltezoDate)
                lst.KVKTHdatentwurf = CheckDBNull(ole_dtr("KVKTHdatentwurf"), enumObjectType.CaltezoDate)
                lst.KVKTHdatvertrag = CheckDBNull(ole_dtr("KVKTHdatvertrag"), enumObjectType.CaltezoDate)
                lst.KVKTHdatrak = CheckDBNull(ole_dtr("KVKTHdatRAK"), enumObjectType.CaltezoDate)
                lst.KVKTHtreuhand = CheckDBNull(ole_dtr("KVKTHtreuhand"), enumObjectType.CaltezoVarchar)
                lst.KVKTHdattreuhand = CheckDBNull(ole_dtr("KVKTHdattreuhand"), enumObjectType.CaltezoDate)
                lst.KVKTHvollmacht = CheckDBNull(ole_dtr("KVKTHvollmacht"), enumObjectType.CaltezoVarchar)
                lst.KVKTHpfandurkunde = CheckDBNull(ole_dtr("KVKTHpfandurkunde"), enumObjectType.CaltezoVarchar)
                lst.KVKTHdateingrest = CheckDBNull(ole_dtr("KVKTHdateingrest"), enumObjectType.CaltezoDate)
                lst.KVKTHdateinsw = CheckDBNull(ole_dtr("KVKTHdateinsw"), enumObjectType.CaltezoDate)
                lst.KVKTHauslgv = CheckDBNull(ole_dtr("KVKTHauslgv"), enumObjectType.CaltezoVarchar)
                lst.KVKTHausldatantrag = CheckDBNull(ole_dtr("KVKTHausldatantrag"), enumObjectType.CaltezoDate)
                lst.KVKTHausldatbewill = CheckDBNull(ole_dtr("KVKTHausldatbewill"), enumObjectType.CaltezoDate)
                lst.KVKTHdatfinonline = CheckDBNull(ole_dtr("KVKTHdatfinonline"), enumObjectType.CaltezoDate)
                lst.KVKTHdatgrundbantrag = CheckDBNull(ole_dtr("KVKTHdatgrundbantrag"), enumObjectType.CaltezoDate)
                lst.KVKTHdatgrundbzusage = CheckDBNull(ole_dtr("KVKTHdatgrundbzusage"), enumObjectType.CaltezoDate)
                lst.KVKTHsplitrate = CheckDBNull(ole_dtr("KVKTHsplitrate"), enumObjectType.CaltezoVarchar)
                lst.KVKTHsonder = CheckDBNull(ole_dtr("KVKTHsonder"), enumObjectType.CaltezoVarchar)
                lst.KVKTHtbzahl = CheckDBNull(ole_dtr("KVKTHtbzahl"), enumObjectType.CaltezoVarchar)

                ' AD3sube is the name of the bank address joined through the 'E' guarantee row and
                ' exists only in the "S" query.
                Try
                    lst._FinBank = CheckDBNull(ole_dtr("AD3sube"), enumObjectType.CaltezoVarchar)
                Catch
                End Try

                ' Keys are unique because lfdnr only grows, so Add cannot fail on a duplicate key.
                lstKVERTRAG.Add(lfdnr, lst)
            End While
            ' Closed before the "A" pass, which issues new readers on the same connection.
            ole_dtr.Close()
            ' For "A" the list is already filled, and payment and unit totals are fetched with two
            ' extra queries per contract. With n contracts this means 2n more round trips.
            If gDBsql = "A" Then
                ' i is a Long so its boxed value compares with the Long keys used at Add. Looping
                ' 1..Count relies on keys being exactly 1..n.
                For i As Long = 1 To lstKVERTRAG.Count
                    ' Reset first so a contract without any payment rows ends with 0 instead of
                    ' the value read by the main query.
                    lstKVERTRAG(i)._ZahlungKunde = 0
                    lstKVERTRAG(i)._ZahlungTH = 0
                    ' The contract number is a Long, so concatenating it produces a plain numeric
                    ' literal.
                    gSQL = "select ZLGart, SUM(ZLGbetrag) as ZahlBetrag from ZAHLUNG where ZLGvertragsnr = " & lstKVERTRAG(i).KVKvertragsnr & " GROUP BY ZLGART"
                    olecmd = New OleDbCommand(gSQL, gCnn)
                    ole_dtr = olecmd.ExecuteReader()
                    While (ole_dtr.Read())
                        ' Only 'K' maps to the customer total. Every other art writes _ZahlungTH,
                        ' so if several non-K arts exist, the last group read wins.
                        If CheckDBNull(ole_dtr("ZLGart"), enumObjectType.CaltezoVarchar) = "K" Then
                            lstKVERTRAG(i)._ZahlungKunde = CheckDBNull(ole_dtr("ZahlBetrag"), enumObjectType.CaltezoDecimal)
                        Else
                            lstKVERTRAG(i)._ZahlungTH = CheckDBNull(ole_dtr("ZahlBetrag"), enumObjectType.CaltezoDecimal)
                        End If
                    End While
                    ole_dtr.Close()
                    ' An aggregate without GROUP BY returns exactly one row, so the loop body runs
                    ' once. Both sums are NULL when the contract has no units.
                    gSQL = "select SUM(KVTbrutto) as TopBrutto, SUM(KVTnetto) as TopNetto from KVERTRAG_TOP where KVTvertragsnr = " & lstKVERTRAG(i).KVKvertragsnr
                    olecmd = New OleDbCommand(gSQL, gCnn)
                    ole_dtr = olecmd.ExecuteReader()
                    While (ole_dtr.Read())
                        lstKVERTRAG(i)._TopNetto = CheckDBNull(ole_dtr("TopNetto"), enumObjectType.CaltezoDecimal)
                        lstKVERTRAG(i)._TopBrutto = CheckDBNull(ole_dtr("TopBrutto"), enumObjectType.CaltezoDecimal)
                    End While
                    ole_dtr.Close()
                Next
            End If
        Catch ex As Exception
            ' Any failure shows the full exception text. The list then holds only the rows added
            ' before the failure, and in the "A" pass some contracts may keep their unreset
            ' totals.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG")
        End Try
    End Sub
    ''' <summary>
    ''' Loads signed contracts that have amounts due on payment dates coded 'HR', along with their
    ''' 'G' guarantee row and their units split into two groups. It fills only the fields read
    ''' below.
    ''' </summary>
    Sub Load_KVERTRAG_Liste_BG(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lst As KVERTRAG
        ' Cleared before the branch, so for a database other than "S" the method returns with an
        ' empty list.
        lstKVERTRAG.Clear()
        Try
            gSQLwhere = gSQLwhereComplete("KVKprojektnr", gSQLwhere)
            Dim gSQL As String
            ' Only the "S" query exists here, since its string aggregation uses SQL Server syntax.
            If gDBsql = "S" Then
                ' HBnetto and HBbrutto sum KVERTRAG_POS amounts whose payment code (CTPcodename
                ' 'ZAHLUNGSTERMIN') has CTPtxt2 'HR'. The SW columns do the same over
                ' kvertrag_swp. Tops and TopsTG list unit numbers, and TopsPar and TopsTGPar list
                ' parifizierung, split by CTPtxt3 = '1' versus <> '1'. A unit whose join leaves
                ' CTPtxt3 NULL falls in neither list. STUFF(...,1,3,'') strips the leading " | ".
                gSQL = "SELECT " & gSQLlimit & " KVERTRAG.*, 
 (SELECT TOP 1 1 from DOK_KV WHERE KVERTRAG.KVKvertragsnr = DOK_KV.DVKvertragsnr) as Docs, 
 ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache, ADRESSE2.ADsube as AD2sube, 
 PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich, 
 KVERTRAG_BG.KVBbetrag, 
 (select sum(KVPnetto) from kvertrag_pos left join code_pos on KVPzahlung = CTPindex And CTPcodename='ZAHLUNGSTERMIN' where KVPvertragsnr = KVERTRAG.KVKvertragsnr and CTPtxt2='HR') as HBnetto, 
 (select sum(KVPbrutto) from kvertrag_pos left join code_pos on KVPzahlung = CTPindex And CTPcodename='ZAHLUNGSTERMIN' where KVPvertragsnr = KVERTRAG.KVKvertragsnr and CTPtxt2='HR') as HBbrutto, 
 (select sum(KSPnetto) from kvertrag_swp left join code_pos on KSPzahlung = CTPindex And CTPcodename='ZAHLUNGSTERMIN' where KSPvertragsnr = KVERTRAG.KVKvertragsnr and CTPtxt2='HR') as HBnettoSW, 
 (select sum(KSPbrutto) from kvertrag_swp left join code_pos on KSPzahlung = CTPindex And CTPcodename='ZAHLUNGSTERMIN' where KSPvertragsnr = KVERTRAG.KVKvertragsnr and CTPtxt2='HR') as HBbruttoSW,  
 STUFF((SELECT ' | ' + TOPeinheitennr AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 = '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as Tops,  
 STUFF((SELECT ' | ' + TOPeinheitennr AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 <> '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as TopsTG,  
 STUFF((SELECT ' | ' + TOPparifizierung AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 = '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as TopsPar,  
 STUFF((SELECT ' | ' + TOPparifizierung AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 <> '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as TopsTGPar  
 FROM (((KVERTRAG 
 LEFT JOIN ADRESSE ON KVERTRAG.KVKadnr = ADRESSE.ADadnr) 
 LEFT JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) 
 LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr)
 LEFT JOIN KVERTRAG_BG on KVERTRAG.KVKvertragsnr = KVERTRAG_BG.KVBvertragsnr and KVERTRAG_BG.KVBgarantieart='G'" & gSQLwhere
            Else
                ' Leaves the list empty because there is no query for other databases.
                Exit Sub
            End If

            Dim olecmd As OleDbCommand = New OleDbCommand(gSQL, gCnn)
            Dim ole_dtr As OleDbDataReader = olecmd.ExecuteReader()
            Dim lfdnr As Long
            While (ole_dtr.Read())
                ' Skips contracts whose 'HR' position sums are both 0. Only the KVERTRAG_POS sums
                ' are tested, so a contract with 'HR' amounts only in kvertrag_swp is skipped as
                ' well.
                If CheckDBNull(ole_dtr("HBnetto"), enumObjectType.CaltezoDecimal2) = 0 And CheckDBNull(ole_dtr("HBbrutto"), enumObjectType.CaltezoDecimal2) = 0 Then
                    Continue While
                End If
                ' Keeps only contracts whose converted signature date lies after the cutoff
                ' literal. Everything else, including however CheckDBNull maps a missing date, is
                ' skipped.
                If Not CheckDBNull(ole_dtr("KVKunterschrift"), enumObjectType.CaltezoDate) > #1/1/1901# Then
                    Continue While
                End If
                ' Incremented only after both filters pass, so skipped rows leave no gaps in the
                ' keys 1..n.
                lfdnr += 1
                lst = New KVERTRAG
                lst.KVKvertragsnr = CheckDBNull(ole_dtr("KVKvertragsnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr = CheckDBNull(ole_dtr("KVKadnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr2 = CheckDBNull(ole_dtr("KVKadnr2"), enumObjectType.CaltezoLong)
                lst.KVKadnr3 = CheckDBNull(ole_dtr("KVKadnr3"), enumObjectType.CaltezoLong)
                lst.KVKdatum = CheckDBNull(ole_dtr("KVKdatum"), enumObjectType.CaltezoDate)
                lst.KVKzpname = CheckDBNull(ole_dtr("KVKzpname"), enumObjectType.CaltezoVarchar)
                lst.KVKsteuertyp = CheckDBNull(ole_dtr("KVKsteuertyp"), enumObjectType.CaltezoVarchar)
                lst.KVKbesonderes = CheckDBNull(ole_dtr("KVKbesonderes"), enumObjectType.CaltezoVarchar)
                lst.KVKprojektnr = CheckDBNull(ole_dtr("KVKprojektnr"), enumObjectType.CaltezoLong)
                lst.KVKunterschrift = CheckDBNull(ole_dtr("KVKunterschrift"), enumObjectType.CaltezoDate)
                lst.KVKgrundbuch = CheckDBNull(ole_dtr("KVKgrundbuch"), enumObjectType.CaltezoDate)
                lst.KVKuebergabe = CheckDBNull(ole_dtr("KVKuebergabe"), enumObjectType.CaltezoDate)
                lst.KVKbemerkungen = CheckDBNull(ole_dtr("KVKbemerkungen"), enumObjectType.CaltezoVarchar)
                lst.KVKtops = CheckDBNull(ole_dtr("KVKtops"), enumObjectType.CaltezoVarchar)
                lst.KVKunterzeichnet = CheckDBNull(ole_dtr("KVKunterzeichnet"), enumObjectType.CaltezoInteger2)
                lst.KVKbaulos = CheckDBNull(ole_dtr("KVKbaulos"), enumObjectType.CaltezoVarchar)
                lst.KVKobjadresse = CheckDBNull(ole_dtr("KVKobjadresse"), enumObjectType.CaltezoVarchar)
                lst._ADsube = CheckDBNull(ole_dtr("AD1sube"), enumObjectType.CaltezoVarchar)
                lst._ADsube2 = CheckDBNull(ole_dtr("AD2sube"), enumObjectType.CaltezoVarchar)
                lst._ADsprache = CheckDBNull(ole_dtr("ADsprache"), enumObjectType.CaltezoVarchar)
                lst._PJname = CheckDBNull(ole_dtr("PJname"), enumObjectType.CaltezoVarchar)
                lst._PJkurzzeichen = CheckDBNull(ole_dtr("PJkurzzeichen"), enumObjectType.CaltezoVarchar)
                lst._PJland = CheckDBNull(ole_dtr("PJland"), enumObjectType.CaltezoVarchar)
                lst._PJbereich = CheckDBNull(ole_dtr("PJbereich"), enumObjectType.CaltezoVarchar)
                lst._Tops = CheckDBNull(ole_dtr("Tops"), enumObjectType.CaltezoVarchar)
                lst._TopsTG = CheckDBNull(ole_dtr("TopsTG"), enumObjectType.CaltezoVarchar)
                lst._TopsPar = CheckDBNull(ole_dtr("TopsPar"), enumObjectType.CaltezoVarchar)
                lst._TopsTGPar = CheckDBNull(ole_dtr("TopsTGPar"), enumObjectType.CaltezoVarchar)
                ' Combines position and swp amounts. For example, HBnetto 5000 plus HBnettoSW 1200
                ' gives _HBnetto 6200.
                lst._HBnetto = CheckDBNull(ole_dtr("HBnetto"), enumObjectType.CaltezoDecimal2) + CheckDBNull(ole_dtr("HBnettoSW"), enumObjectType.CaltezoDecimal2)
                lst._HBbrutto = CheckDBNull(ole_dtr("HBbrutto"), enumObjectType.CaltezoDecimal2) + CheckDBNull(ole_dtr("HBbruttoSW"), enumObjectType.CaltezoDecimal2)

                lstKVERTRAG.Add(lfdnr, lst)
            End While
            ole_dtr.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG")
        End Try
    End Sub
    ''' <summary>
    ''' Loads signed contracts with their 'GE' guarantee row. HBnetto and HBbrutto here are the
    ''' plain sums over all of the contract's units, with no 'HR' restriction and no zero filter.
    ''' </summary>
    Sub Load_KVERTRAG_Liste_BG2(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lst As KVERTRAG
        lstKVERTRAG.Clear()
        Try
            gSQLwhere = gSQLwhereComplete("KVKprojektnr", gSQLwhere)
            Dim gSQL As String
            If gDBsql = "S" Then
                ' Like the _BG query, but it has no swp sums and no parifizierung lists. The unit
                ' lists are still split by CTPtxt3 = '1' versus <> '1', with a leading " | "
                ' removed by STUFF.
                gSQL = "SELECT " & gSQLlimit & " KVERTRAG.*, 
 (SELECT TOP 1 1 from DOK_KV WHERE KVERTRAG.KVKvertragsnr = DOK_KV.DVKvertragsnr) as Docs, 
 ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache, ADRESSE2.ADsube as AD2sube, 
 PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich, 
 (select sum(KVTnetto) from kvertrag_TOP where KVTvertragsnr = KVERTRAG.KVKvertragsnr) as HBnetto, 
 (select sum(KVTbrutto) from kvertrag_TOP where KVTvertragsnr = KVERTRAG.KVKvertragsnr) as HBbrutto, 
 KVERTRAG_BG.KVBbetrag,  
 STUFF((SELECT ' | ' + TOPeinheitennr AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 = '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as Tops,  
 STUFF((SELECT ' | ' + TOPeinheitennr AS [text()]
        from KVERTRAG_TOP
        left join TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr And KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr
        left Join [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex
        where KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr and [Abfrage CODE_POS EINHEITENART].CTPtxt3 <> '1'
        ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, KVERTRAG_TOP.KVTeinheitennr FOR XML PATH('')),1,3,'') as TopsTG 
 FROM (((KVERTRAG 
 LEFT JOIN ADRESSE ON KVERTRAG.KVKadnr = ADRESSE.ADadnr) 
 LEFT JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) 
 LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr)
 LEFT JOIN KVERTRAG_BG on KVERTRAG.KVKvertragsnr = KVERTRAG_BG.KVBvertragsnr and KVERTRAG_BG.KVBgarantieart='GE'" & gSQLwhere
            Else
                ' Returns with the cleared, empty list when gDBsql is not "S".
                Exit Sub
            End If

            Dim olecmd As OleDbCommand = New OleDbCommand(gSQL, gCnn)
            Dim ole_dtr As OleDbDataReader = olecmd.ExecuteReader()
            Dim lfdnr As Long
            While (ole_dtr.Read())
                ' The signature-date check is this loader's only row filter, so contracts with
                ' zero unit sums are still loaded.
                If Not CheckDBNull(ole_dtr("KVKunterschrift"), enumObjectType.CaltezoDate) > #1/1/1901# Then
                    Continue While
                End If
                lfdnr += 1
                lst = New KVERTRAG
                lst.KVKvertragsnr = CheckDBNull(ole_dtr("KVKvertragsnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr = CheckDBNull(ole_dtr("KVKadnr"), enumObjectType.CaltezoLong)
                lst.KVKadnr2 = CheckDBNull(ole_dtr("KVKadnr2"), enumObjectType.CaltezoLong)
                lst.KVKadnr3 = CheckDBNull(ole_dtr("KVKadnr3"), enumObjectType.CaltezoLong)
                lst.KVKdatum = CheckDBNull(ole_dtr("KVKdatum"), enumObjectType.CaltezoDate)
                lst.KVKzpname = CheckDBNull(ole_dtr("KVKzpname"), enumObjectType.CaltezoVarchar)
                lst.KVKsteuertyp = CheckDBNull(ole_dtr("KVKsteuertyp"), enumObjectType.CaltezoVarchar)
                lst.KVKbesonderes = CheckDBNull(ole_dtr("KVKbesonderes"), enumObjectType.CaltezoVarchar)
                lst.KVKprojektnr = CheckDBNull(ole_dtr("KVKprojektnr"), enumObjectType.CaltezoLong)
                lst.KVKunterschrift = CheckDBNull(ole_dtr("KVKunterschrift"), enumObjectType.CaltezoDate)
                lst.KVKgrundbuch = CheckDBNull(ole_dtr("KVKgrundbuch"), enumObjectType.CaltezoDate)
                lst.KVKuebergabe = CheckDBNull(ole_dtr("KVKuebergabe"), enumObjectType.CaltezoDate)
                lst.KVKbemerkungen = CheckDBNull(ole_dtr("KVKbemerkungen"), enumObjectType.CaltezoVarchar)
                lst.KVKtops = CheckDBNull(ole_dtr("KVKtops"), enumObjectType.CaltezoVarchar)
                lst.KVKunterzeichnet = CheckDBNull(ole_dtr("KVKunterzeichnet"), enumObjectType.CaltezoInteger2)
                lst.KVKbaulos = CheckDBNull(ole_dtr("KVKbaulos"), enumObjectType.CaltezoVarchar)
                lst.KVKobjadresse = CheckDBNull(ole_dtr("KVKobjadresse"), enumObjectType.CaltezoVarchar)
                lst._ADsube = CheckDBNull(ole_dtr("AD1sube"), enumObjectType.CaltezoVarchar)
                lst._ADsube2 = CheckDBNull(ole_dtr("AD2sube"), enumObjectType.CaltezoVarchar)
                lst._ADsprache = CheckDBNull(ole_dtr("ADsprache"), enumObjectType.CaltezoVarchar)
                lst._PJname = CheckDBNull(ole_dtr("PJname"), enumObjectType.CaltezoVarchar)
                lst._PJkurzzeichen = CheckDBNull(ole_dtr("PJkurzzeichen"), enumObjectType.CaltezoVarchar)
                lst._PJland = CheckDBNull(ole_dtr("PJland"), enumObjectType.CaltezoVarchar)
                lst._PJbereich = CheckDBNull(ole_dtr("PJbereich"), enumObjectType.CaltezoVarchar)
                lst._Tops = CheckDBNull(ole_dtr("Tops"), enumObjectType.CaltezoVarchar)
                lst._TopsTG = CheckDBNull(ole_dtr("TopsTG"), enumObjectType.CaltezoVarchar)
                ' Read with CaltezoDecimal, while the _BG loader reads its sums with
                ' CaltezoDecimal2 and adds the swp totals.
                lst._HBnetto = CheckDBNull(ole_dtr("HBnetto"), enumObjectType.CaltezoDecimal)
                lst._HBbrutto = CheckDBNull(ole_dtr("HBbrutto"), enumObjectType.CaltezoDecimal)

                lstKVERTRAG.Add(lfdnr, lst)
            End While
            ole_dtr.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG")
        End Try
    End Sub

    ''' <summary>
    ''' Looks the argument up as a key of the sorted list, whose keys are the running numbers 1..n
    ''' assigned during the last load. It returns Nothing if the lookup throws.
    ''' </summary>
    Function Get_KVERTRAG(ByVal mKVKvertragsnr As Long) As KVERTRAG
        Try
            ' The Long argument boxes to the same type as the stored keys, which the SortedList
            ' comparison needs.
            Return lstKVERTRAG(mKVKvertragsnr)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports how many contracts the most recent load added, after any filtering.
    ''' </summary>
    Public Property Count_KVERTRAG As Long
        Get
            Return lstKVERTRAG.Count
        End Get
        Set(value As Long)
        End Set
    End Property


End Class
