Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen
''' <summary>
''' Holds the projects read by Load_PROJEKT_Liste, one PROJEKT per kept row, until the next load.
''' </summary>
Public Class PROJEKTListe
    ''' <summary>
    ''' Keys are Long. SortedList compares keys of different numeric types by throwing, so lookups
    ''' must also use Long.
    ''' </summary>
    Dim lstPROJEKT As New SortedList
    ''' <summary>
    ''' Fills lstPROJEKT from the PROJEKT table in one pass. The statement is chosen from the
    ''' caller's filters and the global rights settings, then run on gCnn. Each row whose PJloek is
    ''' not "*" becomes a new PROJEKT stored under the next running number. Get_PROJEKT and
    ''' Count_PROJEKT only see what the latest call left behind, so this must run before either is
    ''' used. Example: if the query yields rows A, B and C and B has PJloek "*", A is stored under
    ''' key 1 and C under key 2, and Count_PROJEKT returns 2. nVBK defaults to False, which keeps
    ''' the joined statements.
    ''' </summary>
    Sub Load_PROJEKT_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nAlle As Boolean, Optional ByVal nVBK As Boolean = False)

        ' Holds the object being filled for the current row. It is replaced with a fresh instance
        ' for every kept row, so each list entry is a separate object.
        Dim rPROJEKT As PROJEKT
        ' The list is emptied before the query runs, so a failed load never leaves the previous
        ' result behind.
        lstPROJEKT.Clear()
        ' On any error the handler only shows a message box. The caller is not told, and
        ' lstPROJEKT keeps whatever rows were added before the error.
        On Error GoTo Err_
        ' A local Long starts at 0 on each call, so numbering restarts at 1 for every load and
        ' matches the emptied list.
        Dim lPROJEKTCount As Long

        ' Stays Nothing until ExecuteReader succeeds, which is what the handler tests before
        ' closing it.
        Dim rs As OleDbDataReader
        ' Assigned in exactly one of the three branches, then extended with ORDER BY, and possibly
        ' replaced whole by the nVBK statement. Whatever it holds when the command is created is
        ' what runs.
        Dim SQLString As String
        ' False unless a restricted branch sets it. Together with the nVBK reset below, it decides
        ' whether gWinUser is bound to the single "?" in the statement.
        Dim bUserParam As Boolean

        ' Any one of the three conditions skips the per-user join and returns every project. VB's
        ' Or evaluates all three operands.
        If gUSR.USRbersystem = "2" Or nAlle = True Or gProjektSicherheit = "0" Then 'Hauptbenutzer oder alle Projekte  
            ' gSQLlimit and gSQLwhere are pasted into the SQL text unchanged, so callers must pass
            ' valid SQL fragments. An empty gSQLlimit just leaves a double space. gSQLwhere must
            ' not contain its own ORDER BY, because one is appended below.
            SQLString = "SELECT " & gSQLlimit & " " &
                                    "PROJEKT.*, " &
                                    "AD1.ADsube as AD1sube, " &
                                    "AD2.ADsube as AD2sube, " &
                                    "AD3.ADsube as AD3sube, " &
                                    "AD4.ADsube as AD4sube, " &
                                    "AD5.ADsube as AD5sube, " &
                                    "AD6.ADsube as AD6sube, " &
                                    "(SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH')) as EHges , " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH') and TOPehstatus='4') as EHverk, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU')) as APges, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU') and TOPehstatus='4') as APverk " &
                      " FROM ((((((PROJEKT  LEFT JOIN ADRESSE as AD1 on PROJEKT.PJadbauherr = AD1.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD2 on PROJEKT.PJadbauleiter = AD2.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD3 on PROJEKT.PJadfinbank = AD3.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD4 on PROJEKT.PJadtreuhaender = AD4.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD5 on PROJEKT.PJadhausverwaltung = AD5.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD6 on PROJEKT.PJadversicherung = AD6.Adadnr) " & gSQLwhere

        Else
            ' Both restricted branches build the same statement. The Else covers every
            ' gProjektSicherheit value other than "0" and "1".
            If gProjektSicherheit = "1" Then


                ' Because of the INNER JOIN, only projects that have a PROJEKT_USR row are
                ' returned, and the appended condition narrows that to rows for the current user.
                ' gSQLwhere is followed directly by " And", so in this branch it must already open
                ' a WHERE clause for the statement to parse. If PROJEKT_USR holds more than one
                ' row for the same project and user, that project comes back once per row, and
                ' each copy receives its own key below.
                SQLString = "SELECT " & gSQLlimit & " " &
            "PROJEKT.*, " &
                                    "AD1.ADsube as AD1sube, " &
                                    "AD2.ADsube as AD2sube, " &
                                    "AD3.ADsube as AD3sube, " &
                                    "AD4.ADsube as AD4sube, " &
                                    "AD5.ADsube as AD5sube, " &
                                    "AD6.ADsube as AD6sube, " &
                                    "(SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH')) as EHges , " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH') and TOPehstatus='4') as EHverk, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU')) as APges, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU') and TOPehstatus='4') as APverk " &
                                    " FROM ((((((( PROJEKT INNER JOIN PROJEKT_USR ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr) " &
                                                " LEFT JOIN ADRESSE as AD1 on PROJEKT.PJadbauherr = AD1.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD2 on PROJEKT.PJadbauleiter = AD2.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD3 on PROJEKT.PJadfinbank = AD3.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD4 on PROJEKT.PJadtreuhaender = AD4.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD5 on PROJEKT.PJadhausverwaltung = AD5.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD6 on PROJEKT.PJadversicherung = AD6.Adadnr) " & gSQLwhere &
                                                " And PROJEKT_USR.PJUbenutzer = ?"
                ' Marks that the statement now ends in a "?" placeholder, which needs a value
                ' before the command can run.
                bUserParam = True
            Else

                ' Reached when the first condition is false and gProjektSicherheit is anything
                ' other than "1". The text differs from the branch above only in whitespace, so
                ' both return the same rows.
                SQLString = "SELECT " & gSQLlimit & " " &
                                    "PROJEKT.*, " &
                                    "AD1.ADsube as AD1sube, " &
                                    "AD2.ADsube as AD2sube, " &
                                    "AD3.ADsube as AD3sube, " &
                                    "AD4.ADsube as AD4sube, " &
                                    "AD5.ADsube as AD5sube, " &
                                    "AD6.ADsube as AD6sube, " &
                                   "(SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH')) as EHges, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('W','D','E','FW','B','G', 'RH') and TOPehstatus='4') as EHverk, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU')) as APges, " &
                                    " (SELECT COUNT(*) from TOPS where TOPprojektnr = PROJEKT.PJprojektnr and TOPeinheitenart in('AP','CP','EP','AU','DO','DU','MO','MM','MU') and TOPehstatus='4') as APverk " &
                      " FROM ((((((( PROJEKT INNER JOIN PROJEKT_USR ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr) " &
                                                " LEFT JOIN ADRESSE as AD1 on PROJEKT.PJadbauherr = AD1.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD2 on PROJEKT.PJadbauleiter = AD2.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD3 on PROJEKT.PJadfinbank = AD3.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD4 on PROJEKT.PJadtreuhaender = AD4.Adadnr) " &
                                                " LEFT JOIN ADRESSE as AD5 on PROJEKT.PJadhausverwaltung = AD5.ADadnr) " &
                                                " LEFT JOIN ADRESSE as AD6 on PROJEKT.PJadversicherung = AD6.Adadnr) " & gSQLwhere &
                                                " And PROJEKT_USR.PJUbenutzer = ?"
                ' This is the same placeholder as in the branch above, so the same single binding
                ' of gWinUser applies.
                bUserParam = True
            End If
        End If
        ' This applies to all three statements above. It is overwritten when nVBK is set.
        SQLString = SQLString & " ORDER BY PJkurzzeichen"

        ' This replaces the whole statement built above. There is no user filter, no contact
        ' names, no unit counts and no ORDER BY, and the user parameter is dropped. Every project
        ' matching gSQLwhere is returned regardless of the user's rights, in the order the
        ' database yields.
        If nVBK Then
            ' gSQLlimit is not used in this statement, so nothing is inserted after SELECT. The
            ' rights settings and nAlle play no part here, and the only filter is gSQLwhere; an
            ' empty gSQLwhere returns the whole PROJEKT table.
            SQLString = "SELECT * FROM PROJEKT " & gSQLwhere
            ' Needed because the statement above has no "?". If the flag were left set from a
            ' restricted branch, gWinUser would be bound to a statement that has no placeholder.
            bUserParam = False
        End If

        ' The command runs on the shared connection gCnn rather than on one opened here, so this
        ' method neither opens nor closes the connection.
        Dim cmd As New OleDbCommand(SQLString, gCnn)
        ' OleDb binds parameters by position, so the name "?" is not used. The single placeholder
        ' compares PJUbenutzer with gWinUser.
        If bUserParam Then cmd.Parameters.AddWithValue("?", gWinUser)
        ' gCnn must already be open. Any column named below that is missing from the result raises
        ' an error and jumps to the handler.
        rs = cmd.ExecuteReader()

        ' Read advances one row at a time and returns False after the last one. An empty result
        ' skips the loop, leaves lstPROJEKT empty and makes Count_PROJEKT return 0.
        While rs.Read()


            ' Rows whose PJloek is "*" are left out and do not advance the counter, so they take
            ' no key.
            If CheckDBNull(rs.Item("PJloek"), enumObjectType.StrType) <> "*" Then

                ' The counter starts at 0, so the first kept row gets key 1.
                lPROJEKTCount = lPROJEKTCount + 1
                ' A new instance is created for each kept row. Reusing one object would make every
                ' key point at the same, last-read project.
                rPROJEKT = New PROJEKT

                ' Every column passes through CheckDBNull with an enumObjectType tag picked for
                ' that column, so the tag next to each name has to stay in step with the PROJEKT
                ' field it fills. Every name read here must be present in the result. With
                ' PROJEKT.* or SELECT *, that means the PROJEKT table itself must contain all of
                ' them.
                rPROJEKT.PJprojektnr = CheckDBNull(rs.Item("PJprojektnr"), enumObjectType.LngType)
                rPROJEKT.PJname = CheckDBNull(rs.Item("PJname"), enumObjectType.StrType)
                rPROJEKT.PJprojektstatus = CheckDBNull(rs.Item("PJprojektstatus"), enumObjectType.StrType)
                rPROJEKT.PJbereich = CheckDBNull(rs.Item("PJbereich"), enumObjectType.StrType)
                rPROJEKT.PJprojektart = CheckDBNull(rs.Item("PJprojektart"), enumObjectType.StrType)
                ' PJkurzzeichen is the column the joined statements sort by, so in those loads the
                ' key order follows this value.
                rPROJEKT.PJkurzzeichen = CheckDBNull(rs.Item("PJkurzzeichen"), enumObjectType.StrType)
                rPROJEKT.PJort = CheckDBNull(rs.Item("PJort"), enumObjectType.StrType)
                rPROJEKT.PJplz = CheckDBNull(rs.Item("PJplz"), enumObjectType.StrType)
                rPROJEKT.PJstrasse = CheckDBNull(rs.Item("PJstrasse"), enumObjectType.StrType)
                rPROJEKT.PJlage = CheckDBNull(rs.Item("PJlage"), enumObjectType.StrType)
                rPROJEKT.PJkggemeinde = CheckDBNull(rs.Item("PJkggemeinde"), enumObjectType.StrType)
                rPROJEKT.PJgstnummer = CheckDBNull(rs.Item("PJgstnummer"), enumObjectType.StrType)
                rPROJEKT.PJeinlagezahl = CheckDBNull(rs.Item("PJeinlagezahl"), enumObjectType.StrType)

                ' These address numbers hold the values the statement joins against
                ' ADRESSE.ADadnr. PJadenergie and PJadgas are read as numbers too but have no
                ' join, so no name is fetched for them.
                rPROJEKT.PJadfinbank = CheckDBNull(rs.Item("PJadfinbank"), enumObjectType.LngType)
                rPROJEKT.PJadtreuhaender = CheckDBNull(rs.Item("PJadtreuhaender"), enumObjectType.LngType)
                rPROJEKT.PJadversicherung = CheckDBNull(rs.Item("PJadversicherung"), enumObjectType.LngType)
                rPROJEKT.PJadbauleiter = CheckDBNull(rs.Item("PJadbauleiter"), enumObjectType.LngType)

                rPROJEKT.PJadenergie = CheckDBNull(rs.Item("PJadenergie"), enumObjectType.LngType)
                rPROJEKT.PJadgas = CheckDBNull(rs.Item("PJadgas"), enumObjectType.LngType)
                rPROJEKT.PJadhausverwaltung = CheckDBNull(rs.Item("PJadhausverwaltung"), enumObjectType.LngType)
                rPROJEKT.PJadbauherr = CheckDBNull(rs.Item("PJadbauherr"), enumObjectType.LngType)
                rPROJEKT.PJeinheiten = CheckDBNull(rs.Item("PJeinheiten"), enumObjectType.LngType)

                ' Counts and their areas are separate columns with separate tags: PJeinheiten
                ' (LngType) goes with PJeinheitenM2 (DecType), and PJgewerbe goes with
                ' PJgewerbeM2.
                rPROJEKT.PJeinheitenM2 = CheckDBNull(rs.Item("PJeinheitenM2"), enumObjectType.DecType)
                rPROJEKT.PJgewerbe = CheckDBNull(rs.Item("PJgewerbe"), enumObjectType.LngType)
                rPROJEKT.PJgewerbeM2 = CheckDBNull(rs.Item("PJgewerbeM2"), enumObjectType.DecType)
                rPROJEKT.PJtiefgarage = CheckDBNull(rs.Item("PJtiefgarage"), enumObjectType.LngType)
                rPROJEKT.PJabstellplaetze = CheckDBNull(rs.Item("PJabstellplaetze"), enumObjectType.LngType)
                rPROJEKT.PJparkplaetze = CheckDBNull(rs.Item("PJparkplaetze"), enumObjectType.LngType)
                rPROJEKT.PJbaunutzungsziffer = CheckDBNull(rs.Item("PJbaunutzungsziffer"), enumObjectType.DecType)
                rPROJEKT.PJbaumassezahl = CheckDBNull(rs.Item("PJbaumassezahl"), enumObjectType.DecType)
                rPROJEKT.PJwbf = CheckDBNull(rs.Item("PJwbf"), enumObjectType.DecType)
                rPROJEKT.PJwbfmax = CheckDBNull(rs.Item("PJwbfmax"), enumObjectType.DecType)
                rPROJEKT.PJwbffix = CheckDBNull(rs.Item("PJwbffix"), enumObjectType.DecType)

                rPROJEKT.PJsteuertyp = CheckDBNull(rs.Item("PJsteuertyp"), enumObjectType.StrType)
                rPROJEKT.PJustproz = CheckDBNull(rs.Item("PJustproz"), enumObjectType.DecType)
                rPROJEKT.PJsollzins = CheckDBNull(rs.Item("PJsollzins"), enumObjectType.DecType)
                rPROJEKT.PJhabenzins = CheckDBNull(rs.Item("PJhabenzins"), enumObjectType.DecType)

                ' Date columns in this block use DatType, while PJbauzeit among them is read with
                ' LngType.
                rPROJEKT.PJbeginndat = CheckDBNull(rs.Item("PJbeginndat"), enumObjectType.DatType)
                rPROJEKT.PJbaubeginn = CheckDBNull(rs.Item("PJbaubeginn"), enumObjectType.DatType)
                rPROJEKT.PJdateinr = CheckDBNull(rs.Item("PJdateinr"), enumObjectType.DatType)
                rPROJEKT.PJdatverk = CheckDBNull(rs.Item("PJdatverk"), enumObjectType.DatType)
                rPROJEKT.PJbauzeit = CheckDBNull(rs.Item("PJbauzeit"), enumObjectType.LngType)
                rPROJEKT.PJfertigdat = CheckDBNull(rs.Item("PJfertigdat"), enumObjectType.DatType)
                rPROJEKT.PJfertigplan = CheckDBNull(rs.Item("PJfertigplan"), enumObjectType.DatType)
                rPROJEKT.PJendedat = CheckDBNull(rs.Item("PJendedat"), enumObjectType.DatType)
                rPROJEKT.PJgrundflaeche = CheckDBNull(rs.Item("PJgrundflaeche"), enumObjectType.DecType)
                rPROJEKT.PJgrundflaechenetto = CheckDBNull(rs.Item("PJgrundflaechenetto"), enumObjectType.DecType)
                rPROJEKT.PJbrugeschfl = CheckDBNull(rs.Item("PJbrugeschfl"), enumObjectType.DecType)
                rPROJEKT.PJbrugeschflUG = CheckDBNull(rs.Item("PJbrugeschflUG"), enumObjectType.DecType)
                rPROJEKT.PJkubatur = CheckDBNull(rs.Item("PJkubatur"), enumObjectType.DecType)
                rPROJEKT.PJnutzwerte = CheckDBNull(rs.Item("PJnutzwerte"), enumObjectType.LngType)
                rPROJEKT.PJgrundbuchsanteile = CheckDBNull(rs.Item("PJgrundbuchsanteile"), enumObjectType.LngType)
                rPROJEKT.PJnetflwohnen = CheckDBNull(rs.Item("PJnetflwohnen"), enumObjectType.DecType)
                rPROJEKT.PJnetflbuero = CheckDBNull(rs.Item("PJnetflbuero"), enumObjectType.DecType)
                rPROJEKT.PJnetflgeschaeft = CheckDBNull(rs.Item("PJnetflgeschaeft"), enumObjectType.DecType)
                rPROJEKT.PJnetflgesamt = CheckDBNull(rs.Item("PJnetflgesamt"), enumObjectType.DecType)
                rPROJEKT.PJfllagerkeller = CheckDBNull(rs.Item("PJfllagerkeller"), enumObjectType.DecType)
                rPROJEKT.PJfltiefgarage = CheckDBNull(rs.Item("PJfltiefgarage"), enumObjectType.DecType)
                rPROJEKT.PJflallgemeinbereiche = CheckDBNull(rs.Item("PJflallgemeinbereiche"), enumObjectType.DecType)
                rPROJEKT.PJbebauteflaeche = CheckDBNull(rs.Item("PJbebauteflaeche"), enumObjectType.DecType)
                rPROJEKT.PJbefestflaeche = CheckDBNull(rs.Item("PJbefestflaeche"), enumObjectType.DecType)
                rPROJEKT.PJwandfaktor = CheckDBNull(rs.Item("PJwandfaktor"), enumObjectType.DecType)
                rPROJEKT.PJbemerkung = CheckDBNull(rs.Item("PJbemerkung"), enumObjectType.StrType)
                'UPDATE  15.12.2006
                rPROJEKT.PJvvdokument1 = CheckDBNull(rs.Item("PJvvdokument1"), enumObjectType.StrType)
                rPROJEKT.PJvvdokument2 = CheckDBNull(rs.Item("PJvvdokument2"), enumObjectType.StrType)
                rPROJEKT.PJwvdokument = CheckDBNull(rs.Item("PJwvdokument"), enumObjectType.StrType)
                rPROJEKT.PJwvdokument2 = CheckDBNull(rs.Item("PJwvdokument2"), enumObjectType.StrType)
                rPROJEKT.PJzfdokument = CheckDBNull(rs.Item("PJzfdokument"), enumObjectType.StrType)

                ' The nine fields PJdokRE0 to PJdokRE8 are filled one column each, so adding
                ' another needs both a column and a line here.
                rPROJEKT.PJdokRE0 = CheckDBNull(rs.Item("PJdokRE0"), enumObjectType.StrType)
                rPROJEKT.PJdokRE1 = CheckDBNull(rs.Item("PJdokRE1"), enumObjectType.StrType)
                rPROJEKT.PJdokRE2 = CheckDBNull(rs.Item("PJdokRE2"), enumObjectType.StrType)
                rPROJEKT.PJdokRE3 = CheckDBNull(rs.Item("PJdokRE3"), enumObjectType.StrType)
                rPROJEKT.PJdokRE4 = CheckDBNull(rs.Item("PJdokRE4"), enumObjectType.StrType)
                rPROJEKT.PJdokRE5 = CheckDBNull(rs.Item("PJdokRE5"), enumObjectType.StrType)
                rPROJEKT.PJdokRE6 = CheckDBNull(rs.Item("PJdokRE6"), enumObjectType.StrType)
                rPROJEKT.PJdokRE7 = CheckDBNull(rs.Item("PJdokRE7"), enumObjectType.StrType)
                rPROJEKT.PJdokRE8 = CheckDBNull(rs.Item("PJdokRE8"), enumObjectType.StrType)

                rPROJEKT.PJletztrenr = CheckDBNull(rs.Item("PJletztrenr"), enumObjectType.LngType)

                ' Three sets of bank columns are read: the unsuffixed set, the MV set and the TH
                ' set. Only the unsuffixed and TH sets include a Wortlaut column; the MV set has
                ' none.
                rPROJEKT.PJbankkonto = CheckDBNull(rs.Item("PJbankkonto"), enumObjectType.StrType)
                rPROJEKT.PJbankiban = CheckDBNull(rs.Item("PJbankiban"), enumObjectType.StrType)
                rPROJEKT.PJbankblz = CheckDBNull(rs.Item("PJbankblz"), enumObjectType.StrType)
                rPROJEKT.PJbank = CheckDBNull(rs.Item("PJbank"), enumObjectType.StrType)
                rPROJEKT.PJbankbic = CheckDBNull(rs.Item("PJbankbic"), enumObjectType.StrType)
                rPROJEKT.PJbankWortlaut = CheckDBNull(rs.Item("PJbankWortlaut"), enumObjectType.StrType)

                rPROJEKT.PJbankkontoMV = CheckDBNull(rs.Item("PJbankkontoMV"), enumObjectType.StrType)
                rPROJEKT.PJbankibanMV = CheckDBNull(rs.Item("PJbankibanMV"), enumObjectType.StrType)
                rPROJEKT.PJbankMV = CheckDBNull(rs.Item("PJbankMV"), enumObjectType.StrType)
                rPROJEKT.PJbankblzMV = CheckDBNull(rs.Item("PJbankblzMV"), enumObjectType.StrType)
                rPROJEKT.PJbankbicMV = CheckDBNull(rs.Item("PJbankbicMV"), enumObjectType.StrType)

                rPROJEKT.PJbankkontoTH = CheckDBNull(rs.Item("PJbankkontoTH"), enumObjectType.StrType)
                rPROJEKT.PJbankibanTH = CheckDBNull(rs.Item("PJbankibanTH"), enumObjectType.StrType)
                rPROJEKT.PJbankTH = CheckDBNull(rs.Item("PJbankTH"), enumObjectType.StrType)
                rPROJEKT.PJbankblzTH = CheckDBNull(rs.Item("PJbankblzTH"), enumObjectType.StrType)
                rPROJEKT.PJbankbicTH = CheckDBNull(rs.Item("PJbankbicTH"), enumObjectType.StrType)
                rPROJEKT.PJbankWortlautTH = CheckDBNull(rs.Item("PJbankWortlautTH"), enumObjectType.StrType)

                rPROJEKT.PJfotodir = CheckDBNull(rs.Item("PJfotodir"), enumObjectType.StrType)
                rPROJEKT.PJprojektnrDok = CheckDBNull(rs.Item("PJprojektnrDok"), enumObjectType.LngType)
                rPROJEKT.PJprojektnrMng = CheckDBNull(rs.Item("PJprojektnrMng"), enumObjectType.LngType)
                rPROJEKT.PJgrundkosten = CheckDBNull(rs.Item("PJgrundkosten"), enumObjectType.DecType)
                ' PJweb is read with IntType, while most whole numbers in this method use LngType.
                rPROJEKT.PJweb = CheckDBNull(rs.Item("PJweb"), enumObjectType.IntType)
                rPROJEKT.PJmandant = CheckDBNull(rs.Item("PJmandant"), enumObjectType.StrType)
                rPROJEKT.PJlaufzeitHb = CheckDBNull(rs.Item("PJlaufzeitHb"), enumObjectType.DatType)
                rPROJEKT.PJlaufzeitHbMon = CheckDBNull(rs.Item("PJlaufzeitHbMon"), enumObjectType.LngType)
                rPROJEKT.PJwcd = CheckDBNull(rs.Item("PJwcd"), enumObjectType.StrType)

                ' PJland is read first because the fallback for PJland3 below copies from it.
                ' PJland2 gets no such fallback.
                rPROJEKT.PJland = CheckDBNull(rs.Item("PJland"), enumObjectType.StrType)
                rPROJEKT.PJland2 = CheckDBNull(rs.Item("PJland2"), enumObjectType.StrType)
                rPROJEKT.PJland3 = CheckDBNull(rs.Item("PJland3"), enumObjectType.StrType)
                ' An empty PJland3 falls back to PJland, so this must stay after PJland is read.
                If rPROJEKT.PJland3 = "" Then rPROJEKT.PJland3 = rPROJEKT.PJland

                rPROJEKT.PJvorkalk = CheckDBNull(rs.Item("PJvorkalk"), enumObjectType.LngType)
                rPROJEKT.PJstamm = CheckDBNull(rs.Item("PJstamm"), enumObjectType.LngType)
                rPROJEKT.PJvertrag = CheckDBNull(rs.Item("PJvertrag"), enumObjectType.DatType)

                rPROJEKT.PJrohbau = CheckDBNull(rs.Item("PJrohbau"), enumObjectType.DatType)
                rPROJEKT.PJfenster = CheckDBNull(rs.Item("PJfenster"), enumObjectType.DatType)
                rPROJEKT.PJinstall = CheckDBNull(rs.Item("PJinstall"), enumObjectType.DatType)
                rPROJEKT.PJdach = CheckDBNull(rs.Item("PJdach"), enumObjectType.DatType)
                rPROJEKT.PJfliesen = CheckDBNull(rs.Item("PJfliesen"), enumObjectType.DatType)
                rPROJEKT.PJbezug = CheckDBNull(rs.Item("PJbezug"), enumObjectType.DatType)

                ' Each VS field uses IntType and shares its stem with a date milestone read
                ' earlier: PJbaubeginn, PJrohbau, PJfenster, PJinstall, PJdach, PJfliesen,
                ' PJfertigdat and PJbezug, eight in all.
                rPROJEKT.PJbaubeginnVS = CheckDBNull(rs.Item("PJbaubeginnVS"), enumObjectType.IntType)
                rPROJEKT.PJrohbauVS = CheckDBNull(rs.Item("PJrohbauVS"), enumObjectType.IntType)
                rPROJEKT.PJfensterVS = CheckDBNull(rs.Item("PJfensterVS"), enumObjectType.IntType)
                rPROJEKT.PJinstallVS = CheckDBNull(rs.Item("PJinstallVS"), enumObjectType.IntType)
                rPROJEKT.PJdachVS = CheckDBNull(rs.Item("PJdachVS"), enumObjectType.IntType)
                rPROJEKT.PJfliesenVS = CheckDBNull(rs.Item("PJfliesenVS"), enumObjectType.IntType)
                rPROJEKT.PJfertigdatVS = CheckDBNull(rs.Item("PJfertigdatVS"), enumObjectType.IntType)
                rPROJEKT.PJbezugVS = CheckDBNull(rs.Item("PJbezugVS"), enumObjectType.IntType)

                rPROJEKT.PJuserfibu = CheckDBNull(rs.Item("PJuserfibu"), enumObjectType.StrType)
                rPROJEKT.PJuserfibu2 = CheckDBNull(rs.Item("PJuserfibu2"), enumObjectType.StrType)

                rPROJEKT.PJuserZF = CheckDBNull(rs.Item("PJuserZF"), enumObjectType.StrType)
                rPROJEKT.PJuserZF2 = CheckDBNull(rs.Item("PJuserZF2"), enumObjectType.StrType)

                rPROJEKT.PJsachb = CheckDBNull(rs.Item("PJsachb"), enumObjectType.StrType)
                rPROJEKT.PJuserMNG = CheckDBNull(rs.Item("PJuserMNG"), enumObjectType.StrType)


                ' The PJvbk columns are read on every load, whether or not nVBK is set. nVBK only
                ' changes which statement runs and whether the alias columns are read.
                rPROJEKT.PJmailref = CheckDBNull(rs.Item("PJmailref"), enumObjectType.StrType)
                rPROJEKT.PJvbkEN = CheckDBNull(rs.Item("PJvbkEN"), enumObjectType.StrType)
                rPROJEKT.PJvbkAN = CheckDBNull(rs.Item("PJvbkAN"), enumObjectType.StrType)
                rPROJEKT.PJvbkSF = CheckDBNull(rs.Item("PJvbkSF"), enumObjectType.StrType)
                rPROJEKT.PJrekreis = CheckDBNull(rs.Item("PJrekreis"), enumObjectType.StrType)
                rPROJEKT.PJvksperre = CheckDBNull(rs.Item("PJvksperre"), enumObjectType.StrType)
                rPROJEKT.PJprsperre = CheckDBNull(rs.Item("PJprsperre"), enumObjectType.StrType)
                rPROJEKT.PJkvkreg = CheckDBNull(rs.Item("PJkvkreg"), enumObjectType.DecType)

                rPROJEKT.PJkostenRE = CheckDBNull(rs.Item("PJkostenRE"), enumObjectType.DecType)
                rPROJEKT.PJkostenREvvk = CheckDBNull(rs.Item("PJkostenREvvk"), enumObjectType.DecType)

                rPROJEKT.PJerloesRE = CheckDBNull(rs.Item("PJerloesRE"), enumObjectType.DecType)
                rPROJEKT.PJmwstproz = CheckDBNull(rs.Item("PJmwstproz"), enumObjectType.DecType)

                ' PJuegabe to PJuegabe5 are dates and PJuegabeP to PJuegabeP5 are decimals, five
                ' of each, numbered the same way.
                rPROJEKT.PJuegabe = CheckDBNull(rs.Item("PJuegabe"), enumObjectType.DatType)
                rPROJEKT.PJuegabe2 = CheckDBNull(rs.Item("PJuegabe2"), enumObjectType.DatType)
                rPROJEKT.PJuegabe3 = CheckDBNull(rs.Item("PJuegabe3"), enumObjectType.DatType)
                rPROJEKT.PJuegabe4 = CheckDBNull(rs.Item("PJuegabe4"), enumObjectType.DatType)
                rPROJEKT.PJuegabe5 = CheckDBNull(rs.Item("PJuegabe5"), enumObjectType.DatType)

                rPROJEKT.PJuegabeP = CheckDBNull(rs.Item("PJuegabeP"), enumObjectType.DecType)
                rPROJEKT.PJuegabeP2 = CheckDBNull(rs.Item("PJuegabeP2"), enumObjectType.DecType)
                rPROJEKT.PJuegabeP3 = CheckDBNull(rs.Item("PJuegabeP3"), enumObjectType.DecType)
                rPROJEKT.PJuegabeP4 = CheckDBNull(rs.Item("PJuegabeP4"), enumObjectType.DecType)
                rPROJEKT.PJuegabeP5 = CheckDBNull(rs.Item("PJuegabeP5"), enumObjectType.DecType)

                rPROJEKT.PJrohliste = CheckDBNull(rs.Item("PJrohliste"), enumObjectType.StrType)
                rPROJEKT.PJlogo = CheckDBNull(rs.Item("PJlogo"), enumObjectType.StrType)

                rPROJEKT.PJdb1vj = CheckDBNull(rs.Item("PJdb1vj"), enumObjectType.DecType)
                rPROJEKT.PJgarantie = CheckDBNull(rs.Item("PJgarantie"), enumObjectType.DatType)
                rPROJEKT.PJfinanzierung = CheckDBNull(rs.Item("PJfinanzierung"), enumObjectType.StrType)
                rPROJEKT.PJanteil = CheckDBNull(rs.Item("PJanteil"), enumObjectType.DecType)

                rPROJEKT.PJbasvst = CheckDBNull(rs.Item("PJbasvst"), enumObjectType.StrType)
                rPROJEKT.PJnabzvst = CheckDBNull(rs.Item("PJnabzvst"), enumObjectType.DecType)
                rPROJEKT.PJzahlplan = CheckDBNull(rs.Item("PJzahlplan"), enumObjectType.StrType)

                rPROJEKT.PJvbkbmd = CheckDBNull(rs.Item("PJvbkbmd"), enumObjectType.StrType)

                rPROJEKT.PJekap = CheckDBNull(rs.Item("PJekap"), enumObjectType.DecType)
                rPROJEKT.PJekapD = CheckDBNull(rs.Item("PJekapD"), enumObjectType.DatType)
                rPROJEKT.PJoblg = CheckDBNull(rs.Item("PJoblg"), enumObjectType.DecType)
                rPROJEKT.PJoblgD = CheckDBNull(rs.Item("PJoblgD"), enumObjectType.DatType)

                rPROJEKT.PJhwbwert = CheckDBNull(rs.Item("PJhwbwert"), enumObjectType.DecType)
                rPROJEKT.PJhwbklasse = CheckDBNull(rs.Item("PJhwbklasse"), enumObjectType.StrType)

                rPROJEKT.PJlq = CheckDBNull(rs.Item("PJlq"), enumObjectType.LngType)
                rPROJEKT.PJlqbbf = CheckDBNull(rs.Item("PJlqbbf"), enumObjectType.LngType)
                rPROJEKT.PJlqman = CheckDBNull(rs.Item("PJlqman"), enumObjectType.LngType)
                rPROJEKT.PJliquid = CheckDBNull(rs.Item("PJliquid"), enumObjectType.DatType)
                rPROJEKT.PJfingst = CheckDBNull(rs.Item("PJfingst"), enumObjectType.LngType)
                rPROJEKT.PJfinbau = CheckDBNull(rs.Item("PJfinbau"), enumObjectType.LngType)
                rPROJEKT.PJfinbauvk = CheckDBNull(rs.Item("PJfinbauvk"), enumObjectType.DecType)
                rPROJEKT.PJeigen = CheckDBNull(rs.Item("PJeigen"), enumObjectType.LngType)
                rPROJEKT.PJzins = CheckDBNull(rs.Item("PJzins"), enumObjectType.DecType)

                ' The PQ block repeats the same eight milestone stems as the VS fields, first as
                ' dates and then, with a P suffix, as decimals.
                rPROJEKT.PQbaubeginn = CheckDBNull(rs.Item("PQbaubeginn"), enumObjectType.DatType)
                rPROJEKT.PQrohbau = CheckDBNull(rs.Item("PQrohbau"), enumObjectType.DatType)
                rPROJEKT.PQdach = CheckDBNull(rs.Item("PQdach"), enumObjectType.DatType)
                rPROJEKT.PQinstall = CheckDBNull(rs.Item("PQinstall"), enumObjectType.DatType)
                rPROJEKT.PQfenster = CheckDBNull(rs.Item("PQfenster"), enumObjectType.DatType)
                rPROJEKT.PQfliesen = CheckDBNull(rs.Item("PQfliesen"), enumObjectType.DatType)
                rPROJEKT.PQbezug = CheckDBNull(rs.Item("PQbezug"), enumObjectType.DatType)
                rPROJEKT.PQfertigdat = CheckDBNull(rs.Item("PQfertigdat"), enumObjectType.DatType)

                rPROJEKT.PQbaubeginnP = CheckDBNull(rs.Item("PQbaubeginnP"), enumObjectType.DecType)
                rPROJEKT.PQrohbauP = CheckDBNull(rs.Item("PQrohbauP"), enumObjectType.DecType)
                rPROJEKT.PQdachP = CheckDBNull(rs.Item("PQdachP"), enumObjectType.DecType)
                rPROJEKT.PQinstallP = CheckDBNull(rs.Item("PQinstallP"), enumObjectType.DecType)
                rPROJEKT.PQfensterP = CheckDBNull(rs.Item("PQfensterP"), enumObjectType.DecType)
                rPROJEKT.PQfliesenP = CheckDBNull(rs.Item("PQfliesenP"), enumObjectType.DecType)
                rPROJEKT.PQbezugP = CheckDBNull(rs.Item("PQbezugP"), enumObjectType.DecType)
                rPROJEKT.PQfertigdatP = CheckDBNull(rs.Item("PQfertigdatP"), enumObjectType.DecType)


                rPROJEKT.PJpwaexport = CheckDBNull(rs.Item("PJpwaexport"), enumObjectType.StrType)
                rPROJEKT.PJpwaemail = CheckDBNull(rs.Item("PJpwaemail"), enumObjectType.StrType)
                rPROJEKT.PJpwaurl = CheckDBNull(rs.Item("PJpwaurl"), enumObjectType.StrType)

                rPROJEKT.PJteamlk = CheckDBNull(rs.Item("PJteamlk"), enumObjectType.StrType)
                rPROJEKT.PJteamlp = CheckDBNull(rs.Item("PJteamlp"), enumObjectType.StrType)
                rPROJEKT.PJteamvk = CheckDBNull(rs.Item("PJteamvk"), enumObjectType.StrType)
                rPROJEKT.PJteambl = CheckDBNull(rs.Item("PJteambl"), enumObjectType.StrType)

                rPROJEKT.PJfoto = CheckDBNull(rs.Item("PJfoto"), enumObjectType.LngType)
                rPROJEKT.PJaedatBAS = CheckDBNull(rs.Item("PJaedatBAS"), enumObjectType.DatType)
                rPROJEKT.PJaeuserBAS = CheckDBNull(rs.Item("PJaeuserBAS"), enumObjectType.StrType)
                ' Here PJloek is never "*", because those rows are skipped above.
                rPROJEKT.PJloek = CheckDBNull(rs.Item("PJloek"), enumObjectType.StrType)

                ' The change and creation stamps are copied as stored; nothing in this method
                ' updates them.
                rPROJEKT.PJaeda = CheckDBNull(rs.Item("PJaeda"), enumObjectType.DatType)
                rPROJEKT.PJaeuser = CheckDBNull(rs.Item("PJaeuser"), enumObjectType.StrType)
                rPROJEKT.PJerda = CheckDBNull(rs.Item("PJerda"), enumObjectType.DatType)
                rPROJEKT.PJeruser = CheckDBNull(rs.Item("PJeruser"), enumObjectType.StrType)

                ' The alias columns only exist in the joined statements. Reading them after the
                ' plain nVBK statement would fail on the first row and end in the error handler.
                If Not nVBK Then
                    ' Each alias belongs to one address column of the join: AD1 to PJadbauherr,
                    ' AD2 to PJadbauleiter, AD3 to PJadfinbank, AD4 to PJadtreuhaender, AD5 to
                    ' PJadhausverwaltung and AD6 to PJadversicherung. A LEFT JOIN with no matching
                    ' ADRESSE row yields NULL here, which goes through CheckDBNull like any other
                    ' column. After the nVBK statement these fields are not assigned and keep
                    ' whatever a new PROJEKT holds.
                    rPROJEKT._AD1sube = CheckDBNull(rs.Item("AD1sube"), enumObjectType.StrType)
                    rPROJEKT._AD2sube = CheckDBNull(rs.Item("AD2sube"), enumObjectType.StrType)
                    rPROJEKT._AD3sube = CheckDBNull(rs.Item("AD3sube"), enumObjectType.StrType)
                    rPROJEKT._AD4sube = CheckDBNull(rs.Item("AD4sube"), enumObjectType.StrType)
                    rPROJEKT._AD5sube = CheckDBNull(rs.Item("AD5sube"), enumObjectType.StrType)
                    rPROJEKT._AD6sube = CheckDBNull(rs.Item("AD6sube"), enumObjectType.StrType)


                    ' The counts come from subqueries, so they reflect TOPS at the time of the
                    ' query and are not kept up to date afterwards.
                    rPROJEKT._EHges = CheckDBNull(rs.Item("EHges"), enumObjectType.LngType)
                    ' EHverk counts the subset of the EHges rows whose TOPehstatus is '4', so it
                    ' never exceeds EHges, and APverk relates to APges in the same way. The two
                    ' unit-type lists share no code, so a TOPS row adds to at most one of EHges
                    ' and APges, and types in neither list are not counted. Example: 10 TOPS rows
                    ' of type 'W', 3 of them at status '4', give EHges 10 and EHverk 3.
                    rPROJEKT._EHverk = CheckDBNull(rs.Item("EHverk"), enumObjectType.LngType)
                    rPROJEKT._APges = CheckDBNull(rs.Item("APges"), enumObjectType.LngType)
                    rPROJEKT._APverk = CheckDBNull(rs.Item("APverk"), enumObjectType.LngType)

                End If

                ' The key is the 1-based count of rows kept, not the project number. Keys run 1 to
                ' Count without gaps even when rows are skipped. They follow the PJkurzzeichen
                ' order of the statement.
                lstPROJEKT.Add(lPROJEKTCount, rPROJEKT)
            End If
        End While

        ' This is reached only when every row was read without error.
        rs.Close()
        ' Ends the Sub on success. Without it, execution would fall into the handler, close rs a
        ' second time and show a message box.
        Exit Sub

' Any runtime error after On Error GoTo Err_, including one inside the row loop, jumps here, and
' the remaining rows are not read.
Err_:
        ' The check matters when the error came before ExecuteReader returned, because rs is then
        ' still Nothing. Otherwise the reader is closed so it does not stay open on gCnn.
        If rs IsNot Nothing Then rs.Close()
        ' The error is not raised again and there is no Resume, so after the box is dismissed the
        ' Sub returns normally to its caller.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT")
    End Sub

    ''' <summary>
    ''' The argument is looked up as a key of lstPROJEKT, whose keys are load positions. A key that
    ''' was not loaded gives Nothing, and any exception during the lookup also gives Nothing.
    ''' </summary>
    Public Function Get_PROJEKT(ByVal mPJprojektnr As Long) As PROJEKT
        ' The non-generic SortedList indexer returns Nothing for a key it does not hold, so the
        ' Catch is only reached when the lookup itself throws.
        Try
            ' The parameter is typed Long, matching the Long keys added by Load_PROJEKT_Liste, so
            ' key comparison inside the SortedList never meets mixed numeric types. To visit every
            ' loaded project, call this with 1 through Count_PROJEKT.
            Get_PROJEKT = lstPROJEKT(mPJprojektnr)
        Catch ex As Exception
            ' Callers therefore get Nothing both for a missing key and for a failed lookup, and
            ' cannot tell the two apart.
            Get_PROJEKT = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The setter ignores the value, so the count can only change by reloading.
    ''' </summary>
    Public Property Count_PROJEKT() As Long
        Get
            ' This is the number of rows kept in the last load, which equals the highest key.
            Return lstPROJEKT.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
