Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.SqlClient
Public Class TOP_STATUSListe
    Dim lstTOP_STATUS As SortedList
    Public Sub New()

        lstTOP_STATUS = New SortedList

    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch on every call. gSQLlimit is inserted straight after SELECT
    ''' and gSQLwhere is appended after the last join, so gSQLwhere must begin with its own keyword
    ''' (WHERE, ORDER BY and so on). An empty gSQLwhere runs no query at all. When nConnection is
    ''' omitted, the shared gCnn connection is used.
    ''' </summary>
    Sub Load_TOP_STATUS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nConnection As OleDb.OleDbConnection = Nothing)
        Dim eCount As Long
        ' Clearing comes before the empty-filter check, so a call with gSQLwhere = "" leaves an
        ' empty list rather than the rows of the previous load.
        lstTOP_STATUS.Clear()
        If gSQLwhere = "" Then
            Exit Sub
        End If
        ' From here on, any runtime error jumps to FehlerTroub. Rows added before the failure stay
        ' in the list, so a failed load can leave a partial result.
        On Error GoTo FehlerTroub
        Dim lTOP_STATUS As TOP_STATUS
        ' The LEFT JOINs keep every TOP_STATUS row that matches the filter, even when no address,
        ' project, unit or contract row matches. In that case the joined columns come back as
        ' database nulls and go through CheckDBNull like every other column. The VIP subquery
        ' looks at the row's address and returns at most one group name containing VIP. The group
        ' must either apply to all projects (GRMprojektnr = 0) or to the row's own project, and
        ' the subquery yields NULL when no such group exists.
        Dim asql As String = "SELECT " & gSQLlimit & " TOP_STATUS.*,  " &
                                              "ADRESSE.ADsube, ADRESSE.ADzuskennz, ADRESSE.ADnomail, " &
                                              " ADRESSE.ADanrede, ADRESSE.ADtitel, ADRESSE.ADznf1, ADRESSE.ADvnf2, ADRESSE.ADstrasse, ADRESSE.ADland, ADRESSE.ADplz, ADRESSE.ADort, " &
                                              " ADRESSE.ADtelp, ADRESSE.ADfaxp, ADRESSE.ADtelf, ADRESSE.ADfaxf, ADRESSE.ADmobil1, ADRESSE.ADmobil2, ADRESSE.ADsprache, ADRESSE.ADgebdatum, " &
                                              " ADRESSE.ADemail, ADRESSE.ADquelle, ADRESSE.ADzustaendig, ADRESSE.ADerda, ADRESSE.ADeruser, ADRESSE.ADaeda, ADRESSE.ADaeuser, " &
                                              " TOPS.TOPbaulos, TOPS.TOPvkpreisbrutto, TOPS.TOPvkISTbrutto, TOPS.TOPvkpreisnetto, TOPS.TOPvkISTnetto, TOPS.TOPnutzflaeche, TOPzimmer, TOPeinheitenart, " &
                                              " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, " &
                                              " KVERTRAG.KVKunterschrift, KVERTRAG.KVKsteuertyp, " &
                                              " (SELECT TOP 1 GRMgruppe FROM GRUPPE_MBR WHERE GRMadnr = TSTadnr and GRMgruppe like '%VIP%' and (GRMprojektnr=0 or GRMprojektnr=TSTprojektnr)) as VIP  " &
                                             "FROM ((( TOP_STATUS LEFT JOIN PROJEKT on TOP_STATUS.TSTprojektnr = PROJEKT.PJprojektnr)             " &
                                                      "LEFT JOIN ADRESSE on TOP_STATUS.TSTadnr = ADRESSE.ADadnr)             " &
                                                      "LEFT JOIN TOPS on TOP_STATUS.TSTprojektnr = TOPS.TOPprojektnr AND TOP_STATUS.TSTeinheitennr = TOPS.TOPeinheitennr)             " &
                                                      "LEFT JOIN KVERTRAG on TOP_STATUS.TSTvertragsnr = KVERTRAG.KVKvertragsnr " &
                                              gSQLwhere

        Dim aoleCommand As OleDb.OleDbCommand
        Dim aoleReader As OleDb.OleDbDataReader


        ' The command runs on the caller's connection when one is given, for example one already
        ' used for other work, and otherwise on the global gCnn.
        If nConnection Is Nothing Then
            aoleCommand = New OleDb.OleDbCommand(asql, gCnn)
        Else
            aoleCommand = New OleDb.OleDbCommand(asql, nConnection)
        End If

        aoleReader = aoleCommand.ExecuteReader

        While aoleReader.Read
            ' eCount starts at 0 (the Long default), so the first row read gets key 1, the second
            ' key 2, and so on. The keys therefore follow the reader's row order, which is the
            ' ORDER BY given in gSQLwhere, if any.
            eCount = eCount + 1
            lTOP_STATUS = New TOP_STATUS
            ' Each column is converted by CheckDBNull to the type the matching TOP_STATUS member
            ' expects. The TST columns come from TOP_STATUS.*.
            lTOP_STATUS.TSTprojektnr = CheckDBNull(aoleReader.Item("TSTprojektnr"), enumObjectType.TypeLong)
            lTOP_STATUS.TSTeinheitennr = CheckDBNull(aoleReader.Item("TSTeinheitennr"), enumObjectType.TypeString)
            lTOP_STATUS.TSTadnr = CheckDBNull(aoleReader.Item("TSTadnr"), enumObjectType.TypeLong)
            lTOP_STATUS.TSTvkstatus = CheckDBNull(aoleReader.Item("TSTvkstatus"), enumObjectType.TypeString)
            lTOP_STATUS.TSTvkstatusEH = CheckDBNull(aoleReader.Item("TSTvkstatusEH"), enumObjectType.TypeString)
            lTOP_STATUS.TSTbindung = CheckDBNull(aoleReader.Item("TSTbindung"), enumObjectType.TypeString)
            lTOP_STATUS.TSTbonitaet = CheckDBNull(aoleReader.Item("TSTbonitaet"), enumObjectType.TypeString)
            lTOP_STATUS.TSTbemerkung = CheckDBNull(aoleReader.Item("TSTbemerkung"), enumObjectType.TypeString)
            lTOP_STATUS.TSTvertragsnr = CheckDBNull(aoleReader.Item("TSTvertragsnr"), enumObjectType.TypeLong)
            lTOP_STATUS.TSTerstdat = CheckDBNull(aoleReader.Item("TSTerstdat"), enumObjectType.TypeDate)
            lTOP_STATUS.TSTresdat = CheckDBNull(aoleReader.Item("TSTresdat"), enumObjectType.TypeDate)
            lTOP_STATUS.TSTloek = CheckDBNull(aoleReader.Item("TSTloek"), enumObjectType.TypeString)
            lTOP_STATUS.TSTaeda = CheckDBNull(aoleReader.Item("TSTaeda"), enumObjectType.TypeDate)
            lTOP_STATUS.TSTaeuser = CheckDBNull(aoleReader.Item("TSTaeuser"), enumObjectType.TypeString)
            lTOP_STATUS.TSTerda = CheckDBNull(aoleReader.Item("TSTerda"), enumObjectType.TypeDate)
            lTOP_STATUS.TSTeruser = CheckDBNull(aoleReader.Item("TSTeruser"), enumObjectType.TypeString)

            ' The underscore members carry the joined address, project, unit and contract data
            ' next to the status row, so callers need no second lookup.
            lTOP_STATUS._ADsube = CheckDBNull(aoleReader.Item("ADsube"), enumObjectType.TypeString)
            lTOP_STATUS._ADzuskennz = CheckDBNull(aoleReader.Item("ADzuskennz"), enumObjectType.TypeString)
            lTOP_STATUS._ADnomail = CheckDBNull(aoleReader.Item("ADnomail"), enumObjectType.TypeInteger)
            lTOP_STATUS._ADsprache = CheckDBNull(aoleReader.Item("ADsprache"), enumObjectType.TypeString)
            lTOP_STATUS._ADanrede = CheckDBNull(aoleReader.Item("ADanrede"), enumObjectType.TypeString)
            lTOP_STATUS._ADtitel = CheckDBNull(aoleReader.Item("ADtitel"), enumObjectType.TypeString)
            lTOP_STATUS._ADznf1 = CheckDBNull(aoleReader.Item("ADznf1"), enumObjectType.TypeString)
            lTOP_STATUS._ADvnf2 = CheckDBNull(aoleReader.Item("ADvnf2"), enumObjectType.TypeString)
            lTOP_STATUS._ADstrasse = CheckDBNull(aoleReader.Item("ADstrasse"), enumObjectType.TypeString)
            lTOP_STATUS._ADland = CheckDBNull(aoleReader.Item("ADland"), enumObjectType.TypeString)
            lTOP_STATUS._ADplz = CheckDBNull(aoleReader.Item("ADplz"), enumObjectType.TypeString)
            lTOP_STATUS._ADort = CheckDBNull(aoleReader.Item("ADort"), enumObjectType.TypeString)
            lTOP_STATUS._ADtelp = CheckDBNull(aoleReader.Item("ADtelp"), enumObjectType.TypeString)
            lTOP_STATUS._ADfaxp = CheckDBNull(aoleReader.Item("ADfaxp"), enumObjectType.TypeString)
            lTOP_STATUS._ADtelf = CheckDBNull(aoleReader.Item("ADtelf"), enumObjectType.TypeString)
            lTOP_STATUS._ADfaxf = CheckDBNull(aoleReader.Item("ADfaxf"), enumObjectType.TypeString)
            lTOP_STATUS._ADmobil1 = CheckDBNull(aoleReader.Item("ADmobil1"), enumObjectType.TypeString)
            lTOP_STATUS._ADmobil2 = CheckDBNull(aoleReader.Item("ADmobil2"), enumObjectType.TypeString)
            lTOP_STATUS._ADemail = CheckDBNull(aoleReader.Item("ADemail"), enumObjectType.TypeString)
            lTOP_STATUS._ADquelle = CheckDBNull(aoleReader.Item("ADquelle"), enumObjectType.TypeString)
            lTOP_STATUS._ADzustaendig = CheckDBNull(aoleReader.Item("ADzustaendig"), enumObjectType.TypeString)
            lTOP_STATUS._ADgebdatum = CheckDBNull(aoleReader.Item("ADgebdatum"), enumObjectType.TypeDate)
            lTOP_STATUS._ADaeda = CheckDBNull(aoleReader.Item("ADaeda"), enumObjectType.TypeDate)
            lTOP_STATUS._ADaeuser = CheckDBNull(aoleReader.Item("ADaeuser"), enumObjectType.TypeString)
            lTOP_STATUS._ADerda = CheckDBNull(aoleReader.Item("ADerda"), enumObjectType.TypeDate)
            lTOP_STATUS._ADeruser = CheckDBNull(aoleReader.Item("ADeruser"), enumObjectType.TypeString)

            lTOP_STATUS._PJname = CheckDBNull(aoleReader.Item("PJname"), enumObjectType.TypeString)
            lTOP_STATUS._PJkurzzeichen = CheckDBNull(aoleReader.Item("PJkurzzeichen"), enumObjectType.TypeString)
            lTOP_STATUS._PJbereich = CheckDBNull(aoleReader.Item("PJbereich"), enumObjectType.TypeString)

            lTOP_STATUS._TOPvkpreisbrutto = CheckDBNull(aoleReader.Item("TOPvkpreisbrutto"), enumObjectType.TypeDecimal)
            lTOP_STATUS._TOPvkpreisnetto = CheckDBNull(aoleReader.Item("TOPvkpreisnetto"), enumObjectType.TypeDecimal)
            lTOP_STATUS._TOPvkISTbrutto = CheckDBNull(aoleReader.Item("TOPvkISTbrutto"), enumObjectType.TypeDecimal)
            lTOP_STATUS._TOPvkISTnetto = CheckDBNull(aoleReader.Item("TOPvkISTnetto"), enumObjectType.TypeDecimal)
            lTOP_STATUS._TOPnutzflaeche = CheckDBNull(aoleReader.Item("TOPnutzflaeche"), enumObjectType.TypeDecimal)
            lTOP_STATUS._TOPzimmer = CheckDBNull(aoleReader.Item("TOPzimmer"), enumObjectType.TypeDecimal)

            lTOP_STATUS._TOPeinheitenart = CheckDBNull(aoleReader.Item("TOPeinheitenart"), enumObjectType.TypeString)
            ' VIP holds the group name found by the subquery, or whatever CheckDBNull yields for
            ' NULL when the address is in no matching VIP group.
            lTOP_STATUS._VIP = CheckDBNull(aoleReader.Item("VIP"), enumObjectType.TypeString)


            ' An empty credit rating is stored as "0", so code reading TSTbonitaet after a load
            ' gets "0" instead of "" whenever the column was empty.
            If lTOP_STATUS.TSTbonitaet = "" Then
                lTOP_STATUS.TSTbonitaet = "0"
            End If
            ' Keys come from the running counter, so Add never meets a duplicate key, even when
            ' the query returns two rows for the same project and unit.
            lstTOP_STATUS.Add(eCount, lTOP_STATUS)
        End While


        ' On the normal path the reader is closed here, and the connection stays open for later
        ' commands.
        aoleReader.Close()

        Exit Sub
FehlerTroub:
        ' The reader is closed only if ExecuteReader got as far as creating it. The error is then
        ' shown to the user, and the method returns without raising it to the caller.
        If aoleReader IsNot Nothing AndAlso Not aoleReader.IsClosed Then aoleReader.Close()
        MsgBox(Err.Number.ToString & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_TOP_STATUS")
    End Sub
    ''' <summary>
    ''' The lookup key is the 1-based load counter from Load_TOP_STATUS_Liste, not a project number,
    ''' whatever the parameter is called. For example, 1 returns the first row loaded. A key that is
    ''' not present gives Nothing, and any exception during lookup also gives Nothing.
    ''' </summary>
    Public Function Get_TOP_STATUS(ByVal mTSTprojektnr As Long) As TOP_STATUS
        Try
            Get_TOP_STATUS = lstTOP_STATUS.Item(mTSTprojektnr)
        Catch
            Get_TOP_STATUS = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the number of rows from the last load. The setter ignores the value it is given.
    ''' </summary>
    Public Property Count_TOP_STATUS() As Long


        Get
            Return lstTOP_STATUS.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property


End Class
