Option Explicit On
Imports GCON
Imports System.Data.OleDb
Public Class ARListe
    ''' <summary>
    ''' Holds the rows of the most recent load, keyed by a 1-based running number in the order the
    ''' reader returned them (first row 1, second row 2, and so on), so enumeration follows read
    ''' order.
    ''' </summary>
    Dim lstAR As New SortedList

    ''' <summary>
    ''' Replaces the list contents with one AR per row of the joined query. gSQLlimit is placed
    ''' directly after SELECT, so a value such as "TOP 100" yields "SELECT TOP 100 AR.*"; gSQLwhere
    ''' is appended after the FROM clause.
    ''' </summary>
    Sub Load_AR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim Count As Int64

        ' Clearing first means each call replaces earlier results. If an error interrupts the
        ' read, only the rows added before the error remain.
        lstAR.Clear()

        ' Any runtime error from here on jumps to fehler, which shows the error number and
        ' description and then leaves through ende. The caller gets no exception and can only see
        ' the result through Count_AR or Get_AR.
        On Error GoTo fehler

        ' The caller's filter is passed through gSQLwhereComplete together with the project number
        ' column name before it is appended to the SQL text.
        gSQLwhere = gSQLwhereComplete("ARKprojektnr", gSQLwhere)

        Dim lcAR As AR

        Dim myCommand As OleDbCommand
        Dim myReader As OleDbDataReader

        ' The subquery yields 1 when at least one DOK_AR row has this invoice number and NULL when
        ' none does. The address table is joined twice under two aliases, so its ADsube column is
        ' renamed AD1sube and AD2sube to keep both values apart. The nested parentheses around the
        ' joins follow the Access/Jet SQL rule for chaining several joins. Every join is LEFT, so
        ' an AR row without a matching address, project or contract is still returned, with NULLs
        ' in the joined columns.
        Dim vSQL As String = "SELECT " + gSQLlimit + " AR.*, " + _
                                    " (SELECT TOP 1 1 from DOK_AR WHERE AR.ARKarechnungsnr = DOK_AR.DARrechnungsnr) as Docs, " + _
                                    " ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, " + _
                                    " KVERTRAG.KVKtops, " + _
                                    " PROJEKT.PJmandant, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, PROJEKT.PJland, PROJEKT.PJwcd, PROJEKT.PJsachb " + _
                              " FROM ((((AR LEFT JOIN ADRESSE ON AR.ARKadnr = ADRESSE.ADadnr) LEFT JOIN PROJEKT on AR.ARKprojektnr = PROJEKT.PJprojektnr) LEFT JOIN ADRESSE AS ADRESSE2 on AR.ARKadnr2 = ADRESSE2.ADadnr) LEFT JOIN KVERTRAG on AR.ARKvertragsnr = KVERTRAG.KVKvertragsnr) " + _
                                   gSQLwhere

        myCommand = New OleDbCommand(vSQL, gCnn)

        myReader = myCommand.ExecuteReader()

        While myReader.Read()
            ' Count starts at 0 and is incremented before Add, so keys run 1, 2, 3 and no key
            ' repeats within one load.
            Count = Count + 1
            lcAR = New AR
            ' Every column goes through CheckDBNull with its target type, so NULLs from the table
            ' or from the LEFT JOINs are converted before assignment.
            lcAR.ARKarechnungsnr = CheckDBNull(myReader.Item("ARKarechnungsnr"), enumObjectType.objLong)
            lcAR.ARKvertragsnr = CheckDBNull(myReader.Item("ARKvertragsnr"), enumObjectType.objLong)
            lcAR.ARKadnr = CheckDBNull(myReader.Item("ARKadnr"), enumObjectType.objLong)
            lcAR.ARKadnr2 = CheckDBNull(myReader.Item("ARKadnr2"), enumObjectType.objLong)
            lcAR.ARKprojektnr = CheckDBNull(myReader.Item("ARKprojektnr"), enumObjectType.objLong)
            lcAR.ARKbelegnummer = CheckDBNull(myReader.Item("ARKbelegnummer"), enumObjectType.objString)
            lcAR.ARKvertragsart = CheckDBNull(myReader.Item("ARKvertragsart"), enumObjectType.objString)
            lcAR.ARKsteuertyp = CheckDBNull(myReader.Item("ARKsteuertyp"), enumObjectType.objString)
            lcAR.ARKdatum = CheckDBNull(myReader.Item("ARKdatum"), enumObjectType.objDate)
            lcAR.ARKnetto = CheckDBNull(myReader.Item("ARKnetto"), enumObjectType.objDecimal)
            lcAR.ARKmwstproz = CheckDBNull(myReader.Item("ARKmwstproz"), enumObjectType.objDecimal)
            lcAR.ARKmwst = CheckDBNull(myReader.Item("ARKmwst"), enumObjectType.objDecimal)
            lcAR.ARKbrutto = CheckDBNull(myReader.Item("ARKbrutto"), enumObjectType.objDecimal)
            lcAR.ARKfaelligtext = CheckDBNull(myReader.Item("ARKfaelligtext"), enumObjectType.objString)
            lcAR.ARKfaellig = CheckDBNull(myReader.Item("ARKfaellig"), enumObjectType.objDate)
            lcAR.ARKbezahlt = CheckDBNull(myReader.Item("ARKbezahlt"), enumObjectType.objDecimal)
            lcAR.ARKdatbezahlt = CheckDBNull(myReader.Item("ARKdatbezahlt"), enumObjectType.objDate)
            lcAR.ARKoffen = CheckDBNull(myReader.Item("ARKoffen"), enumObjectType.objDecimal)
            lcAR.ARKausbuchkz = CheckDBNull(myReader.Item("ARKausbuchkz"), enumObjectType.objInteger)
            lcAR.ARKmahnsperre = CheckDBNull(myReader.Item("ARKmahnsperre"), enumObjectType.objInteger)
            lcAR.ARKmahnstufe = CheckDBNull(myReader.Item("ARKmahnstufe"), enumObjectType.objString)
            lcAR.ARKmahndatum = CheckDBNull(myReader.Item("ARKmahndatum"), enumObjectType.objDate)
            lcAR.ARKgfnummer = CheckDBNull(myReader.Item("ARKgfnummer"), enumObjectType.objLong)
            lcAR.ARKgfnrpos = CheckDBNull(myReader.Item("ARKgfnrpos"), enumObjectType.objLong)
            lcAR.ARKstoreid = CheckDBNull(myReader.Item("ARKstoreid"), enumObjectType.objLong)
            lcAR.ARKstoreid2 = CheckDBNull(myReader.Item("ARKstoreid2"), enumObjectType.objLong)
            lcAR.ARKstatus = CheckDBNull(myReader.Item("ARKstatus"), enumObjectType.objString)
            lcAR.ARKrechart = CheckDBNull(myReader.Item("ARKrechart"), enumObjectType.objString)
            lcAR.ARKazok = CheckDBNull(myReader.Item("ARKazok"), enumObjectType.objString)
            lcAR.ARKlzr = CheckDBNull(myReader.Item("ARKlzr"), enumObjectType.objString)
            lcAR.ARKskonto = CheckDBNull(myReader.Item("ARKskonto"), enumObjectType.objDecimal)
            lcAR.ARKrabatt = CheckDBNull(myReader.Item("ARKrabatt"), enumObjectType.objDecimal)
            lcAR.ARKktext = CheckDBNull(myReader.Item("ARKktext"), enumObjectType.objString)
            lcAR.ARKftext = CheckDBNull(myReader.Item("ARKftext"), enumObjectType.objString)
            lcAR.ARKbenutzerfuer = CheckDBNull(myReader.Item("ARKbenutzerfuer"), enumObjectType.objString)
            lcAR.ARKleistungszeitraum = CheckDBNull(myReader.Item("ARKleistungszeitraum"), enumObjectType.objString)
            lcAR.ARKbuchkz = CheckDBNull(myReader.Item("ARKbuchkz"), enumObjectType.objString)
            lcAR.ARKrekreis = CheckDBNull(myReader.Item("ARKrekreis"), enumObjectType.objString)
            lcAR.ARKmandant = CheckDBNull(myReader.Item("ARKmandant"), enumObjectType.objString)
            lcAR.ARKvbkSF = CheckDBNull(myReader.Item("ARKvbkSF"), enumObjectType.objString)
            lcAR.ARKeinbehalt = CheckDBNull(myReader.Item("ARKeinbehalt"), enumObjectType.objDecimal)
            lcAR.ARKeinbehaltproz = CheckDBNull(myReader.Item("ARKeinbehaltproz"), enumObjectType.objDecimal)
            lcAR.ARKbereich = CheckDBNull(myReader.Item("ARKbereich"), enumObjectType.objString)
            lcAR.ARKuser = CheckDBNull(myReader.Item("ARKuser"), enumObjectType.objString)
            lcAR.ARKthz = CheckDBNull(myReader.Item("ARKthz"), enumObjectType.objLong)
            lcAR.ARKernr = CheckDBNull(myReader.Item("ARKernr"), enumObjectType.objLong)
            lcAR.ARKloek = CheckDBNull(myReader.Item("ARKloek"), enumObjectType.objString)
            lcAR.ARKaeda = CheckDBNull(myReader.Item("ARKaeda"), enumObjectType.objDate)
            lcAR.ARKaeuser = CheckDBNull(myReader.Item("ARKaeuser"), enumObjectType.objString)
            lcAR.ARKerda = CheckDBNull(myReader.Item("ARKerda"), enumObjectType.objDate)
            lcAR.ARKeruser = CheckDBNull(myReader.Item("ARKeruser"), enumObjectType.objString)
            lcAR.ARKkzEM = CheckDBNull(myReader.Item("ARKkzEM"), enumObjectType.objString)
            lcAR.ARKsplit = CheckDBNull(myReader.Item("ARKsplit"), enumObjectType.objString)
            lcAR.ARKpm = CheckDBNull(myReader.Item("ARKpm"), enumObjectType.objLong)

            ' The underscore fields hold values from the joined tables, read by the aliases given
            ' in the SELECT. AD1sube is the address from ARKadnr, and AD2sube is the address from
            ' ARKadnr2.
            lcAR._ADsube = CheckDBNull(myReader.Item("AD1sube"), enumObjectType.objString)
            lcAR._ADsube2 = CheckDBNull(myReader.Item("AD2sube"), enumObjectType.objString)

            lcAR._PJmandant = CheckDBNull(myReader.Item("PJmandant"), enumObjectType.objString)
            lcAR._PJname = CheckDBNull(myReader.Item("PJname"), enumObjectType.objString)
            lcAR._PJkurzzeichen = CheckDBNull(myReader.Item("PJkurzzeichen"), enumObjectType.objString)
            lcAR._PJbereich = CheckDBNull(myReader.Item("PJbereich"), enumObjectType.objString)
            lcAR._PJland = CheckDBNull(myReader.Item("PJland"), enumObjectType.objString)
            lcAR._PJwcd = CheckDBNull(myReader.Item("PJwcd"), enumObjectType.objString)
            lcAR._PJsachb = CheckDBNull(myReader.Item("PJsachb"), enumObjectType.objString)

            lcAR._KVKtops = CheckDBNull(myReader.Item("KVKtops"), enumObjectType.objString)

            ' Docs is 1 or NULL from the subquery above and is read as a long.
            lcAR._Docs = CheckDBNull(myReader.Item("Docs"), enumObjectType.objLong)

            lstAR.Add(Count, lcAR)
        End While
        ' The reader is closed only on the normal path after the last row.
        myReader.Close()

ende:
        Exit Sub

fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AR")
        GoTo ende

    End Sub
    ''' <summary>
    ''' Returns the entry whose key equals the argument, compared against the running-number keys
    ''' written by Load_AR_Liste. A missing key returns Nothing from the SortedList indexer, and any
    ''' exception the lookup raises also ends in Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Function Get_AR(ByVal mARKarechnungsnr As Long) As AR
        Try
            Get_AR = lstAR.Item(mARKarechnungsnr)
        Catch
            Get_AR = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Empties the list without touching the database; Count_AR then reports 0 until the next load.
    ''' </summary>
    Public Sub Clear_AR()
        lstAR.Clear()
    End Sub
    ''' <summary>
    ''' Reports how many rows the last load added, which is also the highest key it used.
    ''' </summary>
    Public Property Count_AR As Int64
        Get
            Count_AR = lstAR.Count
        End Get
        Set(value As Int64)

        End Set
    End Property

End Class
