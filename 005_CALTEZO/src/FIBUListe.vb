Imports GCON.syKonstanten
Imports GCON.syFunktionen
''' <summary>
''' Holds the FIBU rows from one query as FIBU objects in an in-memory list: Load_FIBU_Liste fills
''' the list, and Get_FIBU and Count_FIBU read from it afterwards.
''' </summary>
Public Class FIBUListe
    ''' <summary>
    ''' Keys are the Long values of the row counter, numbered 1 to n in the order rows were kept,
    ''' and values are FIBU objects. Because the counter rises by one for each kept row, keys never
    ''' repeat, so the SortedList Add call cannot fail on a duplicate key.
    ''' </summary>
    Private lstAR As New SortedList
    ''' <summary>
    ''' Builds one SELECT joining FIBU to seven other tables, runs it on gCnn, filters each row by
    ''' mandant and area, and turns each remaining row into a FIBU object stored in lstAR. gSQLlimit
    ''' goes straight after SELECT and gSQLwhere after the last join, so each must be empty or a
    ''' complete clause with its own keyword. nMandant "*ALL" turns off the mandant match.
    ''' </summary>
    Public Sub Load_FIBU_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nMandant As String, ByVal PARFB2 As Parameter)
        Dim rec_FIBU As FIBU
        Dim gFilter As String
        Dim counter As Long

        ' Each load replaces what an earlier load stored. If an error stops the loop, the list
        ' keeps only the rows added before the error.
        lstAR.Clear()

        '-----------------------------------------------------------------------------------------------------------------------
        ' 30.01.2009
        'Problem: wenn die Fällingkeit nicht gepflegt ist spring die Rechnung aus der Anzeige raus!!!!
        '-----------------------------------------------------------------------------------------------------------------------

        On Error GoTo ErrorHandler

        ' The joins are nested in parentheses, one pair per join, as the Jet/Access OLE DB SQL
        ' dialect requires for several joins in one FROM. Every join is a LEFT JOIN, so each FIBU
        ' row that gSQLwhere lets through comes back even with no matching partner row. In that
        ' case the partner's columns are NULL. GEWERKE is matched through ER's columns, so it can
        ' only match when an ER row matched. Docs is a correlated subquery that returns one
        ' DARstoreid for the AR invoice number.
        gFilter = "SELECT " & gSQLlimit & " FIBU.*, " &
                " AR.ARKvertragsart, AR.ARKsteuertyp, AR.ARKbelegnummer, AR.ARKdatum, AR.ARKstoreid, AR.ARKstoreid2, " &
                "AR.ARKrechart, AR.ARKmandant, AR.ARKvbkSF, AR.ARKnetto, AR.ARKbrutto, " &
                 " (SELECT TOP 1 DARstoreid from DOK_AR WHERE AR.ARKarechnungsnr = DOK_AR.DARrechnungsnr) as Docs, " &
                " PROJEKT.PJprojektnr, PROJEKT.PJbereich, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " &
                "PROJEKT.PJbereich, PROJEKT.PJmandant, PROJEKT.PJsteuertyp, PROJEKT.PJvbkEN, PROJEKT.PJvbkAN, " &
                "PROJEKT.PJvbkSF, PROJEKT.PJbank, PROJEKT.PJbankbic, PROJEKT.PJbankiban, PROJEKT.PJbankwortlaut, " &
                " KVERTRAG.KVKkonto, " &
                " ADRESSE.ADsube, ADRESSE.ADkonto, ADRESSE.ADkontoDeb, ADRESSE.ADbank, " &
                "ADRESSE.ADbankbic, ADRESSE.ADbankiban, ADRESSE.ADland, ADRESSE.ADplz, " &
                "ADRESSE.ADort, ADRESSE.ADstrasse, " &
                " ER.ERwvnr, ER.ERposnr, ER.ERgewgruppe, ER.ERgewerknr, ER.ERerechnungsnr, " &
                "ER.ERdatum, ER.ERstoreid, ER.ERstoreid2, ERrechnungsart, ER.ERprojektlfd, ER.ERnetto, " &
                "ER.ERbrutto, ER.Erfaellig2, ER.Erfaellig, ER.ERdatbezahlt, ER.ERzahlbetrag, ER.ERebdatum, ER.ERrrBrutto, " &
                "ER.ERrlBrutto, ERhrBrutto, ERfbuser, ERfbuser2, ERfbdatum, ERfbdatum2, ERbemerkung, " &
                " GEWERKE.GEWnummer, GEWERKE.GEWbezeichnung, GEWERKE.GEWkonto, GEWERKE.GEWkostst, GEWERKE.GEWkosttr, " &
                " ER_BUCH.ERBid, ER_BUCH.ERBbarcode, ER_BUCH.ERBsube, ER_BUCH.ERBmandant, ER_BUCH.ERBstoreid, ER_BUCH.ERBerda " &
                " FROM (((((((FIBU " &
                " LEFT JOIN AR on FIBU.FIBarechnungsnr = AR.ARKarechnungsnr) " &
                " LEFT JOIN PROJEKT on FIBU.FIBprojektnr = PROJEKT.PJprojektnr) " &
                " LEFT JOIN KVERTRAG on FIBU.FIBvertragsnr = KVERTRAG.KVKvertragsnr) " &
                " LEFT JOIN ADRESSE on FIBU.FIBadnr = ADRESSE.ADadnr) " &
                " LEFT JOIN ER on FIBU.FIBrechnungsnr = ER.ERwvnr and FIBU.FIBposnr = ER.ERposnr) " &
                " LEFT JOIN GEWERKE on ER.ERprojektnr = GEWERKE.GEWprojektnr and " &
                " ER.ERbaulos = GEWERKE.GEWbaulos and " &
                " ER.ERgewgruppe = GEWERKE.GEWgewgruppe and " &
                " ER.ERgewerknr = GEWERKE.GEWgewerknr) " &
                " LEFT JOIN ER_BUCH on FIBU.FIBvertragsnr = ER_BUCH.ERBid) " & gSQLwhere

        ' Writes the full SQL text to the trace listeners, so the exact statement can be checked
        ' when a list comes out empty or wrong.
        Trace.WriteLine("FIBUDetail: " & gFilter)

        ' gCnn must already be open, because ExecuteReader needs an open connection.
        Dim gcom1 As New OleDb.OleDbCommand(gFilter, gCnn)
        Dim greader As OleDb.OleDbDataReader
        greader = gcom1.ExecuteReader
        ' Reads forward through the result once. Every rule below either skips the row with
        ' Continue While or ends by adding exactly one record.
        While greader.Read
            '--------------------------------------------------------------------------------
            'nur wenn der Mandant ins Spiel kommt
            '--------------------------------------------------------------------------------
            If CheckDBNull(greader!PJmandant, enumObjectType.StrType) = "*NO" Then Continue While
            ' A row is dropped if either its project mandant or its AR mandant is "*NO". This
            ' check runs before the nMandant test, so such rows are dropped even when nMandant is
            ' "*ALL".
            If CheckDBNull(greader!ARKmandant, enumObjectType.StrType) = "*NO" Then Continue While

            ' Unless nMandant is "*ALL", a row is kept if at least one of its three mandant
            ' columns equals nMandant. Example: nMandant "02" with PJmandant "01", ARKmandant ""
            ' and ERBmandant "02" keeps the row. If none of the three is "02", the row is skipped.
            If nMandant <> "*ALL" And
                CheckDBNull(greader!PJmandant, enumObjectType.StrType) <> nMandant And
            CheckDBNull(greader!ARKmandant, enumObjectType.StrType) <> nMandant And
            CheckDBNull(greader!ERBmandant, enumObjectType.StrType) <> nMandant Then Continue While 'Projekt & AR & ER Mandant trifft nicht zu

            ' Rows with a project number are kept only when the A_BO.LadeCodebezeichnung_6 call,
            ' given "BEREICH" and the row's PJbereich, returns "J". And does not short-circuit, so
            ' that call runs for every row, but its result only matters when FIBprojektnr is not
            ' 0.
            If CheckDBNull(greader!FIBprojektnr, enumObjectType.LngType) <> 0 And
                A_BO.LadeCodebezeichnung_6("BEREICH", CheckDBNull(greader!PJbereich, enumObjectType.StrType)) <> "J" Then Continue While

            ' Counts only rows that passed every filter, so keys stay contiguous.
            counter += 1

            rec_FIBU = New FIBU
            ' Each column is converted by CheckDBNull to the type named by the enum. FIB columns
            ' come from FIBU.*, and the underscore fields take the joined tables' columns under
            ' the aliases used in the SELECT.
            rec_FIBU.FIBid = CheckDBNull(greader!FIBid, enumObjectType.LngType)
            rec_FIBU.FIBkzEA = CheckDBNull(greader!FIBkzEA, enumObjectType.StrType)
            rec_FIBU.FIBprojektnr = CheckDBNull(greader!FIBprojektnr, enumObjectType.LngType)
            rec_FIBU.FIBvertragsnr = CheckDBNull(greader!FIBvertragsnr, enumObjectType.LngType)
            rec_FIBU.FIBarechnungsnr = CheckDBNull(greader!FIBarechnungsnr, enumObjectType.LngType)
            rec_FIBU.FIBrechnungsnr = CheckDBNull(greader!FIBrechnungsnr, enumObjectType.LngType)
            rec_FIBU.FIBposnr = CheckDBNull(greader!FIBposnr, enumObjectType.LngType)
            rec_FIBU.FIBadnr = CheckDBNull(greader!FIBadnr, enumObjectType.LngType)
            rec_FIBU.FIBadnr2 = CheckDBNull(greader!FIBadnr2, enumObjectType.LngType)
            rec_FIBU.FIBuser = CheckDBNull(greader!FIBuser, enumObjectType.StrType)
            rec_FIBU.FIBdatum = CheckDBNull(greader!FIBdatum, enumObjectType.DatType)
            rec_FIBU.FIBkzman = CheckDBNull(greader!FIBkzman, enumObjectType.StrType)
            rec_FIBU.FIBstoreid = CheckDBNull(greader!FIBstoreid, enumObjectType.LngType)
            rec_FIBU.FIBgebucht = CheckDBNull(greader!FIBgebucht, enumObjectType.StrType)
            rec_FIBU.FIBguid = CheckDBNull(greader!FIBguid, enumObjectType.StrType)
            rec_FIBU.FIBtanimg = CheckDBNull(greader!FIBtanimg, enumObjectType.LngType)
            rec_FIBU.FIBsaldo = CheckDBNull(greader!FIBsaldo, enumObjectType.CurType)
            rec_FIBU._PJbereich = CheckDBNull(greader!PJbereich, enumObjectType.StrType)
            rec_FIBU._PJname = CheckDBNull(greader!PJname, enumObjectType.StrType)
            rec_FIBU._PJkurzzeichen = CheckDBNull(greader!PJkurzzeichen, enumObjectType.StrType)
            rec_FIBU._PJmandant = CheckDBNull(greader!PJmandant, enumObjectType.StrType)
            rec_FIBU._PJsteuertyp = CheckDBNull(greader!PJsteuertyp, enumObjectType.StrType)
            rec_FIBU._PJvbkEN = CheckDBNull(greader!PJvbkEN, enumObjectType.StrType)
            rec_FIBU._PJvbkAN = CheckDBNull(greader!PJvbkAN, enumObjectType.StrType)
            rec_FIBU._PJvbkSF = CheckDBNull(greader!PJvbkSF, enumObjectType.StrType)
            rec_FIBU._PJbank = CheckDBNull(greader!PJbank, enumObjectType.StrType)
            rec_FIBU._PJbankbic = CheckDBNull(greader!PJbankbic, enumObjectType.StrType)
            rec_FIBU._PJbankiban = CheckDBNull(greader!PJbankiban, enumObjectType.StrType)
            rec_FIBU._PJbankwortlaut = CheckDBNull(greader!PJbankwortlaut, enumObjectType.StrType)
            rec_FIBU._ADsube = CheckDBNull(greader!ADsube, enumObjectType.StrType)
            rec_FIBU._ADkonto = CheckDBNull(greader!ADkonto, enumObjectType.StrType)
            rec_FIBU._ADkontoDeb = CheckDBNull(greader!ADkontoDeb, enumObjectType.StrType)
            rec_FIBU._ADbank = CheckDBNull(greader!ADbank, enumObjectType.StrType)
            rec_FIBU._ADbankbic = CheckDBNull(greader!ADbankbic, enumObjectType.StrType)
            rec_FIBU._ADbankiban = CheckDBNull(greader!ADbankiban, enumObjectType.StrType)
            rec_FIBU._ADstrasse = CheckDBNull(greader!ADstrasse, enumObjectType.StrType)
            rec_FIBU._ADland = CheckDBNull(greader!ADland, enumObjectType.StrType)
            rec_FIBU._ADplz = CheckDBNull(greader!ADplz, enumObjectType.StrType)
            rec_FIBU._ADort = CheckDBNull(greader!ADort, enumObjectType.StrType)
            rec_FIBU._KVKkonto = CheckDBNull(greader!KVKkonto, enumObjectType.StrType)
            rec_FIBU._ARKmandant = CheckDBNull(greader!ARKmandant, enumObjectType.StrType)
            rec_FIBU._ARKvbkSF = CheckDBNull(greader!ARKvbkSF, enumObjectType.StrType)
            rec_FIBU._ARKrechart = CheckDBNull(greader!ARKrechart, enumObjectType.StrType)
            rec_FIBU._ARKvertragsart = CheckDBNull(greader!ARKvertragsart, enumObjectType.StrType)
            rec_FIBU._ARKsteuertyp = CheckDBNull(greader!ARKsteuertyp, enumObjectType.StrType)
            rec_FIBU._ARKbelegnummer = CheckDBNull(greader!ARKbelegnummer, enumObjectType.StrType)
            rec_FIBU._ARKdatum = CheckDBNull(greader!ARKdatum, enumObjectType.DatType)
            rec_FIBU._ARKstoreid = CheckDBNull(greader!ARKstoreid, enumObjectType.LngType)
            rec_FIBU._ARKstoreid2 = CheckDBNull(greader!ARKstoreid2, enumObjectType.LngType)
            ' Docs is the alias that the correlated DOK_AR subquery received in the SELECT.
            rec_FIBU._ARdocs = CheckDBNull(greader!Docs, enumObjectType.LngType)

            '30.01.2009
            If rec_FIBU.FIBprojektnr = 0 Then
                ' When there is no project number, the project-level mandant and vbkSF fields take
                ' the AR header's values, whatever the PROJEKT join supplied.
                rec_FIBU._PJmandant = rec_FIBU._ARKmandant
                rec_FIBU._PJvbkSF = rec_FIBU._ARKvbkSF
            End If


            ' ER columns come from the join on FIBrechnungsnr and FIBposnr together. A FIBU row
            ' whose pair has no ER match gets the values CheckDBNull produces for NULL.
            rec_FIBU._ERwvnr = CheckDBNull(greader!ERwvnr, enumObjectType.LngType)
            rec_FIBU._ERposnr = CheckDBNull(greader!ERposnr, enumObjectType.LngType)
            rec_FIBU._ERgewgruppe = CheckDBNull(greader!ERgewgruppe, enumObjectType.StrType)
            rec_FIBU._ERgewerknr = CheckDBNull(greader!ERgewerknr, enumObjectType.StrType)
            rec_FIBU._ERerechnungsnr = CheckDBNull(greader!ERerechnungsnr, enumObjectType.StrType)
            rec_FIBU._ERdatum = CheckDBNull(greader!ERdatum, enumObjectType.DatType)
            rec_FIBU._ERstoreid = CheckDBNull(greader!ERstoreid, enumObjectType.LngType)
            rec_FIBU._ERstoreid2 = CheckDBNull(greader!ERstoreid2, enumObjectType.LngType)
            rec_FIBU._ERrechnungsart = CheckDBNull(greader!ERrechnungsart, enumObjectType.StrType)
            rec_FIBU._ERfaellig2 = CheckDBNull(greader!ERfaellig2, enumObjectType.DatType)
            rec_FIBU._ERfaellig = CheckDBNull(greader!ERfaellig, enumObjectType.DatType)
            rec_FIBU._ERzahlbetrag = CheckDBNull(greader!ERzahlbetrag, enumObjectType.CurType)
            rec_FIBU._ERdatbezahlt = CheckDBNull(greader!ERdatbezahlt, enumObjectType.DatType)
            rec_FIBU._ERebdatum = CheckDBNull(greader!ERebdatum, enumObjectType.DatType)
            rec_FIBU._ERrrBrutto = CheckDBNull(greader!ERrrBrutto, enumObjectType.CurType)
            rec_FIBU._ERrlBrutto = CheckDBNull(greader!ERrlBrutto, enumObjectType.CurType)
            rec_FIBU._ERhrBrutto = CheckDBNull(greader!ERhrBrutto, enumObjectType.CurType)
            rec_FIBU._ERfbdatum = CheckDBNull(greader!ERfbdatum, enumObjectType.DatType)
            rec_FIBU._ERfbdatum2 = CheckDBNull(greader!ERfbdatum2, enumObjectType.DatType) '30.03.2011
            rec_FIBU._ERfbuser = CheckDBNull(greader!ERfbuser, enumObjectType.StrType)
            rec_FIBU._ERfbuser2 = CheckDBNull(greader!ERfbuser2, enumObjectType.StrType)
            rec_FIBU._ERbemerkung = CheckDBNull(greader!ERbemerkung, enumObjectType.StrType)

            ' These fields depend on a match on ER's project, baulos, group and gewerk number, so
            ' they only carry data when the ER join matched as well.
            rec_FIBU._GEWkonto = CheckDBNull(greader!GEWkonto, enumObjectType.StrType)
            rec_FIBU._GEWkostst = CheckDBNull(greader!GEWkostst, enumObjectType.StrType)
            rec_FIBU._GEWkosttr = CheckDBNull(greader!GEWkosttr, enumObjectType.StrType)
            rec_FIBU._GEWnummer = CheckDBNull(greader!GEWnummer, enumObjectType.StrType)
            rec_FIBU._GEWbezeichnung = CheckDBNull(greader!GEWbezeichnung, enumObjectType.StrType)

            If rec_FIBU.FIBkzEA = "E" Then
                ' For "E" rows, the internal number, net and gross come from ER. An empty
                ' ERprojektlfd is stored as "0" rather than "".
                rec_FIBU._RENRint = GCON.syFunktionen.CheckDBNull(greader!ERprojektlfd, enumObjectType.StrType)
                If rec_FIBU._RENRint = "" Then rec_FIBU._RENRint = "0"
                rec_FIBU._Netto = CheckDBNull(greader!ERnetto, enumObjectType.CurType)
                rec_FIBU._Brutto = CheckDBNull(greader!ERbrutto, enumObjectType.CurType)
            Else
                rec_FIBU._RENRint = ""
                ' Every other kind, "B" included, first takes net and gross from the AR header and
                ' clears the internal number.
                rec_FIBU._Netto = CheckDBNull(greader!ARKnetto, enumObjectType.CurType)
                rec_FIBU._Brutto = CheckDBNull(greader!ARKbrutto, enumObjectType.CurType)
            End If
            '-------------------------------------------------
            If rec_FIBU.FIBkzEA = "B" Then
                ' "B" is tested after the E/else branch, so a "B" row overwrites what the else
                ' branch set. Net and gross become 0, the internal number becomes the ER_BUCH
                ' barcode (for example 4711 gives 4711), and the date, mandant, store ids and sube
                ' come from ER_BUCH. The _PJmandant set here replaces the value used for display,
                ' but the mandant filter above has already run on the raw columns.
                rec_FIBU._RENRint = GCON.syFunktionen.CheckDBNull(greader!ERBbarcode, enumObjectType.LngType)
                rec_FIBU._ERdatum = GCON.syFunktionen.CheckDBNull(greader!ERBerda, enumObjectType.DatType)
                rec_FIBU._Netto = 0
                rec_FIBU._Brutto = 0
                rec_FIBU._PJmandant = GCON.syFunktionen.CheckDBNull(greader!ERBmandant, enumObjectType.StrType)
                rec_FIBU._ERstoreid = 0
                rec_FIBU._ERstoreid2 = GCON.syFunktionen.CheckDBNull(greader!ERBstoreid, enumObjectType.LngType)
                rec_FIBU._ADsube = GCON.syFunktionen.CheckDBNull(greader!ERBsube, enumObjectType.StrType)
            End If

            ' The key is the counter, not any invoice number from the row.
            lstAR.Add(counter, rec_FIBU)
        End While
        ' The reader is closed before returning on the normal path.
        greader.Close()

        ' Stops the normal path from running on into the handler code.
        Exit Sub
ErrorHandler:
        ' Reached through On Error GoTo from any failing statement, including the query itself.
        ' greader may still be Nothing or closed, so both cases are checked before closing. The
        ' error is shown in a message box rather than passed on, so the caller gets no error
        ' signal and lstAR may be partly filled.
        If greader IsNot Nothing AndAlso Not greader.IsClosed Then greader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_FIBU")
    End Sub

    ''' <summary>
    ''' Looks up by the counter key that the load assigned (1 for the first kept row), not by a
    ''' value stored in the record. A non-generic SortedList returns Nothing for a missing key. The
    ''' Catch also turns lookup exceptions into Nothing.
    ''' </summary>
    Public Function Get_FIBU(ByVal mFIBrechnungsnr As Long) As FIBU
        Try
            Get_FIBU = lstAR.Item(mFIBrechnungsnr)
        Catch
            Get_FIBU = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns how many rows the last load kept, so callers can walk Get_FIBU from 1 to this count.
    ''' Assigning a value has no effect.
    ''' </summary>
    Public Property Count_FIBU() As Long
        Get
            Count_FIBU = lstAR.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
