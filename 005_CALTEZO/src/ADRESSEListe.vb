Imports GCON

''' <summary>
''' Holds one loaded set of address records in memory, keyed by load position; every Load method
''' empties the set first and then refills it from a query, and Get_ADRESSE and Count_ADRESSE read
''' from whatever the last load left behind.
''' </summary>
<System.Serializable()>
Public Class ADRESSEListe

    ''' <summary>
    ''' Keys are Long counters 1, 2, 3, … given in the order rows were read, and values are ADRESSE
    ''' objects. Because SortedList orders by key, enumerating it returns the records in read order.
    ''' </summary>
    Private lstADRESSE As New SortedList

    ''' <summary>
    ''' Loads addresses matching gSQLwhere through the shared connection gCnn. With a search date
    ''' after 1 Jan 1900, it keeps only addresses that have no TOP_STATUS or GFALL_VTL change on or
    ''' after that date. Otherwise it runs the plain query, which honours gSQLlimit.
    ''' </summary>
    Public Sub Load_ADRESSE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal xSuchen As Date = #1/1/1900#)


        Try

            Dim nADRESSE As ADRESSE
            Dim Counter As Long
            Dim ADRESSECommand As OleDb.OleDbCommand
            Dim ADRESSEDataReader As OleDb.OleDbDataReader

            ' The list is emptied before the empty-where check, so a call with no condition leaves
            ' an empty list rather than the previous results.
            lstADRESSE.Clear()

            ' An empty condition string ends the call with no query at all; the caller must supply
            ' at least a WHERE clause for anything to load.
            If gSQLwhere = "" Then Exit Sub

            Dim sSQL As String

            ' #12:00:00 AM# is the default Date value, so both an unset date and the parameter
            ' default 1/1/1900 take this unfiltered branch. For example, xSuchen = 1/1/1900 is
            ' below 1/2/1900, so the query without the TSTaeda/GFVaeda subqueries is built.
            If xSuchen = #12:00:00 AM# Or xSuchen < #1/2/1900# Then   'Achtung Datum in SQL geht erst ab 1.1.1753
                ' The "S" setting selects the query that uses STUFF and FOR XML PATH, which is SQL
                ' Server syntax; the other branch leaves out the Gruppen column entirely.
                If gDBsql = "S" Then
                    ' gSQLlimit goes directly after SELECT, e.g. "TOP 100", and gSQLwhere is
                    ' appended after the join. The self-join pulls the linked address whose number
                    ' sits in ADfadnr, and the AD1 aliases keep its columns apart from ADRESSE.*.
                    ' Gruppen joins group names with ' | ' and STUFF drops the first three
                    ' characters: groups A and B give " | A | B", which becomes "A | B".
                    sSQL = "SELECT " & gSQLlimit & " ADRESSE.*, " & _
                           " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                           " STUFF((SELECT ' | ' + GRPbezeichnung from GRUPPE_MBR left join GRUPPE on GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe where GRUPPE_MBR.GRMadnr = ADRESSE.ADadnr FOR XML PATH('')),1,3,'') as Gruppen, " & _
                           " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                           " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                           " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere
                Else
                    ' Same shape as the "S" query minus the Gruppen column, so later reads of
                    ' Gruppen fail here and are caught in the loop.
                    sSQL = "SELECT " & gSQLlimit & " ADRESSE.*, " & _
                           " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                           " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                           " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                           " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere
                End If

            Else


                ' In the date branches the SELECT starts with the date subqueries, so gSQLlimit is
                ' not used there.
                Dim datumString As String
                If gDBsql = "S" Then
                    ' SQL Server gets the date as a quoted string in the current culture's short
                    ' date pattern.
                    datumString = "'" & xSuchen.ToShortDateString & "'"
                    ' Each subquery returns a change date on or after the search date if one
                    ' exists for the address, else NULL. The loop uses these two columns only to
                    ' decide whether to skip the row.
                    sSQL = "SELECT (SELECT TOP 1 TSTaeda from TOP_STATUS WHERE TSTadnr = ADRESSE.ADadnr and TSTaeda >= " & datumString & ") as TSTaeda, " & _
                               " (SELECT TOP 1 GFVaeda  from GFALL_VTL WHERE GFVadnr = ADRESSE.ADadnr and GFVaeda >= " & datumString & ") as GFVaeda, " & _
                        " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                               " STUFF((SELECT ' | ' + GRPbezeichnung from GRUPPE_MBR left join GRUPPE on GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe where GRUPPE_MBR.GRMadnr = ADRESSE.ADadnr FOR XML PATH('')),1,3,'') as Gruppen, " & _
                               " ADRESSE.*, " & _
                               " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                               " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                               " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere

                Else
                    ' The invariant culture fixes slashes and month-first order, and the
                    ' surrounding # characters are copied literally, giving a #MM/dd/yyyy# date
                    ' literal as used in Access SQL. For 10 March the text starts #03/10/.
                    datumString = xSuchen.Date.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                    ' Non-"S" variant of the date query: the same subqueries and joins, but
                    ' without Gruppen.
                    sSQL = "SELECT (SELECT TOP 1 TSTaeda from TOP_STATUS WHERE TSTadnr = ADRESSE.ADadnr and TSTaeda >= " & datumString & ") as TSTaeda, " & _
                               " (SELECT TOP 1 GFVaeda  from GFALL_VTL WHERE GFVadnr = ADRESSE.ADadnr and GFVaeda >= " & datumString & ") as GFVaeda, " & _
                       " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                               " ADRESSE.*, " & _
                               " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                               " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                               " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere
                End If


            End If

            ' The three trace writes record the SQL before execution, after ExecuteReader and
            ' after the read loop, so the trace output shows which stage a slow or failing load
            ' reached.
            Trace.WriteLine("ADRESSE; Vor select (SQL): " & sSQL)
            ' Runs on the global connection gCnn, which must already be open; ExecuteReader on a
            ' closed connection throws and ends up in the message box below.
            ADRESSECommand = New OleDb.OleDbCommand(sSQL, gCnn)
            ' The reader is forward-only, so each row must be fully mapped before Read moves on.
            ADRESSEDataReader = ADRESSECommand.ExecuteReader
            Trace.WriteLine("ADRESSE; Nach ExecuteReader (SQL): " & sSQL)
            ' Each row becomes one ADRESSE unless the date filter below skips it.
            Do While ADRESSEDataReader.Read
                ' The date filter applies only when a search date after 1/1/1900 was given, which
                ' is when the query includes the TSTaeda and GFVaeda columns.
                If xSuchen > #1/1/1900# Then
                    ' A non-null date in either column means the address had a status or GFALL_VTL
                    ' change on or after the search date. Such rows are dropped, so only addresses
                    ' without recent activity remain.
                    If CheckDBNull(ADRESSEDataReader.Item("TSTaeda"), enumObjectType.TypeDate) <> Nothing _
                       Or CheckDBNull(ADRESSEDataReader.Item("GFVaeda"), enumObjectType.TypeDate) <> Nothing Then

                        Continue Do
                    End If
                End If
                ' A fresh object per row, because the list stores references and reusing one
                ' instance would make every entry the same record.
                nADRESSE = New ADRESSE
                ' CheckDBNull converts each column value to the named type, so database NULLs
                ' don't reach the typed properties. The column names must exist in ADRESSE.*, or
                ' Item throws and the whole load stops in the Catch.
                nADRESSE.ADadnr = CheckDBNull(ADRESSEDataReader.Item("ADadnr"), enumObjectType.TypeLong)
                nADRESSE.ADadtype = CheckDBNull(ADRESSEDataReader.Item("ADadtype"), enumObjectType.TypeString)
                nADRESSE.ADanrede = CheckDBNull(ADRESSEDataReader.Item("ADanrede"), enumObjectType.TypeString)
                nADRESSE.ADbriefa = CheckDBNull(ADRESSEDataReader.Item("ADbriefa"), enumObjectType.TypeString)
                nADRESSE.ADtitel = CheckDBNull(ADRESSEDataReader.Item("ADtitel"), enumObjectType.TypeString)
                nADRESSE.ADtitelB = CheckDBNull(ADRESSEDataReader.Item("ADtitelB"), enumObjectType.TypeString)
                nADRESSE.ADznf1 = CheckDBNull(ADRESSEDataReader.Item("ADznf1"), enumObjectType.TypeString)
                nADRESSE.ADvnf2 = CheckDBNull(ADRESSEDataReader.Item("ADvnf2"), enumObjectType.TypeString)
                nADRESSE.ADsube = CheckDBNull(ADRESSEDataReader.Item("ADsube"), enumObjectType.TypeString)

                nADRESSE.ADstrasse = CheckDBNull(ADRESSEDataReader.Item("ADstrasse"), enumObjectType.TypeString)
                nADRESSE.ADstrobjekt = CheckDBNull(ADRESSEDataReader.Item("ADstrobjekt"), enumObjectType.TypeString)
                nADRESSE.ADland = CheckDBNull(ADRESSEDataReader.Item("ADland"), enumObjectType.TypeString)
                nADRESSE.ADplz = CheckDBNull(ADRESSEDataReader.Item("ADplz"), enumObjectType.TypeString)
                nADRESSE.ADort = CheckDBNull(ADRESSEDataReader.Item("ADort"), enumObjectType.TypeString)
                nADRESSE.ADzuskennz = CheckDBNull(ADRESSEDataReader.Item("ADzuskennz"), enumObjectType.TypeString)
                ' ADnomail is read as an integer, unlike the surrounding text fields.
                nADRESSE.ADnomail = CheckDBNull(ADRESSEDataReader.Item("ADnomail"), enumObjectType.TypeInteger)
                nADRESSE.ADledname = CheckDBNull(ADRESSEDataReader.Item("ADledname"), enumObjectType.TypeString)
                nADRESSE.ADberuf = CheckDBNull(ADRESSEDataReader.Item("ADberuf"), enumObjectType.TypeString)
                nADRESSE.ADtelp = CheckDBNull(ADRESSEDataReader.Item("ADtelp"), enumObjectType.TypeString)
                nADRESSE.ADfaxp = CheckDBNull(ADRESSEDataReader.Item("ADfaxp"), enumObjectType.TypeString)
                nADRESSE.ADtelf = CheckDBNull(ADRESSEDataReader.Item("ADtelf"), enumObjectType.TypeString)
                nADRESSE.ADfaxf = CheckDBNull(ADRESSEDataReader.Item("ADfaxf"), enumObjectType.TypeString)
                nADRESSE.ADsipnr = CheckDBNull(ADRESSEDataReader.Item("ADsipnr"), enumObjectType.TypeString)
                nADRESSE.ADmobil1 = CheckDBNull(ADRESSEDataReader.Item("ADmobil1"), enumObjectType.TypeString)
                nADRESSE.ADmobil2 = CheckDBNull(ADRESSEDataReader.Item("ADmobil2"), enumObjectType.TypeString)
                ' Date columns such as the birth date go through the TypeDate conversion.
                nADRESSE.ADgebdatum = CheckDBNull(ADRESSEDataReader.Item("ADgebdatum"), enumObjectType.TypeDate)
                nADRESSE.ADfamstand = CheckDBNull(ADRESSEDataReader.Item("ADfamstand"), enumObjectType.TypeString)
                nADRESSE.ADstaatsb = CheckDBNull(ADRESSEDataReader.Item("ADstaatsb"), enumObjectType.TypeString)
                nADRESSE.ADemail = CheckDBNull(ADRESSEDataReader.Item("ADemail"), enumObjectType.TypeString)
                nADRESSE.ADinternet = CheckDBNull(ADRESSEDataReader.Item("ADinternet"), enumObjectType.TypeString)
                ' ADfadnr is the number the self-join uses to find the linked address whose fields
                ' fill the underscore properties below.
                nADRESSE.ADfadnr = CheckDBNull(ADRESSEDataReader.Item("ADfadnr"), enumObjectType.TypeLong)
                nADRESSE.ADbemerkung = CheckDBNull(ADRESSEDataReader.Item("ADbemerkung"), enumObjectType.TypeString)
                nADRESSE.ADfoto = CheckDBNull(ADRESSEDataReader.Item("ADfoto"), enumObjectType.TypeLong)
                nADRESSE.ADbankblz = CheckDBNull(ADRESSEDataReader.Item("ADbankblz"), enumObjectType.TypeString)
                nADRESSE.ADbank = CheckDBNull(ADRESSEDataReader.Item("ADbank"), enumObjectType.TypeString)
                nADRESSE.ADbankbic = CheckDBNull(ADRESSEDataReader.Item("ADbankbic"), enumObjectType.TypeString)
                nADRESSE.ADbankkonto = CheckDBNull(ADRESSEDataReader.Item("ADbankkonto"), enumObjectType.TypeString)
                nADRESSE.ADbankiban = CheckDBNull(ADRESSEDataReader.Item("ADbankiban"), enumObjectType.TypeString)
                nADRESSE.ADfinummer = CheckDBNull(ADRESSEDataReader.Item("ADfinummer"), enumObjectType.TypeString)
                nADRESSE.ADuid = CheckDBNull(ADRESSEDataReader.Item("ADuid"), enumObjectType.TypeString)
                nADRESSE.ADquelle = CheckDBNull(ADRESSEDataReader.Item("ADquelle"), enumObjectType.TypeString)
                nADRESSE.ADfunktion = CheckDBNull(ADRESSEDataReader.Item("ADfunktion"), enumObjectType.TypeString)
                nADRESSE.ADxid = CheckDBNull(ADRESSEDataReader.Item("ADxid"), enumObjectType.TypeString)
                nADRESSE.ADxname = CheckDBNull(ADRESSEDataReader.Item("ADxname"), enumObjectType.TypeString)
                nADRESSE.ADolkentryid = CheckDBNull(ADRESSEDataReader.Item("ADolkentryid"), enumObjectType.TypeString)
                nADRESSE.ADzustaendig = CheckDBNull(ADRESSEDataReader.Item("ADzustaendig"), enumObjectType.TypeString)
                nADRESSE.ADdoklink = CheckDBNull(ADRESSEDataReader.Item("ADdoklink"), enumObjectType.TypeString)
                nADRESSE.ADkonto = CheckDBNull(ADRESSEDataReader.Item("ADkonto"), enumObjectType.TypeString)
                nADRESSE.ADkontoDeb = CheckDBNull(ADRESSEDataReader.Item("ADkontoDeb"), enumObjectType.TypeString)
                nADRESSE.ADdgnr = CheckDBNull(ADRESSEDataReader.Item("ADdgnr"), enumObjectType.TypeString)
                nADRESSE.ADrevCharge = CheckDBNull(ADRESSEDataReader.Item("ADrevCharge"), enumObjectType.TypeString)
                nADRESSE.ADgebort = CheckDBNull(ADRESSEDataReader.Item("ADgebort"), enumObjectType.TypeString)
                nADRESSE.ADsvnr = CheckDBNull(ADRESSEDataReader.Item("ADsvnr"), enumObjectType.TypeString)
                nADRESSE.ADsprache = CheckDBNull(ADRESSEDataReader.Item("ADsprache"), enumObjectType.TypeString)
                nADRESSE.ADdsgvo = CheckDBNull(ADRESSEDataReader.Item("ADdsgvo"), enumObjectType.TypeString)
                nADRESSE.ADloek = CheckDBNull(ADRESSEDataReader.Item("ADloek"), enumObjectType.TypeString)
                ' ADaeda and ADerda are the change and creation dates of the address itself;
                ' ADaeda is also what Load_ADRESSE_Liste2 compares against its date argument.
                nADRESSE.ADaeda = CheckDBNull(ADRESSEDataReader.Item("ADaeda"), enumObjectType.TypeDate)
                nADRESSE.ADaeuser = CheckDBNull(ADRESSEDataReader.Item("ADaeuser"), enumObjectType.TypeString)
                nADRESSE.ADerda = CheckDBNull(ADRESSEDataReader.Item("ADerda"), enumObjectType.TypeDate)
                nADRESSE.ADeruser = CheckDBNull(ADRESSEDataReader.Item("ADeruser"), enumObjectType.TypeString)

                ' The underscore properties take the linked address's columns via the AD1 aliases.
                ' The SQL spells one alias Ad1adtype, and the reader's name lookup falls back to a
                ' case-insensitive match. When ADfadnr has no match, the left join yields NULLs
                ' here.
                nADRESSE._ADadtype = CheckDBNull(ADRESSEDataReader.Item("AD1adtype"), enumObjectType.TypeString)
                nADRESSE._ADsube = CheckDBNull(ADRESSEDataReader.Item("AD1sube"), enumObjectType.TypeString)
                nADRESSE._ADtelf = CheckDBNull(ADRESSEDataReader.Item("AD1telf"), enumObjectType.TypeString)
                nADRESSE._ADfaxf = CheckDBNull(ADRESSEDataReader.Item("AD1faxf"), enumObjectType.TypeString)
                nADRESSE._ADmobil2 = CheckDBNull(ADRESSEDataReader.Item("AD1mobil2"), enumObjectType.TypeString)
                nADRESSE._ADemail = CheckDBNull(ADRESSEDataReader.Item("AD1email"), enumObjectType.TypeString)
                nADRESSE._ADstrasse = CheckDBNull(ADRESSEDataReader.Item("AD1strasse"), enumObjectType.TypeString)
                nADRESSE._ADland = CheckDBNull(ADRESSEDataReader.Item("AD1land"), enumObjectType.TypeString)
                nADRESSE._ADplz = CheckDBNull(ADRESSEDataReader.Item("AD1plz"), enumObjectType.TypeString)
                nADRESSE._ADort = CheckDBNull(ADRESSEDataReader.Item("AD1ort"), enumObjectType.TypeString)
                ' Docs is 1 when at least one DOK_AD row exists for the address and NULL
                ' otherwise.
                nADRESSE._Docs = CheckDBNull(ADRESSEDataReader.Item("Docs"), enumObjectType.TypeLong)
                ' Only the "S" queries return Gruppen. For the other database the lookup throws,
                ' and the empty Catch leaves _Gruppen at its default instead of aborting the load.
                Try
                    nADRESSE._Gruppen = CheckDBNull(ADRESSEDataReader.Item("Gruppen"), enumObjectType.TypeString)
                Catch
                End Try

                ' Counter starts at 0 on each call, so keys run from 1 to the number of kept rows.
                ' Skipped rows use no number, so keys stay gapless.
                Counter = Counter + 1
                ' Add would throw on a duplicate key, which can't happen because Counter rises
                ' once per added row.
                lstADRESSE.Add(Counter, nADRESSE)
            Loop
            ' Closing the reader frees the connection for the next command; it is reached only
            ' when the loop finishes without an exception.
            ADRESSEDataReader.Close()
            Trace.WriteLine("ADRESSE: Nach Loop aus select SQL: " & sSQL)
        Catch ex As Exception
            ' Any failure in building, executing or reading is shown as a critical message box.
            ' Rows added before the failure stay in the list.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_Adresse_Liste")
        End Try

    End Sub

    ''' <summary>
    ''' Overload taking its own connection instead of gCnn, with no date filter and no trace output.
    ''' The connection must be open; the caller opens and closes it.
    ''' </summary>
    Public Sub Load_ADRESSE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnThread As OleDb.OleDbConnection)


        Try

            Dim nADRESSE As ADRESSE
            Dim Counter As Long
            Dim ADRESSECommand As OleDb.OleDbCommand
            Dim ADRESSEDataReader As OleDb.OleDbDataReader

            ' As in the other overload, clearing comes first, so an empty condition leaves an
            ' empty list.
            lstADRESSE.Clear()

            If gSQLwhere = "" Then Exit Sub

            Dim sSQL As String

            ' The same two query variants as the unfiltered case of the first overload, chosen by
            ' gDBsql.
            If gDBsql = "S" Then
                sSQL = "SELECT " & gSQLlimit & " ADRESSE.*, " & _
                       " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                       " STUFF((SELECT ' | ' + GRPbezeichnung from GRUPPE_MBR left join GRUPPE on GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe where GRUPPE_MBR.GRMadnr = ADRESSE.ADadnr FOR XML PATH('')),1,3,'') as Gruppen, " & _
                       " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                       " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                       " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere
            Else
                sSQL = "SELECT " & gSQLlimit & " ADRESSE.*, " & _
                       " (SELECT TOP 1 1 from DOK_AD WHERE ADRESSE.ADadnr = DOK_AD.DADadnr) as Docs, " & _
                       " ADRESSE1.ADsube as AD1sube, ADRESSE1.ADtelf as AD1telf, ADRESSE1.ADfaxf as AD1faxf, ADRESSE1.ADmobil2 as AD1mobil2, ADRESSE1.ADemail as AD1email, " & _
                       " ADRESSE1.ADstrasse as AD1strasse, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADadtype as Ad1adtype " & _
                       " FROM ADRESSE LEFT JOIN ADRESSE as ADRESSE1 ON ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere
            End If

            ' Only the command's connection differs from the first overload; the mapping below is
            ' the same.
            ADRESSECommand = New OleDb.OleDbCommand(sSQL, nCnnThread)
            ADRESSEDataReader = ADRESSECommand.ExecuteReader

            ' No date filtering here: every returned row is mapped and added.
            Do While ADRESSEDataReader.Read
                nADRESSE = New ADRESSE
                nADRESSE.ADadnr = CheckDBNull(ADRESSEDataReader.Item("ADadnr"), enumObjectType.TypeLong)
                nADRESSE.ADadtype = CheckDBNull(ADRESSEDataReader.Item("ADadtype"), enumObjectType.TypeString)
                nADRESSE.ADanrede = CheckDBNull(ADRESSEDataReader.Item("ADanrede"), enumObjectType.TypeString)
                nADRESSE.ADbriefa = CheckDBNull(ADRESSEDataReader.Item("ADbriefa"), enumObjectType.TypeString)
                nADRESSE.ADtitel = CheckDBNull(ADRESSEDataReader.Item("ADtitel"), enumObjectType.TypeString)
                nADRESSE.ADtitelB = CheckDBNull(ADRESSEDataReader.Item("ADtitelB"), enumObjectType.TypeString)
                nADRESSE.ADznf1 = CheckDBNull(ADRESSEDataReader.Item("ADznf1"), enumObjectType.TypeString)
                nADRESSE.ADvnf2 = CheckDBNull(ADRESSEDataReader.Item("ADvnf2"), enumObjectType.TypeString)
                nADRESSE.ADsube = CheckDBNull(ADRESSEDataReader.Item("ADsube"), enumObjectType.TypeString)

                nADRESSE.ADstrasse = CheckDBNull(ADRESSEDataReader.Item("ADstrasse"), enumObjectType.TypeString)
                nADRESSE.ADstrobjekt = CheckDBNull(ADRESSEDataReader.Item("ADstrobjekt"), enumObjectType.TypeString)
                nADRESSE.ADland = CheckDBNull(ADRESSEDataReader.Item("ADland"), enumObjectType.TypeString)
                nADRESSE.ADplz = CheckDBNull(ADRESSEDataReader.Item("ADplz"), enumObjectType.TypeString)
                nADRESSE.ADort = CheckDBNull(ADRESSEDataReader.Item("ADort"), enumObjectType.TypeString)
                nADRESSE.ADzuskennz = CheckDBNull(ADRESSEDataReader.Item("ADzuskennz"), enumObjectType.TypeString)
                nADRESSE.ADnomail = CheckDBNull(ADRESSEDataReader.Item("ADnomail"), enumObjectType.TypeInteger)
                nADRESSE.ADledname = CheckDBNull(ADRESSEDataReader.Item("ADledname"), enumObjectType.TypeString)
                nADRESSE.ADberuf = CheckDBNull(ADRESSEDataReader.Item("ADberuf"), enumObjectType.TypeString)
                nADRESSE.ADtelp = CheckDBNull(ADRESSEDataReader.Item("ADtelp"), enumObjectType.TypeString)
                nADRESSE.ADfaxp = CheckDBNull(ADRESSEDataReader.Item("ADfaxp"), enumObjectType.TypeString)
                nADRESSE.ADtelf = CheckDBNull(ADRESSEDataReader.Item("ADtelf"), enumObjectType.TypeString)
                nADRESSE.ADfaxf = CheckDBNull(ADRESSEDataReader.Item("ADfaxf"), enumObjectType.TypeString)
                nADRESSE.ADsipnr = CheckDBNull(ADRESSEDataReader.Item("ADsipnr"), enumObjectType.TypeString)
                nADRESSE.ADmobil1 = CheckDBNull(ADRESSEDataReader.Item("ADmobil1"), enumObjectType.TypeString)
                nADRESSE.ADmobil2 = CheckDBNull(ADRESSEDataReader.Item("ADmobil2"), enumObjectType.TypeString)
                nADRESSE.ADgebdatum = CheckDBNull(ADRESSEDataReader.Item("ADgebdatum"), enumObjectType.TypeDate)
                nADRESSE.ADfamstand = CheckDBNull(ADRESSEDataReader.Item("ADfamstand"), enumObjectType.TypeString)
                nADRESSE.ADstaatsb = CheckDBNull(ADRESSEDataReader.Item("ADstaatsb"), enumObjectType.TypeString)
                nADRESSE.ADemail = CheckDBNull(ADRESSEDataReader.Item("ADemail"), enumObjectType.TypeString)
                nADRESSE.ADinternet = CheckDBNull(ADRESSEDataReader.Item("ADinternet"), enumObjectType.TypeString)
                nADRESSE.ADfadnr = CheckDBNull(ADRESSEDataReader.Item("ADfadnr"), enumObjectType.TypeLong)
                nADRESSE.ADbemerkung = CheckDBNull(ADRESSEDataReader.Item("ADbemerkung"), enumObjectType.TypeString)
                nADRESSE.ADfoto = CheckDBNull(ADRESSEDataReader.Item("ADfoto"), enumObjectType.TypeLong)
                nADRESSE.ADbankblz = CheckDBNull(ADRESSEDataReader.Item("ADbankblz"), enumObjectType.TypeString)
                nADRESSE.ADbank = CheckDBNull(ADRESSEDataReader.Item("ADbank"), enumObjectType.TypeString)
                nADRESSE.ADbankbic = CheckDBNull(ADRESSEDataReader.Item("ADbankbic"), enumObjectType.TypeString)
                nADRESSE.ADbankkonto = CheckDBNull(ADRESSEDataReader.Item("ADbankkonto"), enumObjectType.TypeString)
                nADRESSE.ADbankiban = CheckDBNull(ADRESSEDataReader.Item("ADbankiban"), enumObjectType.TypeString)
                nADRESSE.ADfinummer = CheckDBNull(ADRESSEDataReader.Item("ADfinummer"), enumObjectType.TypeString)
                nADRESSE.ADuid = CheckDBNull(ADRESSEDataReader.Item("ADuid"), enumObjectType.TypeString)
                nADRESSE.ADquelle = CheckDBNull(ADRESSEDataReader.Item("ADquelle"), enumObjectType.TypeString)
                nADRESSE.ADfunktion = CheckDBNull(ADRESSEDataReader.Item("ADfunktion"), enumObjectType.TypeString)
                nADRESSE.ADxid = CheckDBNull(ADRESSEDataReader.Item("ADxid"), enumObjectType.TypeString)
                nADRESSE.ADxname = CheckDBNull(ADRESSEDataReader.Item("ADxname"), enumObjectType.TypeString)
                nADRESSE.ADolkentryid = CheckDBNull(ADRESSEDataReader.Item("ADolkentryid"), enumObjectType.TypeString)
                nADRESSE.ADzustaendig = CheckDBNull(ADRESSEDataReader.Item("ADzustaendig"), enumObjectType.TypeString)
                nADRESSE.ADdoklink = CheckDBNull(ADRESSEDataReader.Item("ADdoklink"), enumObjectType.TypeString)
                nADRESSE.ADkonto = CheckDBNull(ADRESSEDataReader.Item("ADkonto"), enumObjectType.TypeString)
                nADRESSE.ADkontoDeb = CheckDBNull(ADRESSEDataReader.Item("ADkontoDeb"), enumObjectType.TypeString)
                nADRESSE.ADdgnr = CheckDBNull(ADRESSEDataReader.Item("ADdgnr"), enumObjectType.TypeString)
                nADRESSE.ADrevCharge = CheckDBNull(ADRESSEDataReader.Item("ADrevCharge"), enumObjectType.TypeString)
                nADRESSE.ADgebort = CheckDBNull(ADRESSEDataReader.Item("ADgebort"), enumObjectType.TypeString)
                nADRESSE.ADsvnr = CheckDBNull(ADRESSEDataReader.Item("ADsvnr"), enumObjectType.TypeString)
                nADRESSE.ADsprache = CheckDBNull(ADRESSEDataReader.Item("ADsprache"), enumObjectType.TypeString)
                nADRESSE.ADdsgvo = CheckDBNull(ADRESSEDataReader.Item("ADdsgvo"), enumObjectType.TypeString)
                nADRESSE.ADloek = CheckDBNull(ADRESSEDataReader.Item("ADloek"), enumObjectType.TypeString)
                nADRESSE.ADaeda = CheckDBNull(ADRESSEDataReader.Item("ADaeda"), enumObjectType.TypeDate)
                nADRESSE.ADaeuser = CheckDBNull(ADRESSEDataReader.Item("ADaeuser"), enumObjectType.TypeString)
                nADRESSE.ADerda = CheckDBNull(ADRESSEDataReader.Item("ADerda"), enumObjectType.TypeDate)
                nADRESSE.ADeruser = CheckDBNull(ADRESSEDataReader.Item("ADeruser"), enumObjectType.TypeString)

                ' Linked-address fields, filled from the AD1 aliases as in the first overload.
                nADRESSE._ADadtype = CheckDBNull(ADRESSEDataReader.Item("AD1adtype"), enumObjectType.TypeString)
                nADRESSE._ADsube = CheckDBNull(ADRESSEDataReader.Item("AD1sube"), enumObjectType.TypeString)
                nADRESSE._ADtelf = CheckDBNull(ADRESSEDataReader.Item("AD1telf"), enumObjectType.TypeString)
                nADRESSE._ADfaxf = CheckDBNull(ADRESSEDataReader.Item("AD1faxf"), enumObjectType.TypeString)
                nADRESSE._ADmobil2 = CheckDBNull(ADRESSEDataReader.Item("AD1mobil2"), enumObjectType.TypeString)
                nADRESSE._ADemail = CheckDBNull(ADRESSEDataReader.Item("AD1email"), enumObjectType.TypeString)
                nADRESSE._ADstrasse = CheckDBNull(ADRESSEDataReader.Item("AD1strasse"), enumObjectType.TypeString)
                nADRESSE._ADland = CheckDBNull(ADRESSEDataReader.Item("AD1land"), enumObjectType.TypeString)
                nADRESSE._ADplz = CheckDBNull(ADRESSEDataReader.Item("AD1plz"), enumObjectType.TypeString)
                nADRESSE._ADort = CheckDBNull(ADRESSEDataReader.Item("AD1ort"), enumObjectType.TypeString)
                nADRESSE._Docs = CheckDBNull(ADRESSEDataReader.Item("Docs"), enumObjectType.TypeLong)
                ' Gruppen exists only in the "S" query, so the swallowed exception covers the
                ' other database.
                Try
                    nADRESSE._Gruppen = CheckDBNull(ADRESSEDataReader.Item("Gruppen"), enumObjectType.TypeString)
                Catch
                End Try

                ' Keys again run 1..n in read order.
                Counter = Counter + 1
                lstADRESSE.Add(Counter, nADRESSE)
            Loop
            ADRESSEDataReader.Close()
        Catch ex As Exception
            ' The "(Thread)" title tells which overload raised the error.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_Adresse_Liste (Thread)")
        End Try

    End Sub
    ''' <summary>
    ''' Loads addresses reached through AD_INT whose most recent status or GFALL_VTL change, or
    ''' failing both, whose own change date, lies before xDatum. gSQLlimit is not inserted into this
    ''' query, and an empty gSQLwhere is not rejected here.
    ''' </summary>
    Public Sub Load_ADRESSE_Liste2(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal xDatum As Date)

        'zB xDatum = TODAY für alle gelöschten Datensätze von heute
        Try

            Dim nADRESSE As ADRESSE
            Dim Counter As Long
            Dim ADRESSECommand As OleDb.OleDbCommand
            Dim ADRESSEDataReader As OleDb.OleDbDataReader

            lstADRESSE.Clear()

            Dim sSQL As String

            ' Each subquery returns the newest date: TOP_STATUS counts only rows whose TSTvkstatus
            ' compares below '4' as text, while GFALL_VTL counts all rows. AD_INT drives the rows,
            ' so every result row stems from an AD_INT entry.
            sSQL = "SELECT " & _
                   "(SELECT TOP 1 TSTaeda from TOP_STATUS WHERE TSTadnr = ADRESSE.ADadnr and TSTvkstatus < '4' ORDER BY TSTaeda DESC) as TSTaeda, " & _
                   "(SELECT TOP 1 GFVaeda  from GFALL_VTL WHERE GFVadnr = ADRESSE.ADadnr ORDER BY GFVaeda DESC) as GFVaeda, " & _
                   " ADRESSE.* " & _
                   " FROM AD_INT LEFT JOIN ADRESSE ON AD_INT.ADIadnr = ADRESSE.ADadnr " & gSQLwhere


            ' Uses the shared connection gCnn, which must be open.
            ADRESSECommand = New OleDb.OleDbCommand(sSQL, gCnn)
            ADRESSEDataReader = ADRESSECommand.ExecuteReader

            Do While ADRESSEDataReader.Read
                ' The object is created before the skip checks; a skipped row's instance is never
                ' stored.
                nADRESSE = New ADRESSE

                ' An address with any GFALL_VTL change on or after xDatum is dropped.
                If CheckDBNull(ADRESSEDataReader.Item("GFVaeda"), enumObjectType.TypeDate) >= xDatum Then
                    Continue Do
                End If
                ' Likewise an address whose newest qualifying status change is on or after xDatum
                ' is dropped.
                If CheckDBNull(ADRESSEDataReader.Item("TSTaeda"), enumObjectType.TypeDate) >= xDatum Then
                    Continue Do
                End If

                ' Only when both activity dates are missing does the address's own change date
                ' decide. Example with xDatum on 10 March: GFVaeda 2 March and TSTaeda 5 March
                ' pass the first two checks, and since both are present this check is not applied,
                ' so the row is kept whatever ADaeda is.
                If CheckDBNull(ADRESSEDataReader.Item("TSTaeda"), enumObjectType.TypeDate) = Nothing _
                   And CheckDBNull(ADRESSEDataReader.Item("GFVaeda"), enumObjectType.TypeDate) = Nothing _
                   And CheckDBNull(ADRESSEDataReader.Item("ADaeda"), enumObjectType.TypeDate) >= xDatum Then
                    Continue Do
                End If


                ' Same field mapping as Load_ADRESSE_Liste, without the linked-address, Docs and
                ' Gruppen columns, which this query doesn't return.
                nADRESSE.ADadnr = CheckDBNull(ADRESSEDataReader.Item("ADadnr"), enumObjectType.TypeLong)
                nADRESSE.ADadtype = CheckDBNull(ADRESSEDataReader.Item("ADadtype"), enumObjectType.TypeString)
                nADRESSE.ADanrede = CheckDBNull(ADRESSEDataReader.Item("ADanrede"), enumObjectType.TypeString)
                nADRESSE.ADbriefa = CheckDBNull(ADRESSEDataReader.Item("ADbriefa"), enumObjectType.TypeString)
                nADRESSE.ADtitel = CheckDBNull(ADRESSEDataReader.Item("ADtitel"), enumObjectType.TypeString)
                nADRESSE.ADtitelB = CheckDBNull(ADRESSEDataReader.Item("ADtitelB"), enumObjectType.TypeString)
                nADRESSE.ADznf1 = CheckDBNull(ADRESSEDataReader.Item("ADznf1"), enumObjectType.TypeString)
                nADRESSE.ADvnf2 = CheckDBNull(ADRESSEDataReader.Item("ADvnf2"), enumObjectType.TypeString)
                nADRESSE.ADsube = CheckDBNull(ADRESSEDataReader.Item("ADsube"), enumObjectType.TypeString)

                nADRESSE.ADstrasse = CheckDBNull(ADRESSEDataReader.Item("ADstrasse"), enumObjectType.TypeString)
                nADRESSE.ADstrobjekt = CheckDBNull(ADRESSEDataReader.Item("ADstrobjekt"), enumObjectType.TypeString)
                nADRESSE.ADland = CheckDBNull(ADRESSEDataReader.Item("ADland"), enumObjectType.TypeString)
                nADRESSE.ADplz = CheckDBNull(ADRESSEDataReader.Item("ADplz"), enumObjectType.TypeString)
                nADRESSE.ADort = CheckDBNull(ADRESSEDataReader.Item("ADort"), enumObjectType.TypeString)
                nADRESSE.ADzuskennz = CheckDBNull(ADRESSEDataReader.Item("ADzuskennz"), enumObjectType.TypeString)
                nADRESSE.ADnomail = CheckDBNull(ADRESSEDataReader.Item("ADnomail"), enumObjectType.TypeInteger)
                nADRESSE.ADledname = CheckDBNull(ADRESSEDataReader.Item("ADledname"), enumObjectType.TypeString)
                nADRESSE.ADberuf = CheckDBNull(ADRESSEDataReader.Item("ADberuf"), enumObjectType.TypeString)
                nADRESSE.ADtelp = CheckDBNull(ADRESSEDataReader.Item("ADtelp"), enumObjectType.TypeString)
                nADRESSE.ADfaxp = CheckDBNull(ADRESSEDataReader.Item("ADfaxp"), enumObjectType.TypeString)
                nADRESSE.ADtelf = CheckDBNull(ADRESSEDataReader.Item("ADtelf"), enumObjectType.TypeString)
                nADRESSE.ADfaxf = CheckDBNull(ADRESSEDataReader.Item("ADfaxf"), enumObjectType.TypeString)
                nADRESSE.ADsipnr = CheckDBNull(ADRESSEDataReader.Item("ADsipnr"), enumObjectType.TypeString)
                nADRESSE.ADmobil1 = CheckDBNull(ADRESSEDataReader.Item("ADmobil1"), enumObjectType.TypeString)
                nADRESSE.ADmobil2 = CheckDBNull(ADRESSEDataReader.Item("ADmobil2"), enumObjectType.TypeString)

                ' Birth date through the TypeDate conversion, as in the other loaders.
                nADRESSE.ADgebdatum = CheckDBNull(ADRESSEDataReader.Item("ADgebdatum"), enumObjectType.TypeDate)
                nADRESSE.ADfamstand = CheckDBNull(ADRESSEDataReader.Item("ADfamstand"), enumObjectType.TypeString)
                nADRESSE.ADstaatsb = CheckDBNull(ADRESSEDataReader.Item("ADstaatsb"), enumObjectType.TypeString)
                nADRESSE.ADemail = CheckDBNull(ADRESSEDataReader.Item("ADemail"), enumObjectType.TypeString)
                nADRESSE.ADinternet = CheckDBNull(ADRESSEDataReader.Item("ADinternet"), enumObjectType.TypeString)
                nADRESSE.ADfadnr = CheckDBNull(ADRESSEDataReader.Item("ADfadnr"), enumObjectType.TypeLong)
                nADRESSE.ADbemerkung = CheckDBNull(ADRESSEDataReader.Item("ADbemerkung"), enumObjectType.TypeString)
                nADRESSE.ADfoto = CheckDBNull(ADRESSEDataReader.Item("ADfoto"), enumObjectType.TypeLong)

                nADRESSE.ADbankblz = CheckDBNull(ADRESSEDataReader.Item("ADbankblz"), enumObjectType.TypeString)
                nADRESSE.ADbank = CheckDBNull(ADRESSEDataReader.Item("ADbank"), enumObjectType.TypeString)
                nADRESSE.ADbankbic = CheckDBNull(ADRESSEDataReader.Item("ADbankbic"), enumObjectType.TypeString)
                nADRESSE.ADbankkonto = CheckDBNull(ADRESSEDataReader.Item("ADbankkonto"), enumObjectType.TypeString)
                nADRESSE.ADbankiban = CheckDBNull(ADRESSEDataReader.Item("ADbankiban"), enumObjectType.TypeString)
                nADRESSE.ADfinummer = CheckDBNull(ADRESSEDataReader.Item("ADfinummer"), enumObjectType.TypeString)
                nADRESSE.ADuid = CheckDBNull(ADRESSEDataReader.Item("ADuid"), enumObjectType.TypeString)
                nADRESSE.ADquelle = CheckDBNull(ADRESSEDataReader.Item("ADquelle"), enumObjectType.TypeString)
                nADRESSE.ADfunktion = CheckDBNull(ADRESSEDataReader.Item("ADfunktion"), enumObjectType.TypeString)

                nADRESSE.ADxid = CheckDBNull(ADRESSEDataReader.Item("ADxid"), enumObjectType.TypeString)
                nADRESSE.ADxname = CheckDBNull(ADRESSEDataReader.Item("ADxname"), enumObjectType.TypeString)
                nADRESSE.ADolkentryid = CheckDBNull(ADRESSEDataReader.Item("ADolkentryid"), enumObjectType.TypeString)


                nADRESSE.ADzustaendig = CheckDBNull(ADRESSEDataReader.Item("ADzustaendig"), enumObjectType.TypeString)
                nADRESSE.ADdoklink = CheckDBNull(ADRESSEDataReader.Item("ADdoklink"), enumObjectType.TypeString)
                nADRESSE.ADkonto = CheckDBNull(ADRESSEDataReader.Item("ADkonto"), enumObjectType.TypeString)
                nADRESSE.ADkontoDeb = CheckDBNull(ADRESSEDataReader.Item("ADkontoDeb"), enumObjectType.TypeString)
                nADRESSE.ADdgnr = CheckDBNull(ADRESSEDataReader.Item("ADdgnr"), enumObjectType.TypeString)
                nADRESSE.ADrevCharge = CheckDBNull(ADRESSEDataReader.Item("ADrevCharge"), enumObjectType.TypeString)
                nADRESSE.ADgebort = CheckDBNull(ADRESSEDataReader.Item("ADgebort"), enumObjectType.TypeString)
                nADRESSE.ADsvnr = CheckDBNull(ADRESSEDataReader.Item("ADsvnr"), enumObjectType.TypeString)
                nADRESSE.ADsprache = CheckDBNull(ADRESSEDataReader.Item("ADsprache"), enumObjectType.TypeString)

                nADRESSE.ADdsgvo = CheckDBNull(ADRESSEDataReader.Item("ADdsgvo"), enumObjectType.TypeString)
                nADRESSE.ADloek = CheckDBNull(ADRESSEDataReader.Item("ADloek"), enumObjectType.TypeString)
                ' ADaeda has already been used by the skip check above; it is stored here as well.
                nADRESSE.ADaeda = CheckDBNull(ADRESSEDataReader.Item("ADaeda"), enumObjectType.TypeDate)
                nADRESSE.ADaeuser = CheckDBNull(ADRESSEDataReader.Item("ADaeuser"), enumObjectType.TypeString)
                nADRESSE.ADerda = CheckDBNull(ADRESSEDataReader.Item("ADerda"), enumObjectType.TypeDate)
                nADRESSE.ADeruser = CheckDBNull(ADRESSEDataReader.Item("ADeruser"), enumObjectType.TypeString)

                ' The two activity dates that passed the filter are kept on the object so callers
                ' can show them.
                nADRESSE._GFVaeda = CheckDBNull(ADRESSEDataReader.Item("GFVaeda"), enumObjectType.TypeDate)
                nADRESSE._TSTaeda = CheckDBNull(ADRESSEDataReader.Item("TSTaeda"), enumObjectType.TypeDate)

                ' Keys are consecutive positions of the kept rows, starting at 1.
                Counter = Counter + 1
                lstADRESSE.Add(Counter, nADRESSE)

            Loop
            ' Reached only if no row raised an error.
            ADRESSEDataReader.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_Adresse_Liste")
        End Try

    End Sub
    ''' <summary>
    ''' Collects address numbers from TOP_STATUS with no links elsewhere and no activity after
    ''' xSuchen, optionally limited to one project. Only ADadnr is filled on each returned object.
    ''' </summary>
    Public Sub Load_ADRESSE_Liste_DSGVO(ByVal xProjektnr As Long, ByVal xSuchen As Date)


        Try

            Dim nADRESSE As ADRESSE
            Dim Counter As Long
            Dim ADRESSECommand As OleDb.OleDbCommand
            Dim ADRESSEDataReader As OleDb.OleDbDataReader

            ' Emptied first, so the early exit below leaves an empty list.
            lstADRESSE.Clear()

            ' With neither a project number nor a date from 1902 on, nothing is loaded. A project
            ' number alone is enough to continue, even with an early date.
            If xProjektnr = 0 And xSuchen < #1/1/1902# Then Exit Sub

            Dim sSQL As String
            Dim datumString As String
            ' Date text built the same way as in Load_ADRESSE_Liste: a quoted current-culture date
            ' for "S", a #MM/dd/yyyy# literal otherwise.
            If gDBsql = "S" Then
                datumString = "'" & xSuchen.ToShortDateString & "'"
            Else
                datumString = xSuchen.Date.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            End If
            ' For each status row changed before the date, the left joins report whether the
            ' address appears in AD_INT, ER, PROJEKT_AD (either column) or MAENGEL (either
            ' column). The subqueries add whether any status compares at or below '4' as text or
            ' equals 4, 6, 7 or A, plus the address and newest GFALL_VTL change dates.
            sSQL = "select " & _
    "(select top 1 TSTvkstatus from TOP_STATUS as T1 where TOP_STATUS.TSTadnr = T1.TSTadnr and TSTvkstatus <= '4') as TSTvkstatus, " & _
    "(select top 1 TSTvkstatus from TOP_STATUS as T2 where TOP_STATUS.TSTadnr = T2.TSTadnr and TSTvkstatus in ('4','6', '7', 'A')) as TSTvkstatus4, " & _
    "(select ADaeda from ADRESSE where TOP_STATUS.TSTadnr = ADRESSE.Adadnr) as ADaeda, " & _
    "(select top 1 GFVaeda from GFALL_VTL where TOP_STATUS.TSTadnr = GFALL_VTL.GFVadnr order by GFVaeda DESC) as GFVaeda, " & _
    "TSTadnr, ADIadnr, ERadnr, PJA1.PJAadnr, PJA2.PJAadnr2, MNG1.MNGadnr, MNG2.MNGadnrERL " & _
    "from ((((((TOP_STATUS left join AD_INT on TOP_STATUS.TSTadnr = AD_INT.ADIadnr) left join ER " & _
    "on TOP_STATUS.TSTadnr = ER.ERadnr) left join PROJEKT_AD as PJA1 on TOP_STATUS.TSTadnr = PJA1.PJAadnr) " & _
    "left join PROJEKT_AD as PJA2 on TOP_STATUS.TSTadnr = PJA2.PJAadnr2) left join MAENGEL as MNG1 " & _
    "on TOP_STATUS.TSTadnr = MNG1.MNGadnr) " & _
    "left join MAENGEL as MNG2 on TOP_STATUS.TSTadnr = MNG2.MNGadnrERL) where TSTaeda < " & datumString

            ' A positive project number narrows the status rows to that project; 0 or less leaves
            ' all projects in.
            If xProjektnr > 0 Then
                sSQL = sSQL & " AND TSTprojektnr = " & xProjektnr
            End If
            ' Rows with all link columns NULL collapse into one group per TSTadnr. Only such rows
            ' can pass the check below, so a kept address appears once.
            sSQL = sSQL & " group by ADIadnr, ERadnr, PJA1.PJAadnr, PJA2.PJAadnr2, MNG1.MNGadnr,MNG2.MNGadnrERL, TSTadnr"

            ' Uses the shared connection gCnn, which must be open.
            ADRESSECommand = New OleDb.OleDbCommand(sSQL, gCnn)
            ADRESSEDataReader = ADRESSECommand.ExecuteReader

            ' Each grouped row is tested against every exclusion before an object is built.
            Do While ADRESSEDataReader.Read

                ' Any status value found by either subquery, or any non-zero link number, excludes
                ' the address. Only addresses referenced nowhere else and without those statuses
                ' remain.
                If CheckDBNull(ADRESSEDataReader.Item("TSTvkstatus"), enumObjectType.TypeString) <> "" _
                    Or CheckDBNull(ADRESSEDataReader.Item("TSTvkstatus4"), enumObjectType.TypeString) <> "" _
                    Or CheckDBNull(ADRESSEDataReader.Item("ADIadnr"), enumObjectType.TypeLong) <> 0 _
                    Or CheckDBNull(ADRESSEDataReader.Item("ERadnr"), enumObjectType.TypeLong) <> 0 _
                    Or CheckDBNull(ADRESSEDataReader.Item("PJAadnr"), enumObjectType.TypeLong) <> 0 _
                    Or CheckDBNull(ADRESSEDataReader.Item("PJAadnr2"), enumObjectType.TypeLong) <> 0 _
                    Or CheckDBNull(ADRESSEDataReader.Item("MNGadnr"), enumObjectType.TypeLong) <> 0 _
                    Or CheckDBNull(ADRESSEDataReader.Item("MNGadnrERL"), enumObjectType.TypeLong) <> 0 Then
                    Continue Do
                End If

                ' An address changed after the search date is dropped.
                If CheckDBNull(ADRESSEDataReader.Item("ADaeda"), enumObjectType.TypeDate) > xSuchen Then Continue Do
                ' Likewise when its newest GFALL_VTL change lies after the search date.
                If CheckDBNull(ADRESSEDataReader.Item("GFVaeda"), enumObjectType.TypeDate) > xSuchen Then Continue Do

                nADRESSE = New ADRESSE

                ' The number comes from TSTadnr, since ADRESSE's columns aren't selected; all
                ' other properties stay at their defaults.
                nADRESSE.ADadnr = CheckDBNull(ADRESSEDataReader.Item("TSTadnr"), enumObjectType.TypeLong)


                Counter = Counter + 1
                ' Keys are the 1-based positions of kept addresses, not their numbers.
                lstADRESSE.Add(Counter, nADRESSE)


            Loop
            ' Frees the connection for further commands; it is reached only on the success path.
            ADRESSEDataReader.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_Adresse_Liste_DSGVO")
        End Try

    End Sub

    ''' <summary>
    ''' Looks the argument up as a list key. Keys are the 1-based load positions, so 1 returns the
    ''' first loaded record whatever its address number is.
    ''' </summary>
    Public Function Get_ADRESSE(ByVal mADadnr As Long) As ADRESSE
        Try
            ' The indexer returns Nothing for a missing key, and DirectCast passes Nothing
            ' through, so an absent position gives Nothing.
            Return DirectCast(lstADRESSE(mADadnr), ADRESSE)
        Catch
            ' Any exception during the lookup also ends in Nothing, so callers must test the
            ' result rather than expect an error.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Number of records from the last load, which equals the highest key. The setter ignores the
    ''' assigned value.
    ''' </summary>
    Public Property Count_ADRESSE() As Long
        Get
            ' Reads the live list, so the count changes with every load, including the clear at
            ' its start.
            Count_ADRESSE = lstADRESSE.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property



End Class
