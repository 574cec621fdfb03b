Imports System.Data.OleDb
Imports GCON
Imports GCON.syKonstanten

''' <summary>
''' Holds one list of ER objects that is filled from the database by either loader and then read by
''' position through Get_ER and Count_ER. Every load replaces the list's contents, so the list
''' always reflects only the most recent query.
''' </summary>
Public Class ERListe
    ''' <summary>
    ''' Maps a Long row counter (1, 2, 3, ... in reader order) to an ER object. Because SortedList
    ''' orders by key, enumerating it gives the rows in the order the query returned them. It is
    ''' refilled by Load_ER_Liste and Load_ER_ListeEB and read by Get_ER and Count_ER.
    ''' </summary>
    Private lstER As SortedList

    ''' <summary>
    ''' Creating the list here means Count_ER returns 0 and Get_ER returns Nothing until one of the
    ''' loaders has run.
    ''' </summary>
    Public Sub New()
        lstER = New SortedList()
    End Sub


#Region "Load ER_Liste"
    ''' <summary>
    ''' Runs one joined query on gCnn and turns every returned row into an ER, storing it under its
    ''' 1-based row number. gSQLlimit is inserted directly after SELECT, and gSQLwhere is appended
    ''' after the last join. Both are pasted into the command text verbatim, so the caller must pass
    ''' fragments that are valid SQL in those positions. gCnn has to be open already. Otherwise
    ''' ExecuteReader fails and control goes to the error handler.
    ''' </summary>
    Public Sub Load_ER_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nCheckPJber As Boolean = False)
        Dim aER As ER
        Dim aSQL As String
        Dim cCMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim lCount As Long

        ' Clearing before the query means a failed or empty query leaves an empty list, not stale
        ' rows from an earlier call. If the failure comes mid-loop, the list keeps the rows read
        ' so far.
        lstER.Clear()
        ' From here on, any runtime error jumps to L0, including errors in the where-clause
        ' helper, building the command or reading a column. Errors raised before this line, such
        ' as in Clear, are not caught here.
        On Error GoTo L0

        ' Only when the flag is set, the caller's where clause is passed through
        ' A_BO.gSQLwhereComplete together with the column name ERprojektnr. The helper's result
        ' then replaces the clause that is used below.
        If nCheckPJber = True Then gSQLwhere = A_BO.gSQLwhereComplete("ERprojektnr", gSQLwhere)

        ' Every join is a LEFT JOIN, so each ER row is returned even without a matching address,
        ' trade, project, contract or ELO row. The missing side then comes back as NULL. The trade
        ' join must match on all four of trade number, group, lot and project. WVoffenbrutto and
        ' WVoffennetto are computed in SQL as price minus paid amount; for example WVpr_brutto
        ' 10000 and WVza_brutto 4000 give 6000. If either operand is NULL, the difference is NULL
        ' too. Several ER_ELO rows for one ERwvnr/ERposnr pair repeat the ER row once per match.
        aSQL = "SELECT " & gSQLlimit & " ADRESSE.ADsube, ER.*, GEWERKE.GEWnummer, GEWERKE.GEWbezeichnung, " & _
                " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, PROJEKT.PJmandant, " & _
                " WVERTRAG.WVustproz, WVERTRAG.WVhaftrl, WVERTRAG.WVhaftrlbez, WVERTRAG.WVeinbehalte," & _
                " WVERTRAG.WVpr_brutto-WVERTRAG.WVza_brutto as WVoffenbrutto," & _
                " WVERTRAG.WVpr_netto-WVERTRAG.WVza_netto as WVoffennetto, " & _
                " ER_ELO.ELOid " & _
                " FROM (((((ER LEFT JOIN ADRESSE ON ER.ERadnr = ADRESSE.ADadnr)" & _
                " LEFT JOIN GEWERKE on (ER.ERgewerknr = GEWERKE.GEWgewerknr) AND (ER.ERgewgruppe = GEWERKE.GEWgewgruppe) AND (ER.ERbaulos = GEWERKE.GEWbaulos) AND (ER.ERprojektnr = GEWERKE.GEWprojektnr))" & _
                " LEFT JOIN PROJEKT on ER.ERprojektnr = PROJEKT.PJprojektnr) LEFT JOIN WVERTRAG on ER.ERwvnr = WVERTRAG.WVwvnr)" & _
                " LEFT JOIN ER_ELO on ER.ERwvnr = ER_ELO.ELOwvnr AND ER.ERposnr = ER_ELO.ELOposnr) " & gSQLwhere


        ' The command text is fully assembled at this point. No parameters are used, so any
        ' quoting inside gSQLwhere or gSQLlimit is the caller's responsibility.
        cCMD = New OleDbCommand(aSQL, gCnn)
        dr = cCMD.ExecuteReader()

        ' Reads forward only, once through the result set. A query that returns no rows skips the
        ' loop and leaves the list empty.
        Do While dr.Read()
            ' lCount starts at the Long default 0, so the first row gets key 1. Because the list
            ' was cleared first, keys within one load never repeat.
            lCount = lCount + 1

            ' A new ER per row, so each list entry is an independent object. Only the properties
            ' assigned below are filled from the row.
            aER = New ER()
            ' Every column is read by name and passed through syFunktionen.CheckDBNull with the
            ' target type. This way NULLs from the table or from unmatched joins are dealt with
            ' there, not at assignment. Reading by name means the assignment order does not
            ' matter. It does mean that a renamed or missing column raises an error and ends the
            ' load at L0.
            aER.ERwvnr = syFunktionen.CheckDBNull(dr("ERwvnr"), enumObjectType.clngType)
            aER.ERposnr = syFunktionen.CheckDBNull(dr("ERposnr"), enumObjectType.clngType)
            aER.ERprojektnr = syFunktionen.CheckDBNull(dr("ERprojektnr"), enumObjectType.clngType)
            aER.ERbaulos = syFunktionen.CheckDBNull(dr("ERbaulos"), enumObjectType.cstrType)
            aER.ERgewgruppe = syFunktionen.CheckDBNull(dr("ERgewgruppe"), enumObjectType.cstrType)
            aER.ERgewerknr = syFunktionen.CheckDBNull(dr("ERgewerknr"), enumObjectType.cstrType)
            aER.ERprojektlfd = syFunktionen.CheckDBNull(dr("ERprojektlfd"), enumObjectType.clngType)
            aER.ERadnr = syFunktionen.CheckDBNull(dr("ERadnr"), enumObjectType.clngType)
            aER.ERrechnungsart = syFunktionen.CheckDBNull(dr("ERrechnungsart"), enumObjectType.cstrType)
            aER.EReavorlagennr = syFunktionen.CheckDBNull(dr("EReavorlagennr"), enumObjectType.cstrType)
            aER.ERerechnungsnr = syFunktionen.CheckDBNull(dr("ERerechnungsnr"), enumObjectType.cstrType)
            aER.ERdatum = syFunktionen.CheckDBNull(dr("ERdatum"), enumObjectType.cdatType)
            aER.ERnetto = syFunktionen.CheckDBNull(dr("ERnetto"), enumObjectType.cdecType) 'Pos netto
            aER.ERustproz = syFunktionen.CheckDBNull(dr("ERustproz"), enumObjectType.cdecType)
            aER.ERust = syFunktionen.CheckDBNull(dr("ERust"), enumObjectType.cdecType)
            aER.ERbrutto = syFunktionen.CheckDBNull(dr("ERbrutto"), enumObjectType.cdecType)
            aER.ERskontotage1 = syFunktionen.CheckDBNull(dr("ERskontotage1"), enumObjectType.clngType)
            aER.ERskonto1 = syFunktionen.CheckDBNull(dr("ERskonto1"), enumObjectType.cdecType)
            aER.ERskontotage2 = syFunktionen.CheckDBNull(dr("ERskontotage2"), enumObjectType.clngType)
            aER.ERskonto2 = syFunktionen.CheckDBNull(dr("ERskonto2"), enumObjectType.cdecType)
            aER.ERzahlziel = syFunktionen.CheckDBNull(dr("ERzahlziel"), enumObjectType.clngType)
            aER.ERfaellig = syFunktionen.CheckDBNull(dr("ERfaellig"), enumObjectType.cdatType)
            aER.ERfaellig2 = syFunktionen.CheckDBNull(dr("ERfaellig2"), enumObjectType.cdatType)
            aER.ERnetto2 = syFunktionen.CheckDBNull(dr("ERnetto2"), enumObjectType.cdecType)
            aER.ERust2 = syFunktionen.CheckDBNull(dr("ERust2"), enumObjectType.cdecType)
            aER.ERbrutto2 = syFunktionen.CheckDBNull(dr("ERbrutto2"), enumObjectType.cdecType)
            aER.ERfbUser2 = syFunktionen.CheckDBNull(dr("ERfbUser2"), enumObjectType.cstrType)
            aER.ERfbDatum2 = syFunktionen.CheckDBNull(dr("ERfbDatum2"), enumObjectType.cdatType)
            aER.ERgeprueft = syFunktionen.CheckDBNull(dr("ERgeprueft"), enumObjectType.cstrType)
            aER.ERgeprueftam = syFunktionen.CheckDBNull(dr("ERgeprueftam"), enumObjectType.cdatType)
            aER.ERrueckbehalt = syFunktionen.CheckDBNull(dr("ERrueckbehalt"), enumObjectType.cdecType)
            aER.ERverrechnbetr = syFunktionen.CheckDBNull(dr("ERverrechnbetr"), enumObjectType.cdecType)
            aER.ERverrechnwv = syFunktionen.CheckDBNull(dr("ERverrechnwv"), enumObjectType.clngType)
            aER.ERverrechnad = syFunktionen.CheckDBNull(dr("ERverrechnad"), enumObjectType.clngType)
            aER.ERverrechnBem = syFunktionen.CheckDBNull(dr("ERverrechnBem"), enumObjectType.cstrType)
            aER.ERnetto3 = syFunktionen.CheckDBNull(dr("ERnetto3"), enumObjectType.cdecType)
            aER.ERust3 = syFunktionen.CheckDBNull(dr("ERust3"), enumObjectType.cdecType)
            aER.ERbrutto3 = syFunktionen.CheckDBNull(dr("ERbrutto3"), enumObjectType.cdecType)
            aER.ERnetto4 = syFunktionen.CheckDBNull(dr("ERnetto4"), enumObjectType.cdecType)
            aER.ERust4 = syFunktionen.CheckDBNull(dr("ERust4"), enumObjectType.cdecType)
            aER.ERbrutto4 = syFunktionen.CheckDBNull(dr("ERbrutto4"), enumObjectType.cdecType)
            aER.ERnetto5 = syFunktionen.CheckDBNull(dr("ERnetto5"), enumObjectType.cdecType)
            aER.ERust5 = syFunktionen.CheckDBNull(dr("ERust5"), enumObjectType.cdecType)
            aER.ERbrutto5 = syFunktionen.CheckDBNull(dr("ERbrutto5"), enumObjectType.cdecType)
            aER.ERnetto6 = syFunktionen.CheckDBNull(dr("ERnetto6"), enumObjectType.cdecType)
            aER.ERust6 = syFunktionen.CheckDBNull(dr("ERust6"), enumObjectType.cdecType)
            aER.ERbrutto6 = syFunktionen.CheckDBNull(dr("ERbrutto6"), enumObjectType.cdecType)
            aER.ERnetto7 = syFunktionen.CheckDBNull(dr("ERnetto7"), enumObjectType.cdecType)
            aER.ERust7 = syFunktionen.CheckDBNull(dr("ERust7"), enumObjectType.cdecType)
            aER.ERbrutto7 = syFunktionen.CheckDBNull(dr("ERbrutto7"), enumObjectType.cdecType)
            aER.ERzahlbetrag = syFunktionen.CheckDBNull(dr("ERzahlbetrag"), enumObjectType.cdecType)
            aER.ERdatbezahlt = syFunktionen.CheckDBNull(dr("ERdatbezahlt"), enumObjectType.cdatType)
            aER.ERbemerkung = syFunktionen.CheckDBNull(dr("ERbemerkung"), enumObjectType.cstrType)
            aER.ERgfnummer = syFunktionen.CheckDBNull(dr("ERgfnummer"), enumObjectType.clngType)
            aER.ERgfnrpos = syFunktionen.CheckDBNull(dr("ERgfnrpos"), enumObjectType.clngType)
            aER.ERstoreid = syFunktionen.CheckDBNull(dr("ERstoreid"), enumObjectType.clngType)
            aER.ERgfnummer2 = syFunktionen.CheckDBNull(dr("ERgfnummer2"), enumObjectType.clngType)
            aER.ERgfnrpos2 = syFunktionen.CheckDBNull(dr("ERgfnrpos2"), enumObjectType.clngType)
            aER.ERstoreid2 = syFunktionen.CheckDBNull(dr("ERstoreid2"), enumObjectType.clngType)
            aER.ERstatus = syFunktionen.CheckDBNull(dr("ERstatus"), enumObjectType.cstrType)
            aER.EReindat = syFunktionen.CheckDBNull(dr("EReindat"), enumObjectType.cdatType)
            aER.ERbuchmon = syFunktionen.CheckDBNull(dr("ERbuchmon"), enumObjectType.cdatType)
            aER.ERfreidat = syFunktionen.CheckDBNull(dr("ERfreidat"), enumObjectType.cdatType)
            aER.ERfreivon = syFunktionen.CheckDBNull(dr("ERfreivon"), enumObjectType.cstrType)
            aER.ERdgnrchk = syFunktionen.CheckDBNull(dr("ERdgnrchk"), enumObjectType.cstrType)
            aER.ERwcode = syFunktionen.CheckDBNull(dr("ERwcode"), enumObjectType.cstrType)
            aER.ERwkurs = syFunktionen.CheckDBNull(dr("ERwkurs"), enumObjectType.cdecType)
            aER.ERprfrist = syFunktionen.CheckDBNull(dr("ERprfrist"), enumObjectType.clngType)

            aER.ERebStatus = syFunktionen.CheckDBNull(dr("ERebStatus"), enumObjectType.cstrType)
            aER.ERebDatum = syFunktionen.CheckDBNull(dr("ERebDatum"), enumObjectType.cdatType)
            aER.ERfbStatus = syFunktionen.CheckDBNull(dr("ERfbStatus"), enumObjectType.cstrType)
            aER.ERfbDatum = syFunktionen.CheckDBNull(dr("ERfbDatum"), enumObjectType.cdatType)
            aER.ERfbUser = syFunktionen.CheckDBNull(dr("ERfbUser"), enumObjectType.cstrType)
            aER.ERrevCharge = syFunktionen.CheckDBNull(dr("ERrevCharge"), enumObjectType.cstrType)
            aER.ERbuchkz = syFunktionen.CheckDBNull(dr("ERbuchkz"), enumObjectType.cstrType)
            ' The column is ERbezahlt, while the property is spelled Erbezahlt. Visual Basic names
            ' are case-insensitive, so this assigns the same member that other code may write with
            ' either casing. The value is converted as a Boolean.
            aER.Erbezahlt = syFunktionen.CheckDBNull(dr("ERbezahlt"), enumObjectType.cboolType)
            aER.ERzavis = syFunktionen.CheckDBNull(dr("ERzavis"), enumObjectType.cstrType)

            aER.ER1net = syFunktionen.CheckDBNull(dr("ER1net"), enumObjectType.cdecType)
            aER.ER2net = syFunktionen.CheckDBNull(dr("ER2net"), enumObjectType.cdecType)
            aER.ER1ust = syFunktionen.CheckDBNull(dr("ER1ust"), enumObjectType.cdecType)
            aER.ER2ust = syFunktionen.CheckDBNull(dr("ER2ust"), enumObjectType.cdecType)
            ' This amount is converted with cdblType, unlike the surrounding amounts, which use
            ' cdecType. Its precision therefore follows Double, not Decimal.
            aER.ERustfikt = syFunktionen.CheckDBNull(dr("ERustfikt"), enumObjectType.cdblType)
            aER.ERnavs = syFunktionen.CheckDBNull(dr("ERnavs"), enumObjectType.cdecType)
            aER.ERrrBrutto = syFunktionen.CheckDBNull(dr("ERrrBrutto"), enumObjectType.cdecType)
            aER.ERrlNetto = syFunktionen.CheckDBNull(dr("ERrlNetto"), enumObjectType.cdecType)
            aER.ERrlUst = syFunktionen.CheckDBNull(dr("ERrlUst"), enumObjectType.cdecType)
            aER.ERrlBrutto = syFunktionen.CheckDBNull(dr("ERrlBrutto"), enumObjectType.cdecType)
            aER.ERskNetto = syFunktionen.CheckDBNull(dr("ERskNetto"), enumObjectType.cdecType)
            aER.ERskUst = syFunktionen.CheckDBNull(dr("ERskUst"), enumObjectType.cdecType)
            aER.ERskBrutto = syFunktionen.CheckDBNull(dr("ERskBrutto"), enumObjectType.cdecType)
            aER.ERhrBrutto = syFunktionen.CheckDBNull(dr("ERhrBrutto"), enumObjectType.cdecType)

            aER.ERarknr = syFunktionen.CheckDBNull(dr("ERarknr"), enumObjectType.clngType)

            aER.ERloek = syFunktionen.CheckDBNull(dr("ERloek"), enumObjectType.cstrType)
            aER.ERaeda = syFunktionen.CheckDBNull(dr("ERaeda"), enumObjectType.cdatType)
            aER.ERaeuser = syFunktionen.CheckDBNull(dr("ERaeuser"), enumObjectType.cstrType)
            aER.ERerda = syFunktionen.CheckDBNull(dr("ERerda"), enumObjectType.cdatType)
            aER.EReruser = syFunktionen.CheckDBNull(dr("EReruser"), enumObjectType.cstrType)
            ' The underscore-prefixed properties take columns from the joined tables, not from ER.
            ' For ER rows without a match they receive whatever CheckDBNull returns for NULL.
            aER._ADsube = syFunktionen.CheckDBNull(dr("ADsube"), enumObjectType.cstrType)
            aER._GEWbezeichnung = syFunktionen.CheckDBNull(dr("GEWbezeichnung"), enumObjectType.cstrType)
            aER._GEWnummer = syFunktionen.CheckDBNull(dr("GEWnummer"), enumObjectType.cstrType)
            aER._PJname = syFunktionen.CheckDBNull(dr("PJname"), enumObjectType.cstrType)
            aER._PJkurzzeichen = syFunktionen.CheckDBNull(dr("PJkurzzeichen"), enumObjectType.cstrType)
            aER._PJbereich = syFunktionen.CheckDBNull(dr("PJbereich"), enumObjectType.cstrType)
            aER._PJmandant = syFunktionen.CheckDBNull(dr("PJmandant"), enumObjectType.cstrType)

            ' These contract values come from WVERTRAG via ERwvnr. They include the two
            ' differences computed in the SELECT under the aliases WVoffenbrutto and WVoffennetto.
            aER._WVhaftrl = syFunktionen.CheckDBNull(dr("WVhaftrl"), enumObjectType.cdecType)
            aER._WVhaftrlbez = syFunktionen.CheckDBNull(dr("WVhaftrlbez"), enumObjectType.cstrType)
            aER._WVustproz = syFunktionen.CheckDBNull(dr("WVustproz"), enumObjectType.cdecType)
            aER._WVeinbehalte = syFunktionen.CheckDBNull(dr("WVeinbehalte"), enumObjectType.cdecType)
            aER._WVoffenbrutto = syFunktionen.CheckDBNull(dr("WVoffenbrutto"), enumObjectType.cdecType)
            aER._WVoffennetto = syFunktionen.CheckDBNull(dr("WVoffennetto"), enumObjectType.cdecType)
            ' ELOid is read as a string. When ER_ELO has no row for this invoice position, the
            ' LEFT JOIN gives NULL here.
            aER._ELOid = syFunktionen.CheckDBNull(dr("ELOid"), enumObjectType.cstrType)

            ' Key is the running row number, not any ER column. A repeated ER row caused by
            ' multiple join matches therefore still gets its own entry.
            lstER.Add(lCount, aER)
        Loop

        ' Closing the reader frees gCnn for the next command. This step is only reached when the
        ' whole result set was read without error.
        dr.Close()
        ' Leaves before the label, so a successful load does not fall into the error handler
        ' below.
        Exit Sub

' Error handler for the whole method. It reports the error and returns normally, so the caller
' gets no exception and must check Count_ER to see what was loaded.
L0:
        ' Shows the error number and description in a modal box. Both loaders use the same title
        ' text, so the message does not tell which of the two failed.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER")
        ' dr is still Nothing when the error happened before ExecuteReader returned, for example
        ' in the where-clause helper or the command itself. That is why the reader is closed only
        ' if it exists.
        If Not dr Is Nothing Then dr.Close()
    End Sub

    ''' <summary>
    ''' Loads the same kind of ER list as Load_ER_Liste, but with a different join set. Only ADRESSE
    ''' and PROJEKT are joined, and their bank details are read as well. The where clause is used
    ''' exactly as passed, since there is no project-check option. Properties this method does not
    ''' assign stay as the new ER object has them. These include ERarknr and the trade, contract and
    ''' ELO values.
    ''' </summary>
    Public Sub Load_ER_ListeEB(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim aER As ER
        Dim aSQL As String
        Dim cCMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim lCount As Long

        ' As in the other loader, the previous contents are dropped before querying. An error
        ' therefore leaves either an empty list or only the rows read before it.
        lstER.Clear()
        On Error GoTo L0

        ' gSQLlimit again goes right after SELECT. The address and project columns requested here
        ' are the ones mapped to underscore-prefixed properties in the loop.
        aSQL = "SELECT " & gSQLlimit & " ADRESSE.ADsube, ADRESSE.ADznf1, ADRESSE.ADvnf2, ADRESSE.ADbank, ADRESSE.ADbankblz, ADRESSE.ADbankbic, ADRESSE.ADbankiban, ADRESSE.ADbankkonto, " & _
                " ER.*, " & _
                " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, PROJEKT.PJmandant, PROJEKT.PJbank, PROJEKT.PJbankblz, PROJEKT.PJbankbic, PROJEKT.PJbankiban, PROJEKT.PJbankkonto, PROJEKT.PJbankwortlaut " & _
                " FROM "

        ' Only two LEFT JOINs, so every ER row that matches gSQLwhere appears once. Address and
        ' project columns are NULL when no partner row exists. gSQLwhere follows the closing join
        ' parenthesis directly and must begin with its own keyword.
        aSQL = aSQL & "((ER LEFT JOIN ADRESSE ON ER.ERadnr = ADRESSE.ADadnr) LEFT JOIN PROJEKT on ER.ERprojektnr = PROJEKT.PJprojektnr) " & gSQLwhere
        cCMD = New OleDbCommand(aSQL, gCnn)
        dr = cCMD.ExecuteReader()

        ' Same forward-only pass as in Load_ER_Liste. Each row becomes one ER keyed by its 1-based
        ' position in the result.
        Do While dr.Read()
            lCount = lCount + 1

            aER = New ER()
            aER.ERwvnr = syFunktionen.CheckDBNull(dr("ERwvnr"), enumObjectType.clngType)
            aER.ERposnr = syFunktionen.CheckDBNull(dr("ERposnr"), enumObjectType.clngType)
            aER.ERprojektnr = syFunktionen.CheckDBNull(dr("ERprojektnr"), enumObjectType.clngType)
            aER.ERbaulos = syFunktionen.CheckDBNull(dr("ERbaulos"), enumObjectType.cstrType)
            aER.ERgewgruppe = syFunktionen.CheckDBNull(dr("ERgewgruppe"), enumObjectType.cstrType)
            aER.ERgewerknr = syFunktionen.CheckDBNull(dr("ERgewerknr"), enumObjectType.cstrType)
            aER.ERprojektlfd = syFunktionen.CheckDBNull(dr("ERprojektlfd"), enumObjectType.clngType)
            aER.ERadnr = syFunktionen.CheckDBNull(dr("ERadnr"), enumObjectType.clngType)
            aER.ERrechnungsart = syFunktionen.CheckDBNull(dr("ERrechnungsart"), enumObjectType.cstrType)
            aER.EReavorlagennr = syFunktionen.CheckDBNull(dr("EReavorlagennr"), enumObjectType.cstrType)
            aER.ERerechnungsnr = syFunktionen.CheckDBNull(dr("ERerechnungsnr"), enumObjectType.cstrType)
            aER.ERdatum = syFunktionen.CheckDBNull(dr("ERdatum"), enumObjectType.cdatType)
            aER.ERnetto = syFunktionen.CheckDBNull(dr("ERnetto"), enumObjectType.cdecType) 'Pos netto
            aER.ERustproz = syFunktionen.CheckDBNull(dr("ERustproz"), enumObjectType.cdecType)
            aER.ERust = syFunktionen.CheckDBNull(dr("ERust"), enumObjectType.cdecType)
            aER.ERbrutto = syFunktionen.CheckDBNull(dr("ERbrutto"), enumObjectType.cdecType)
            aER.ERskontotage1 = syFunktionen.CheckDBNull(dr("ERskontotage1"), enumObjectType.clngType)
            aER.ERskonto1 = syFunktionen.CheckDBNull(dr("ERskonto1"), enumObjectType.cdecType)
            aER.ERskontotage2 = syFunktionen.CheckDBNull(dr("ERskontotage2"), enumObjectType.clngType)
            aER.ERskonto2 = syFunktionen.CheckDBNull(dr("ERskonto2"), enumObjectType.cdecType)
            aER.ERzahlziel = syFunktionen.CheckDBNull(dr("ERzahlziel"), enumObjectType.clngType)
            aER.ERfaellig = syFunktionen.CheckDBNull(dr("ERfaellig"), enumObjectType.cdatType)
            aER.ERfaellig2 = syFunktionen.CheckDBNull(dr("ERfaellig2"), enumObjectType.cdatType)
            aER.ERnetto2 = syFunktionen.CheckDBNull(dr("ERnetto2"), enumObjectType.cdecType)
            aER.ERust2 = syFunktionen.CheckDBNull(dr("ERust2"), enumObjectType.cdecType)
            aER.ERbrutto2 = syFunktionen.CheckDBNull(dr("ERbrutto2"), enumObjectType.cdecType)
            aER.ERfbUser2 = syFunktionen.CheckDBNull(dr("ERfbUser2"), enumObjectType.cstrType)
            aER.ERfbDatum2 = syFunktionen.CheckDBNull(dr("ERfbDatum2"), enumObjectType.cdatType)
            aER.ERgeprueft = syFunktionen.CheckDBNull(dr("ERgeprueft"), enumObjectType.cstrType)
            aER.ERgeprueftam = syFunktionen.CheckDBNull(dr("ERgeprueftam"), enumObjectType.cdatType)
            aER.ERrueckbehalt = syFunktionen.CheckDBNull(dr("ERrueckbehalt"), enumObjectType.cdecType)
            aER.ERverrechnbetr = syFunktionen.CheckDBNull(dr("ERverrechnbetr"), enumObjectType.cdecType)
            aER.ERverrechnwv = syFunktionen.CheckDBNull(dr("ERverrechnwv"), enumObjectType.clngType)
            aER.ERverrechnad = syFunktionen.CheckDBNull(dr("ERverrechnad"), enumObjectType.clngType)
            aER.ERverrechnBem = syFunktionen.CheckDBNull(dr("ERverrechnBem"), enumObjectType.cstrType)
            aER.ERnetto3 = syFunktionen.CheckDBNull(dr("ERnetto3"), enumObjectType.cdecType)
            aER.ERust3 = syFunktionen.CheckDBNull(dr("ERust3"), enumObjectType.cdecType)
            aER.ERbrutto3 = syFunktionen.CheckDBNull(dr("ERbrutto3"), enumObjectType.cdecType)
            aER.ERnetto4 = syFunktionen.CheckDBNull(dr("ERnetto4"), enumObjectType.cdecType)
            aER.ERust4 = syFunktionen.CheckDBNull(dr("ERust4"), enumObjectType.cdecType)
            aER.ERbrutto4 = syFunktionen.CheckDBNull(dr("ERbrutto4"), enumObjectType.cdecType)
            aER.ERnetto5 = syFunktionen.CheckDBNull(dr("ERnetto5"), enumObjectType.cdecType)
            aER.ERust5 = syFunktionen.CheckDBNull(dr("ERust5"), enumObjectType.cdecType)
            aER.ERbrutto5 = syFunktionen.CheckDBNull(dr("ERbrutto5"), enumObjectType.cdecType)
            aER.ERnetto6 = syFunktionen.CheckDBNull(dr("ERnetto6"), enumObjectType.cdecType)
            aER.ERust6 = syFunktionen.CheckDBNull(dr("ERust6"), enumObjectType.cdecType)
            ' ERnetto7 to ERbrutto7 are read before ERbrutto6. Because each value is fetched by
            ' column name, this order has no effect on the result.
            aER.ERnetto7 = syFunktionen.CheckDBNull(dr("ERnetto7"), enumObjectType.cdecType)
            aER.ERust7 = syFunktionen.CheckDBNull(dr("ERust7"), enumObjectType.cdecType)
            aER.ERbrutto7 = syFunktionen.CheckDBNull(dr("ERbrutto7"), enumObjectType.cdecType)
            aER.ERbrutto6 = syFunktionen.CheckDBNull(dr("ERbrutto6"), enumObjectType.cdecType)
            aER.ERzahlbetrag = syFunktionen.CheckDBNull(dr("ERzahlbetrag"), enumObjectType.cdecType)
            aER.ERdatbezahlt = syFunktionen.CheckDBNull(dr("ERdatbezahlt"), enumObjectType.cdatType)
            aER.ERbemerkung = syFunktionen.CheckDBNull(dr("ERbemerkung"), enumObjectType.cstrType)
            aER.ERgfnummer = syFunktionen.CheckDBNull(dr("ERgfnummer"), enumObjectType.clngType)
            aER.ERgfnrpos = syFunktionen.CheckDBNull(dr("ERgfnrpos"), enumObjectType.clngType)
            aER.ERstoreid = syFunktionen.CheckDBNull(dr("ERstoreid"), enumObjectType.clngType)
            aER.ERgfnummer2 = syFunktionen.CheckDBNull(dr("ERgfnummer2"), enumObjectType.clngType)
            aER.ERgfnrpos2 = syFunktionen.CheckDBNull(dr("ERgfnrpos2"), enumObjectType.clngType)
            aER.ERstoreid2 = syFunktionen.CheckDBNull(dr("ERstoreid2"), enumObjectType.clngType)
            aER.ERstatus = syFunktionen.CheckDBNull(dr("ERstatus"), enumObjectType.cstrType)
            aER.EReindat = syFunktionen.CheckDBNull(dr("EReindat"), enumObjectType.cdatType)
            aER.ERbuchmon = syFunktionen.CheckDBNull(dr("ERbuchmon"), enumObjectType.cdatType)
            aER.ERfreidat = syFunktionen.CheckDBNull(dr("ERfreidat"), enumObjectType.cdatType)
            aER.ERfreivon = syFunktionen.CheckDBNull(dr("ERfreivon"), enumObjectType.cstrType)
            aER.ERdgnrchk = syFunktionen.CheckDBNull(dr("ERdgnrchk"), enumObjectType.cstrType)
            aER.ERwcode = syFunktionen.CheckDBNull(dr("ERwcode"), enumObjectType.cstrType)
            aER.ERwkurs = syFunktionen.CheckDBNull(dr("ERwkurs"), enumObjectType.cdecType)
            aER.ERprfrist = syFunktionen.CheckDBNull(dr("ERprfrist"), enumObjectType.clngType)

            aER.ERebStatus = syFunktionen.CheckDBNull(dr("ERebStatus"), enumObjectType.cstrType)
            aER.ERebDatum = syFunktionen.CheckDBNull(dr("ERebDatum"), enumObjectType.cdatType)
            aER.ERfbStatus = syFunktionen.CheckDBNull(dr("ERfbStatus"), enumObjectType.cstrType)
            aER.ERfbDatum = syFunktionen.CheckDBNull(dr("ERfbDatum"), enumObjectType.cdatType)
            aER.ERfbUser = syFunktionen.CheckDBNull(dr("ERfbUser"), enumObjectType.cstrType)
            aER.ERrevCharge = syFunktionen.CheckDBNull(dr("ERrevCharge"), enumObjectType.cstrType)
            aER.ERbuchkz = syFunktionen.CheckDBNull(dr("ERbuchkz"), enumObjectType.cstrType)
            aER.Erbezahlt = syFunktionen.CheckDBNull(dr("ERbezahlt"), enumObjectType.cboolType)
            aER.ERzavis = syFunktionen.CheckDBNull(dr("ERzavis"), enumObjectType.cstrType)

            aER.ER1net = syFunktionen.CheckDBNull(dr("ER1net"), enumObjectType.cdecType)
            aER.ER2net = syFunktionen.CheckDBNull(dr("ER2net"), enumObjectType.cdecType)
            aER.ER1ust = syFunktionen.CheckDBNull(dr("ER1ust"), enumObjectType.cdecType)
            aER.ER2ust = syFunktionen.CheckDBNull(dr("ER2ust"), enumObjectType.cdecType)
            aER.ERustfikt = syFunktionen.CheckDBNull(dr("ERustfikt"), enumObjectType.cdblType)
            aER.ERnavs = syFunktionen.CheckDBNull(dr("ERnavs"), enumObjectType.cdecType)
            aER.ERrrBrutto = syFunktionen.CheckDBNull(dr("ERrrBrutto"), enumObjectType.cdecType)
            aER.ERrlNetto = syFunktionen.CheckDBNull(dr("ERrlNetto"), enumObjectType.cdecType)
            aER.ERrlUst = syFunktionen.CheckDBNull(dr("ERrlUst"), enumObjectType.cdecType)
            aER.ERrlBrutto = syFunktionen.CheckDBNull(dr("ERrlBrutto"), enumObjectType.cdecType)
            aER.ERskNetto = syFunktionen.CheckDBNull(dr("ERskNetto"), enumObjectType.cdecType)
            aER.ERskUst = syFunktionen.CheckDBNull(dr("ERskUst"), enumObjectType.cdecType)
            aER.ERskBrutto = syFunktionen.CheckDBNull(dr("ERskBrutto"), enumObjectType.cdecType)
            aER.ERhrBrutto = syFunktionen.CheckDBNull(dr("ERhrBrutto"), enumObjectType.cdecType)

            ' The audit columns follow directly after the amounts. ERarknr, which Load_ER_Liste
            ' reads at this point, is not read in this method.
            aER.ERloek = syFunktionen.CheckDBNull(dr("ERloek"), enumObjectType.cstrType)
            aER.ERaeda = syFunktionen.CheckDBNull(dr("ERaeda"), enumObjectType.cdatType)
            aER.ERaeuser = syFunktionen.CheckDBNull(dr("ERaeuser"), enumObjectType.cstrType)
            aER.ERerda = syFunktionen.CheckDBNull(dr("ERerda"), enumObjectType.cdatType)
            aER.EReruser = syFunktionen.CheckDBNull(dr("EReruser"), enumObjectType.cstrType)

            ' Both the supplier address and the project carry bank name, sort code, BIC, account
            ' and IBAN, and all of them are stored on the ER. PJbankwortlaut is read only from the
            ' project.
            aER._ADsube = syFunktionen.CheckDBNull(dr("ADsube"), enumObjectType.cstrType)
            aER._ADznf1 = syFunktionen.CheckDBNull(dr("ADznf1"), enumObjectType.cstrType)
            aER._ADvnf2 = syFunktionen.CheckDBNull(dr("ADvnf2"), enumObjectType.cstrType)
            aER._ADbank = syFunktionen.CheckDBNull(dr("ADbank"), enumObjectType.cstrType)
            aER._ADbankblz = syFunktionen.CheckDBNull(dr("ADbankblz"), enumObjectType.cstrType)
            aER._ADbankbic = syFunktionen.CheckDBNull(dr("ADbankbic"), enumObjectType.cstrType)
            aER._ADbankkonto = syFunktionen.CheckDBNull(dr("ADbankkonto"), enumObjectType.cstrType)
            aER._ADbankiban = syFunktionen.CheckDBNull(dr("ADbankiban"), enumObjectType.cstrType)
            aER._PJmandant = syFunktionen.CheckDBNull(dr("PJmandant"), enumObjectType.cstrType)
            aER._PJname = syFunktionen.CheckDBNull(dr("PJname"), enumObjectType.cstrType)
            aER._PJkurzzeichen = syFunktionen.CheckDBNull(dr("PJkurzzeichen"), enumObjectType.cstrType)
            aER._PJbereich = syFunktionen.CheckDBNull(dr("PJbereich"), enumObjectType.cstrType)
            aER._PJbank = syFunktionen.CheckDBNull(dr("PJbank"), enumObjectType.cstrType)
            aER._PJbankblz = syFunktionen.CheckDBNull(dr("PJbankblz"), enumObjectType.cstrType)
            aER._PJbankbic = syFunktionen.CheckDBNull(dr("PJbankbic"), enumObjectType.cstrType)
            aER._PJbankkonto = syFunktionen.CheckDBNull(dr("PJbankkonto"), enumObjectType.cstrType)
            aER._PJbankiban = syFunktionen.CheckDBNull(dr("PJbankiban"), enumObjectType.cstrType)
            aER._PJbankwortlaut = syFunktionen.CheckDBNull(dr("PJbankwortlaut"), enumObjectType.cstrType)

            ' Keyed the same way as in Load_ER_Liste, so Get_ER and Count_ER behave identically
            ' whichever loader filled the list.
            lstER.Add(lCount, aER)
        Loop

        dr.Close()
        Exit Sub

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER")
        ' Same handling as in Load_ER_Liste. The reader is closed only if ExecuteReader returned
        ' before the failure, and the method returns without rethrowing.
        If Not dr Is Nothing Then dr.Close()
    End Sub
#End Region

#Region "Get_ER"
    ''' <summary>
    ''' Looks up an entry by the row number assigned during loading, 1 for the first row read. The
    ''' argument is matched against those counter keys, not against ERwvnr values. After loading
    ''' three rows, passing 2 returns the second row read.
    ''' </summary>
    Public Function Get_ER(ByVal mERwvnr As Long) As ER
        Dim aER As ER

        Try
            ' SortedList.Item returns Nothing for a key that is not present, so a number outside 1
            ' to Count_ER gives Nothing. The Long argument is compared with the Long keys stored
            ' by the loaders.
            aER = CType(lstER.Item(mERwvnr), ER)
        Catch
            ' Any exception from the lookup or the cast is also turned into Nothing. Callers must
            ' therefore test the result for Nothing rather than expect an error.
            aER = Nothing
        End Try

        Return aER
    End Function
#End Region

#Region "Count_ER"
    ''' <summary>
    ''' Number of entries from the most recent load. This is 0 before any load or after a query that
    ''' returned no rows. After a load that failed midway, it is the count of rows read before the
    ''' error.
    ''' </summary>
    Public Property Count_ER() As Long
        Get
            Return lstER.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
#End Region
End Class
