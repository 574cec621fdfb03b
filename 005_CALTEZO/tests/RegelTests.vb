Imports System.Threading

''' <summary>
''' The rules and error paths the jobs rest on, GCON's rules as CALTEZO uses them, and the
''' reported slips, each through CALTEZO's own code with the result read from the database.
''' </summary>
<Collection("DB")>
Public Class RegelTests

    ''' <summary>
    ''' Two copies of one address are read before either is changed; the first update succeeds, and
    ''' the second, made from a copy whose stored state has since moved on, must be refused, leaving
    ''' the first change in the database.
    ''' </summary>
    <Fact>
    Public Sub Aenderung_auf_veraltetem_Stand_wird_abgewiesen()
        Dim xAD = NeueAdresse("Gleichzeitig")
        Dim xErster = New ADRESSE().Read_ADRESSE(xAD.ADadnr)
        Dim xZweiter = New ADRESSE().Read_ADRESSE(xAD.ADadnr)
        ' Waits more than a second between reading and updating, so a change stamp counted in
        ' whole seconds differs between the read and the first update.
        Thread.Sleep(1100)
        xErster.ADort = "Graz"
        Assert.True(xErster.Update_ADRESSE(xErster))
        xZweiter.ADort = "Linz"
        ' The second copy still holds the state from before the first update, so this update must
        ' return False rather than overwrite "Graz".
        Assert.False(xZweiter.Update_ADRESSE(xZweiter))
        Assert.Equal("Graz", Wert("SELECT ADort FROM ADRESSE WHERE ADadnr = ?", xAD.ADadnr))
    End Sub

    ''' <summary>
    ''' Two updates in a row on the same object must both succeed, so a successful update has to
    ''' leave the object's own stored state current for the next one.
    ''' </summary>
    <Fact>
    Public Sub Zweite_Aenderung_am_selben_Objekt_wird_angenommen()
        Dim xVTL As New GFALL_VTL
        xVTL.GFVgfnummer = NeuerGeschäftsfall(NeuesProjekt().PJprojektnr, "Verteiler").GFgfnummer
        xVTL.GFVadnr = NeueAdresse("Verteiler").ADadnr
        Assert.True(xVTL.Insert_GFALL_VTL(xVTL))
        ' Reads the row back so the object carries the state the database stored on insert, which
        ' the later updates are checked against.
        xVTL = xVTL.Read_GFALL_VTL(xVTL.GFVgfnummer, xVTL.GFVadnr)
        Thread.Sleep(1100)
        xVTL.GFVsort = "Erste"
        Assert.True(xVTL.Update_GFALL_VTL(xVTL))
        xVTL.GFVsort = "Zweite"
        ' Succeeds only if the first update refreshed the object's state; otherwise this second
        ' call would be treated like a change on a stale copy.
        Assert.True(xVTL.Update_GFALL_VTL(xVTL))
        Assert.Equal("Zweite", Wert("SELECT GFVsort FROM GFALL_VTL WHERE GFVgfnummer = ? AND GFVadnr = ?", xVTL.GFVgfnummer, xVTL.GFVadnr))
    End Sub

    ''' <summary>
    ''' Inserting a second address with an existing key must return False, keep a single row with
    ''' the first text, and leave the shared connection able to read.
    ''' </summary>
    <Fact>
    Public Sub Doppelter_Schluessel_wird_nicht_geschrieben()
        Dim xAD = NeueAdresse("Erstling")
        Dim xDoppel As New ADRESSE
        xDoppel.ADadnr = xAD.ADadnr
        xDoppel.ADznf1 = "Zweitling"
        Assert.False(xDoppel.Insert_ADRESSE(xDoppel))
        ' COUNT(*) comes back as a provider numeric type, so it is converted to Long before
        ' comparing with 1L.
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM ADRESSE WHERE ADadnr = ?", xAD.ADadnr)))
        Assert.Equal("Erstling", Wert("SELECT ADznf1 FROM ADRESSE WHERE ADadnr = ?", xAD.ADadnr))
        ' The connection stays usable after the refused insert.
        Assert.Equal("Erstling", New ADRESSE().Read_ADRESSE(xAD.ADadnr).ADznf1)
    End Sub

    ''' <summary>
    ''' An address named as second buyer of a unit must not be deleted; the delete is refused and
    ''' the row is not marked with the "*" delete flag.
    ''' </summary>
    <Fact>
    Public Sub Adresse_des_zweiten_Kaeufers_einer_Einheit_wird_nicht_geloescht()
        Dim xAD = NeueAdresse("Zweitkaeufer")
        Dim xPJ = NeuesProjekt()
        NeueEinheit(xPJ, "Z1")
        ' Sets the second-buyer column directly in SQL, since the unit is created without one.
        Ausfuehren("UPDATE TOPS SET TOPvkadnr2 = " & xAD.ADadnr & " WHERE TOPprojektnr = " & xPJ.PJprojektnr)
        Assert.False(A_BO.Adresse_löschen(xAD.ADadnr))
        Assert.NotEqual("*", Wert("SELECT ADloek FROM ADRESSE WHERE ADadnr = ?", xAD.ADadnr))
    End Sub

    ''' <summary>
    ''' A person linked to a company whose title code is '99' still gets a company address block
    ''' that starts with the company name on its own line.
    ''' </summary>
    <Fact>
    Public Sub Firmenanschrift_ohne_Anredecode_der_Firma_wird_aufbereitet()
        Dim xFirma = NeueAdresse("Baufirma")
        Dim xAD = NeueAdresse("Huber", "Karl")
        Ausfuehren("UPDATE ADRESSE SET ADanrede = '99' WHERE ADadnr = " & xFirma.ADadnr)
        Ausfuehren("UPDATE ADRESSE SET ADfadnr = " & xFirma.ADadnr & " WHERE ADadnr = " & xAD.ADadnr)
        ' "F" asks for the company form of the address; the result must begin with the company
        ' line followed by a line feed.
        Dim xText As New Adresse_aufbereitet(xAD.ADadnr, "F")
        Assert.StartsWith("Baufirma" & vbLf, xText.aaAnschrift)
    End Sub

    ''' <summary>
    ''' With project security on, a user assigned to one project sees only that project, both in the
    ''' global project list and in the unit list; a user name starting with "*" sees both projects.
    ''' </summary>
    <Fact>
    Public Sub Projektsicherheit_zeigt_nur_zugeordnete_Projekte()
        Dim xErlaubt = NeuesProjekt("Erlaubt")
        Dim xFremd = NeuesProjekt("Fremd")
        NeueEinheit(xErlaubt, "S1")
        NeueEinheit(xFremd, "S1")
        ' Builds a fresh user name from a new record number so repeated runs never collide with an
        ' earlier user.
        Dim xName = "S" & A_BO.GetNewRecordID("USR")
        NeuerBenutzer(xName, "x")
        Dim xPJU As New PROJEKT_USR
        xPJU.PJUprojektnr = xErlaubt.PJprojektnr
        xPJU.PJUbenutzer = xName
        Assert.True(xPJU.Insert_PROJEKT_USR(xPJU))
        ' The same filter names both projects, so any narrowing of the result comes from the
        ' project security and not from the WHERE clause.
        Dim xWhere = "WHERE TOPprojektnr IN (" & xErlaubt.PJprojektnr & ", " & xFremd.PJprojektnr & ") ORDER BY TOPprojektnr"

        ' gWinUser and gProjektSicherheit are process-wide globals; they are saved here and put
        ' back in Finally so later tests run with the usual user and setting.
        Dim xAltUser = gWinUser, xAltSicherheit = gProjektSicherheit
        Try
            gWinUser = xName
            gProjektSicherheit = "1"
            ' InitAppUser rebuilds gProjektListe for the current user; it must run after both
            ' globals are set.
            Assert.True(A_BO.InitAppUser())
            ' The list must hold exactly the allowed project, read from its "Projekt" column.
            Assert.Equal({xErlaubt.PJprojektnr}, gProjektListe.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("Projekt"))).ToArray())
            Dim xListe As New TOPSListe
            xListe.Load_TOPS_Liste("", xWhere)
            Assert.Equal(1L, xListe.Count_TOPS)
            Assert.Equal(xErlaubt.PJprojektnr, xListe.Get_TOPS(1).TOPprojektnr)

            ' A technical user ("*...") sees every project.
            gWinUser = "*TASK"
            ' A new list is loaded so the count reflects the changed user rather than the earlier
            ' result.
            xListe = New TOPSListe
            xListe.Load_TOPS_Liste("", xWhere)
            Assert.Equal(2L, xListe.Count_TOPS)
        Finally
            ' Restoring here runs even when an assertion above fails.
            gWinUser = xAltUser
            gProjektSicherheit = xAltSicherheit
        End Try
    End Sub

    ''' <summary>
    ''' For an assigned user under project security, the project list still counts a row-house unit
    ''' with status '4' in both the total and the sold count.
    ''' </summary>
    <Fact>
    Public Sub Projektliste_zaehlt_Reihenhaeuser_auch_fuer_zugeordnete_Benutzer()
        Dim xPJ = NeuesProjekt("Reihenhaus")
        NeueEinheit(xPJ, "R1")
        ' Marks the only unit as row house 'RH' with status '4', so 1 for total and 1 for sold is
        ' expected below.
        Ausfuehren("UPDATE TOPS SET TOPeinheitenart = 'RH', TOPehstatus = '4' WHERE TOPprojektnr = " & xPJ.PJprojektnr)
        Dim xName = "R" & A_BO.GetNewRecordID("USR")
        NeuerBenutzer(xName, "x")
        Dim xPJU As New PROJEKT_USR
        xPJU.PJUprojektnr = xPJ.PJprojektnr
        xPJU.PJUbenutzer = xName
        Assert.True(xPJU.Insert_PROJEKT_USR(xPJU))

        ' Globals are saved and restored as in the project security test above.
        Dim xAltUser = gWinUser, xAltSicherheit = gProjektSicherheit
        Try
            gWinUser = xName
            gProjektSicherheit = "1"
            Assert.True(A_BO.InitAppUser())
            Dim xListe As New PROJEKTListe
            ' The third argument False is passed through to the list loader as it stands.
            xListe.Load_PROJEKT_Liste("", "WHERE PJprojektnr = " & xPJ.PJprojektnr, False)
            Assert.Equal(1L, xListe.Get_PROJEKT(1)._EHges)
            Assert.Equal(1L, xListe.Get_PROJEKT(1)._EHverk)
        Finally
            gWinUser = xAltUser
            gProjektSicherheit = xAltSicherheit
        End Try
    End Sub

    ''' <summary>
    ''' The key date lies one day in the past (due) or one day in the future (not yet due); only a
    ''' due date changes the rent at once.
    ''' </summary>
    <Theory>
    <InlineData(-1, True)>
    <InlineData(1, False)>
    Public Sub Indexanpassung_erst_ab_dem_Stichtag(ByVal nTage As Integer, ByVal nFaellig As Boolean)
        Dim xPJ = NeuesProjekt()
        NeueEinheit(xPJ, "I1")
        Dim xStichtag = Today.AddDays(nTage)
        ' The contract starts at 1000 net with the index date set to the key date.
        Dim xMV = NeuerMietvertrag(xPJ, NeueAdresse("Indexmieter"), "I1", 1000, xStichtag)

        ' The first read after the key date indexes the contract; the second shows what was stored.
        Call New MVERTRAG().Read_MVERTRAG(xMV.MVKvertragsnr)
        ' The first read above may apply the index; this second read returns what that first one
        ' stored.
        Dim xGelesen = New MVERTRAG().Read_MVERTRAG(xMV.MVKvertragsnr)
        Dim xTop = New MVERTRAG_TOP().Read_MVERTRAG_TOP(xMV.MVKvertragsnr, "I1")
        ' Due case, e.g. key date yesterday: net rent becomes 1050, the pending amount is cleared
        ' to 0, the date moves to the first index field and the second is empty, and the unit's
        ' rent is raised to 1050 too.
        If nFaellig Then
            Assert.Equal(1050D, xTop.MVTnetto)
            Assert.Equal(0D, xTop.MVTnettoA)
            Assert.Equal(xStichtag, xGelesen.MVKindexanp1)
            Assert.True(xGelesen.MVKindexanp2 < #1/1/1901#)
            Assert.Equal(1050D, New TOPS().Read_TOPS(xPJ.PJprojektnr, "I1").TOPmieteN)
        Else
            Assert.Equal(1000D, xTop.MVTnetto)
            Assert.Equal(1050D, xTop.MVTnettoA)
            Assert.Equal(xStichtag, xGelesen.MVKindexanp2)
        End If
    End Sub

    ''' <summary>
    ''' Changing the date of a rent row, which is part of its key, must rewrite that row; the old
    ''' date is passed so the row can be found.
    ''' </summary>
    <Fact>
    Public Sub Mietzins_mit_geaendertem_Datum_wird_umgeschrieben()
        Dim xM As New MVERTRAG_TOPM
        xM.MVTvertragsnr = A_BO.GetNewRecordID("MV")
        xM.MVTprojektnr = NeuesProjekt().PJprojektnr
        xM.MVTeinheitennr = "M1"
        xM.MVTdatum = #1/1/2024#
        xM.MVTnetto = 800
        Assert.True(xM.Insert_MVERTRAG_TOPM(xM))
        xM = xM.Read_MVERTRAG_TOPM(xM.MVTvertragsnr, xM.MVTprojektnr, "M1", #1/1/2024#)
        xM.MVTdatum = #7/1/2024#
        ' The second argument is the date the row was stored under before the change.
        Assert.True(xM.Update_MVERTRAG_TOPM(xM, #1/1/2024#))
        Assert.Equal(#7/1/2024#, CDate(Wert("SELECT MVTdatum FROM MVERTRAG_TOPM WHERE MVTvertragsnr = ?", xM.MVTvertragsnr)))
    End Sub

    ''' <summary>
    ''' Receipt numbers drawn from a range keep separate counters per year for one-letter ranges,
    ''' one running counter for longer codes, and deleting an invoice gives its number back to the
    ''' counter of its own year.
    ''' </summary>
    <Fact>
    Public Sub Belegnummernkreise_zaehlen_je_Jahr_und_Storno_gibt_die_Nummer_des_Rechnungsjahres_zurueck()
        Dim xKreis = "K"
        ' Range "K" carries prefix "RK" and range "KXL" prefix "LK", so results can be told apart
        ' by their first letters.
        Code("RENRKREIS", xKreis, "R" & xKreis)
        Code("RENRKREIS", xKreis & "XL", "L" & xKreis)
        Dim xNr As Long
        ' One-character ranges keep a counter per year (row range + yy) that starts at 1.
        Assert.Equal("R" & xKreis & "290001", A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, xKreis, "2029"))
        Assert.Equal("R" & xKreis & "290002", A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, xKreis, "2029"))
        ' 2030 has its own row "K30", so numbering starts again at 0001.
        Assert.Equal("R" & xKreis & "300001", A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, xKreis, "2030"))
        ' Longer range codes count on in their base row across years.
        Assert.Equal("L" & xKreis & "290001", A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, xKreis & "XL", "2029"))
        Assert.Equal("L" & xKreis & "300002", A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, xKreis & "XL", "2030"))

        ' Cancelling the last invoice of 2029 (numbers with four digits of sequence, VK1 "1") steps back the 2029 counter, whatever year it is now.
        Parameterwert("VK1", "CTPtxt1", "1")
        Dim xAR = NeueAusgangsrechnung(NeuesProjekt(), NeueAdresse("Storno"), 100, #6/1/2029#)
        ' Gives the invoice the last 2029 number, "RK290002", in range "K".
        Assert.True(New AR().Update_AR_beleg(xAR.ARKarechnungsnr, "R" & xKreis & "290002", xKreis))
        A_BO.Ausgangsrechnung_löschen(xAR.ARKarechnungsnr)
        ' After deletion the "K29" counter is back from 2 to 1, while "K30" is untouched at 1.
        Assert.Equal(1D, CDec(Wert("SELECT CTPnum1 FROM CODE_POS WHERE CTPcodename = 'RENRKREIS' AND CTPindex = ?", xKreis & "29")))
        Assert.Equal(1D, CDec(Wert("SELECT CTPnum1 FROM CODE_POS WHERE CTPcodename = 'RENRKREIS' AND CTPindex = ?", xKreis & "30")))

        ' Without a range the yearly counter R + yy of the invoice year is stepped back.
        Dim xBeleg = A_BO.GetARBelegnummer("1", "RE", 0, "AR", xNr, "", "2028")
        xAR = NeueAusgangsrechnung(NeuesProjekt(), NeueAdresse("Storno2"), 100, #6/1/2028#)
        Assert.True(New AR().Update_AR_beleg(xAR.ARKarechnungsnr, xBeleg, "0"))
        A_BO.Ausgangsrechnung_löschen(xAR.ARKarechnungsnr)
        ' Deleting the 2028 invoice steps the "R28" counter back by one from the number drawn.
        Assert.Equal(CDec(xNr - 1), CDec(Wert("SELECT CTPnum1 FROM CODE_POS WHERE CTPcodename = 'NUMBERS' AND CTPindex = 'R28'")))
    End Sub

    ''' <summary>
    ''' Covers an existing range row that another user is incrementing ("GL") and a yearly row
    ''' another user is creating ("H29"); in both the waiting draw must get 2, not the other user's
    ''' 1.
    ''' </summary>
    <Theory>
    <InlineData("GL", "UPDATE CODE_POS SET CTPnum1 = CTPnum1 + 1 WHERE CTPcodename = 'RENRKREIS' AND CTPindex = 'GL'")>
    <InlineData("H", "INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPnum1) VALUES ('RENRKREIS', 'H29', 1)")>
    Public Sub Belegnummernkreis_gibt_bei_gleichzeitiger_Anforderung_eine_eigene_Nummer(ByVal nKreis As String, ByVal nAndererBenutzer As String)
        Code("RENRKREIS", nKreis, nKreis)
        Dim xNr As Long
        ' The other user holds number 1 uncommitted, so a correct draw blocks on the row and
        ' returns the next number, 0002.
        Assert.Equal(nKreis & "290002", Gleichzeitig_gezogen(nAndererBenutzer, Function() A_BO.GetARBelegnummer("1", "", 0, "AR", xNr, nKreis, "2029")))
    End Sub

    ''' <summary>
    ''' Same race for the per-project counter in PROJEKT: the other user raises PJletztrenr first,
    ''' so the draw must return "RE" + project + "-0002".
    ''' </summary>
    <Fact>
    Public Sub Projektbelegnummer_gibt_bei_gleichzeitiger_Anforderung_eine_eigene_Nummer()
        Dim xPJ = NeuesProjekt()
        Dim xNr As Long
        Assert.Equal("RE" & xPJ.PJprojektnr & "-0002", Gleichzeitig_gezogen("UPDATE PROJEKT SET PJletztrenr = PJletztrenr + 1 WHERE PJprojektnr = " & xPJ.PJprojektnr,
                                                                      Function() A_BO.GetARBelegnummer("6", "RE", xPJ.PJprojektnr, "AR", xNr, "", "2029")))
    End Sub

    ''' <summary>
    ''' Draws a number while another user's request, nAndererBenutzer, has drawn number 1 and not
    ''' yet committed; commits it once the draw waits for the row.
    ''' </summary>
    Private Function Gleichzeitig_gezogen(ByVal nAndererBenutzer As String, ByVal nZiehen As Func(Of String)) As String
        ' A separate connection is needed so the other user's transaction holds its lock
        ' independently of gCnn, which the draw uses.
        Using xCnn As New OleDbConnection(gCnn.ConnectionString)
            xCnn.Open()
            Dim xTrx = xCnn.BeginTransaction()
            Using xCmd As New OleDbCommand(nAndererBenutzer, xCnn, xTrx)
                ' Runs the other user's statement inside the open transaction, so its row lock
                ' stays held until commit.
                xCmd.ExecuteNonQuery()
            End Using
            ' The draw runs on a background task because it is expected to block on that lock.
            Dim xBeleg = Task.Run(nZiehen)
            ' Polls PostgreSQL's activity view for any session in the current database waiting on
            ' a lock, up to 100 times at 100 ms, so the commit happens only once the draw is
            ' actually waiting, or after about 10 seconds.
            Using xCmd As New OleDbCommand("SELECT COUNT(*) FROM pg_stat_activity WHERE datname = current_database() AND wait_event_type = 'Lock'", xCnn, xTrx)
                For i = 1 To 100
                    If CLng(xCmd.ExecuteScalar()) > 0 Then Exit For
                    Thread.Sleep(100)
                Next
            End Using
            ' Committing releases the lock; the draw must then see the committed number 1 and take
            ' 2.
            xTrx.Commit()
            ' Fails instead of hanging if the draw does not finish within 10 seconds after the
            ' commit.
            Assert.True(xBeleg.Wait(10000))
            Return xBeleg.Result
        End Using
    End Function

    ''' <summary>
    ''' A code text containing an apostrophe must still be found by text, both as index and as whole
    ''' object.
    ''' </summary>
    <Fact>
    Public Sub Code_mit_Apostroph_im_Text_wird_gefunden()
        Code("TESTAPO", "1", "Rudi's Eck")
        Assert.Equal("1", A_BO.CODE_POS_GetIndexByText("TESTAPO", "Rudi's Eck"))
        Assert.Equal("1", A_BO.CODE_POS_GetObjectByText("TESTAPO", "Rudi's Eck").CTPindex)
    End Sub

    ''' <summary>
    ''' A row with only its key set and every other column NULL reads back with empty defaults: ""
    ''' for text, 0 for numbers and a date before 1901.
    ''' </summary>
    <Fact>
    Public Sub Zeile_mit_NULL_Spalten_wird_mit_Leerwerten_gelesen()
        Dim xNr = A_BO.GetNewRecordID("AD")
        Ausfuehren("INSERT INTO ADRESSE (ADadnr) VALUES (" & xNr & ")")
        Dim xAD = New ADRESSE().Read_ADRESSE(xNr)
        Assert.NotNull(xAD)
        Assert.Equal("", xAD.ADznf1)
        Assert.Equal(0L, xAD.ADfadnr)
        Assert.True(xAD.ADgebdatum < #1/1/1901#)
    End Sub

    ''' <summary>
    ''' An amount with cents, 1234.56, must reach the database unchanged through the update.
    ''' </summary>
    <Fact>
    Public Sub Betrag_mit_Dezimalkomma_wird_im_SQL_richtig_geschrieben()
        Dim xAR = NeueAusgangsrechnung(NeuesProjekt(), NeueAdresse("Komma"), 1000)
        xAR = xAR.Read_AR(xAR.ARKarechnungsnr)
        xAR.ARKnetto = 1234.56D
        Assert.True(xAR.Update_AR(xAR))
        Assert.Equal(1234.56D, CDec(Wert("SELECT ARKnetto FROM AR WHERE ARKarechnungsnr = ?", xAR.ARKarechnungsnr)))
    End Sub

    ''' <summary>
    ''' An amount with cents must be stored unchanged when a purchase contract position is inserted,
    ''' read back through the object.
    ''' </summary>
    <Fact>
    Public Sub Einbehalt_mit_Dezimalkomma_wird_beim_Anlegen_der_Kaufvertragsposition_geschrieben()
        Dim xP As New KVERTRAG_POS
        xP.KVPvertragsnr = A_BO.GetNewRecordID("KV")
        xP.KVPposnr = 1
        xP.KVPeinbehalt = 1234.5D
        Assert.True(xP.Insert_KVERTRAG_POS(xP))
        Assert.Equal(1234.5D, New KVERTRAG_POS().Read_KVERTRAG_POS(xP.KVPvertragsnr, 1).KVPeinbehalt)
    End Sub

    ''' <summary>
    ''' When a cost transfer from trade 01 to 02 is changed from 100 to 150, both trades are
    ''' corrected: 01 ends at +150 and 02 at -150, so the earlier 100 is undone on each side, not
    ''' added.
    ''' </summary>
    <Fact>
    Public Sub Kostenstellenumbuchung_aendern_korrigiert_beide_Gewerke()
        Dim xPJ = NeuesProjekt()
        NeuesGewerk(xPJ, "2", "01")
        NeuesGewerk(xPJ, "2", "02")
        Dim xHST As New GEWHST
        xHST.GWHid = A_BO.GetNewRecordID("GWH")
        xHST.GWHprojektnr = xPJ.PJprojektnr
        xHST.GWHbaulos = "1"
        xHST.GWHgewgruppe = "2" : xHST.GWHgewerknr = "01"
        xHST.GWHgewgruppe2 = "2" : xHST.GWHgewerknr2 = "02"
        xHST.GWHbetrag = 100
        xHST.GWHaeda = Today
        Assert.True(xHST.Insert_GEWHST(xHST))
        xHST.GWHbetrag = 150
        Assert.True(xHST.Update_GEWHST(xHST))
        Assert.Equal(150D, New GEWERKE().Read_GEWERKE(xPJ.PJprojektnr, "1", "2", "01").GEWks_netto)
        Assert.Equal(-150D, New GEWERKE().Read_GEWERKE(xPJ.PJprojektnr, "1", "2", "02").GEWks_netto)
    End Sub

    ''' <summary>
    ''' Reading a campaign by mail and updating it must keep its password and direction "I", checked
    ''' by a fresh read by id.
    ''' </summary>
    <Fact>
    Public Sub Kampagne_behaelt_Kennwort_und_Richtung()
        Dim xK As New KAMP
        xK.KPkid = A_BO.GetNewRecordID("KP")
        xK.KPmail = "kennwort" & xK.KPkid & "@example.org"
        xK.KPkennwort = "geheim"
        xK.KPinout = "I"
        Assert.True(xK.Insert_KAMP(xK))
        xK = KAMP.Read_KAMP_mail(xK.KPmail)
        Assert.True(xK.Update_KAMP(xK))
        xK = New KAMP().Read_KAMP(xK.KPkid)
        Assert.Equal("geheim", xK.KPkennwort)
        Assert.Equal("I", xK.KPinout)
    End Sub

    ''' <summary>
    ''' Linking with document type "XY", which has no template, reports not found as business case
    ''' number 0.
    ''' </summary>
    <Fact>
    Public Sub Dokument_ohne_Vorlage_meldet_nicht_gefunden()
        Dim xGV As New GFALL_verlinken("XY", NeuesProjekt().PJprojektnr, 0, 0, 1, 0)
        Assert.Equal(0L, xGV.aaGfnummer)
    End Sub

    ''' <summary>
    ''' A failing statement returns False, leaves gCnn open and lets the next read on it succeed.
    ''' </summary>
    <Fact>
    Public Sub Fehlgeschlagener_Befehl_meldet_False_und_die_Verbindung_bleibt_nutzbar()
        Assert.False(A_BO.RunSQL("UPDATE GIBTSNICHT SET x = 1", "GIBTSNICHT"))
        Assert.Equal(ConnectionState.Open, gCnn.State)
        Assert.NotNull(New PROJEKT().Read_PROJEKT(NeuesProjekt().PJprojektnr))
    End Sub

    ''' <summary>
    ''' With sales control '2' on the project's country code, the position -1 is 1.5 % of the net
    ''' price: 100000 net * 1.5 % = 1500.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_UVS_Anteil_bei_Steuerung_2_vom_Nettopreis()
        Code("VERKAUFSSTEUERUNG", "N2", "", "", "", "2")
        Parameterwert("VK2", "CTPnum2", 1.5D)
        Dim xKV = NeuerKaufvertrag(120000)
        ' Points the project at country code 'N2', defined just above with control value '2'.
        Ausfuehren("UPDATE PROJEKT SET PJland2 = 'N2' WHERE PJprojektnr = " & xKV.KVKprojektnr)
        Assert.True(A_BO.Kaufvertrag_neu_berechnen(xKV.KVKvertragsnr))
        ' 100000 net * 1.5 % = 1500
        Assert.Equal(1500D, New KVERTRAG_POS().Read_KVERTRAG_POS(xKV.KVKvertragsnr, -1).KVPbrutto)
    End Sub

    ''' <summary>
    ''' Buyer 2's address block has only its own lines, and its bank account is used when buyer 1
    ''' has none.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_zweiter_Kaeufer_mit_eigener_Anschrift_und_Bank()
        ' A one-character title text means no title.
        Code("TITEL", "0", "-")
        Dim xKV = NeuerKaufvertrag(50000)
        ' Buyer 1 gets an extra object line, so its block is longer than buyer 2's and any
        ' leftover line would show.
        Ausfuehren("UPDATE ADRESSE SET ADtitel = '0', ADstrobjekt = 'Stiege 2' WHERE ADadnr = " & xKV.KVKadnr)
        Dim xAD2 = NeueAdresse("Zweitkaeufer")
        Ausfuehren("UPDATE ADRESSE SET ADtitel = '0', ADstrasse = 'Ringstraße 5', ADplz = '8010', ADort = 'Graz', ADbankiban = 'AT611904300234573201' WHERE ADadnr = " & xAD2.ADadnr)
        Ausfuehren("UPDATE KVERTRAG SET KVKadnr2 = " & xAD2.ADadnr & " WHERE KVKvertragsnr = " & xKV.KVKvertragsnr)

        ' Builds the contract texts from the database; kaAnschrift2 and kaKonto are read below.
        Dim xText As New Kaufvertrag_aufbereitet(xKV.KVKvertragsnr)
        ' Buyer 1's address has three lines, buyer 2's two: none of buyer 1's is left in it.
        Assert.StartsWith("Ringstraße 5" & vbLf, xText.kaAnschrift2)
        Assert.EndsWith("8010 Graz", xText.kaAnschrift2)
        ' Buyer 1 has no bank account, so buyer 2's is used.
        Assert.Equal("IBAN: AT611904300234573201", xText.kaKonto)
    End Sub

    ''' <summary>
    ''' Deleting a purchase contract removes it and clears the contract number on business cases
    ''' linked to it.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_loeschen_entlinkt_die_Geschaeftsfaelle_des_Vertrags()
        Dim xKV = NeuerKaufvertrag(50000)
        Dim xGFvertrag = NeuerGeschäftsfall(xKV.KVKprojektnr, "Kaufvertrag")
        xKV = xKV.Read_KVERTRAG(xKV.KVKvertragsnr)
        xKV.KVKkvgfnummer = xGFvertrag.GFgfnummer
        Assert.True(xKV.Update_KVERTRAG_GF(xKV))
        Dim xGF = NeuerGeschäftsfall(xKV.KVKprojektnr, "Schriftverkehr")
        ' Links a second business case to the contract by SQL, with link type 'KV'.
        Ausfuehren("UPDATE GFALL SET GFkvertragsnr = " & xKV.KVKvertragsnr & ", GFlink = 'KV' WHERE GFgfnummer = " & xGF.GFgfnummer)

        Assert.True(A_BO.Kaufvertrag_löschen(xKV.KVKvertragsnr))
        Assert.Null(New KVERTRAG().Read_KVERTRAG(xKV.KVKvertragsnr))
        Assert.Equal(0L, CLng(Wert("SELECT GFkvertragsnr FROM GFALL WHERE GFgfnummer = ?", xGF.GFgfnummer)))
    End Sub

    ''' <summary>
    ''' The actual gross price on a unit is rounded without an extra surcharge: 100010.10 net + 20 %
    ''' = 120012.12, rounded up to whole units gives 120013, both in the unit sums and on the unit
    ''' after deletion.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_IST_Bruttopreis_wird_ohne_Aufschlag_gerundet()
        Dim xKV = NeuerKaufvertrag(120000)
        Ausfuehren("UPDATE KVERTRAG SET KVKsteuertyp = '2' WHERE KVKvertragsnr = " & xKV.KVKvertragsnr)
        Ausfuehren("UPDATE KVERTRAG_TOP SET KVTnetto = 100010.10 WHERE KVTvertragsnr = " & xKV.KVKvertragsnr)
        Ausfuehren("UPDATE TOPS SET TOPvkISTnetto = 100010.10 WHERE TOPprojektnr = " & xKV.KVKprojektnr)
        ' Saves the customer option and both parameter values so Finally can restore them, as
        ' other tests read the same settings.
        Dim xAlt = gCustOpt11, xAltRundung = Programmoptionen.PARVK3.z2, xAltWege = Programmoptionen.PARSY7.x3
        Try
            ' Rounding code 10 (rounding up to 0 decimals); "U" counts the unsigned contract with
            ' its gross price in the unit sums. 100010.10 net + 20 % = 120012.12
            Parameterwert("VK3", "CTPnum2", 10)
            Parameterwert("SY7", "CTPtxt3", "U")
            ' The unit sums must show the rounded gross 120013, not 120012.12 plus a further
            ' markup.
            Assert.Equal(120013.0, New Einheiten_Summen(xKV.KVKprojektnr).xxErlös)
            ' The question whether to take the list price is not answered with yes (the box is
            ' closed).
            gCustOpt11 = "N"
            ' Deleting the contract writes the unit's actual gross price, checked after Finally.
            Assert.True(A_BO.Kaufvertrag_löschen(xKV.KVKvertragsnr))
        Finally
            gCustOpt11 = xAlt
            Parameterwert("VK3", "CTPnum2", xAltRundung)
            Parameterwert("SY7", "CTPtxt3", xAltWege)
        End Try
        ' Read after the settings are restored, so the stored value is the one written while they
        ' were active.
        Assert.Equal(120013D, CDec(Wert("SELECT TOPvkISTbrutto FROM TOPS WHERE TOPprojektnr = ?", xKV.KVKprojektnr)))
    End Sub

    ''' <summary>
    ''' Running the status update twice on a contract with an invoiced position must leave status IR
    ''' at 2 both times.
    ''' </summary>
    <Fact>
    Public Sub Kaufvertrag_Status_IR_bleibt_beim_wiederholten_Aktualisieren()
        Dim xKV = NeuerKaufvertrag(120000)
        ' Marks every position of the contract as invoiced by giving it invoice number 1.
        Ausfuehren("UPDATE KVERTRAG_POS SET KVPirechnungsnr = 1 WHERE KVPvertragsnr = " & xKV.KVKvertragsnr)
        A_BO.KVERTRAG_UpdateStatus(xKV.KVKvertragsnr)
        A_BO.KVERTRAG_UpdateStatus(xKV.KVKvertragsnr)
        Assert.Equal(2L, CLng(Wert("SELECT KVKstatusIR FROM KVERTRAG WHERE KVKvertragsnr = ?", xKV.KVKvertragsnr)))
    End Sub

    ''' <summary>
    ''' Copying a business case whose stored file no longer exists on disk returns 0 and adds no
    ''' GFALL row.
    ''' </summary>
    <Fact>
    Public Sub Geschaeftsfall_kopieren_ohne_Datei_wird_zurueckgenommen()
        Dim xGF = NeuerGeschäftsfall(0, "Datei fehlt")
        Dim xST = NeueDatei(xGF.GFgfnummer, "weg")
        ' Deletes the file itself while its store record stays, so only the copy of the file can
        ' fail.
        File.Delete(xFilePath(gFilePath & xST.STfilename))
        xGF = xGF.Read_GFALL(xGF.GFgfnummer)
        xGF.GFAstoreid = xST.STstoreid
        Assert.True(xGF.Update_GFALL_GFAstoreid(xGF))
        ' The count before copying is the reference; any row written before the failure must be
        ' rolled back.
        Dim xVorher = CLng(Wert("SELECT COUNT(*) FROM GFALL"))

        Assert.Equal(0L, A_BO.Geschäftsfall_kopieren(xGF))
        Assert.Equal(xVorher, CLng(Wert("SELECT COUNT(*) FROM GFALL")))
    End Sub

    ''' <summary>
    ''' The rate used for a day is the newest one dated on or before it: rows at -10, -3 and +5 days
    ''' give 1.0695 from the -3 row, the future row being ignored.
    ''' </summary>
    <Fact>
    Public Sub Waehrungskurs_ist_der_neueste_bis_zum_Stichtag()
        ' The job test Eingangsrechnung_Eingangsbuch_Aufteilung_ELO_Kurs_PDF keeps a CHF rate of its own; this test works on its own CHF rows only.
        Ausfuehren("DELETE FROM WCODE WHERE WCDwcode = 'CHF'")
        Try
            ' Each entry holds day offset, rate and inverse rate.
            For Each xKurs In {({-10, 0.94D, 1.0638D}), ({-3, 0.935D, 1.0695D}), ({5, 0.5D, 2D})}
                Dim xWCD As New WCODE
                xWCD.WCDwcode = "CHF"
                xWCD.WCDdatum = Today.AddDays(xKurs(0))
                xWCD.WCDwkurs = xKurs(1)
                xWCD.WCDwkurs1 = xKurs(2)
                Assert.True(xWCD.Insert_WCODE(xWCD))
            Next
            ' Reloads the cached rates so the newly inserted rows are seen.
            Assert.True(A_BO.InitWährungsKurse())
            Assert.Equal(1.0695, A_BO.GetWährungskurs("EUR", "CHF", Today))
        Finally
            Ausfuehren("DELETE FROM WCODE WHERE WCDwcode = 'CHF'")
        End Try
    End Sub

    ''' <summary>
    ''' With reverse charge in USD, the whole payment including tax is converted: (1000 net + 20 %
    ''' tax) * 1.25 = 1500 in the trade's paid gross amount.
    ''' </summary>
    <Fact>
    Public Sub Eingangsrechnung_Reverse_Charge_rechnet_die_ganze_Zahlung_in_den_Kurs_um()
        Dim xWV = NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Subunternehmer"), 5000)
        Dim xER = NeueEingangsrechnung(xWV, 1200)
        Dim xWCD As New WCODE
        xWCD.WCDwcode = "USD"
        xWCD.WCDdatum = Today.AddDays(-1)
        xWCD.WCDwkurs = 0.8D
        xWCD.WCDwkurs1 = 1.25D
        ' Adds a USD rate dated yesterday, so it is the newest one valid today; it is deleted in
        ' Finally.
        Assert.True(xWCD.Insert_WCODE(xWCD))
        Try
            ' Rates are cached, so they are reloaded before the update reads them.
            Assert.True(A_BO.InitWährungsKurse())
            xER = xER.Read_ER(xWV.WVwvnr, xER.ERposnr)
            xER.ERwcode = "USD"
            xER.ERrevCharge = "J"
            xER.ERzahlbetrag = 1000
            Assert.True(xER.Update_ER(xER))
        Finally
            Ausfuehren("DELETE FROM WCODE WHERE WCDwcode = 'USD'")
        End Try
        ' (1000 net + 20 % tax) * 1.25
        Assert.Equal(1500D, New GEWERKE().Read_GEWERKE(xWV.WVprojektnr, xWV.WVbaulos, xWV.WVgewgruppe, xWV.WVgewerknr).GEWza_brutto)
    End Sub

    ''' <summary>
    ''' With option KM1 text 6 set to "1", an incoming invoice with NAVS counts toward the work
    ''' contract net without tax: 1200 paid less 200 tax = 1000.
    ''' </summary>
    <Fact>
    Public Sub Eingangsrechnung_mit_NAVS_zaehlt_beim_Werkvertrag_netto_ohne_Steuer()
        Dim xAlt = Programmoptionen.PARKM1.x6
        Parameterwert("KM1", "CTPtxt6", "1")
        Try
            Dim xWV = NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Installateur"), 5000)
            ' Reads an existing invoice as template; a new position number makes the insert below
            ' a second invoice.
            Dim xER = New ER().Read_ER(xWV.WVwvnr, NeueEingangsrechnung(xWV, 1200).ERposnr)
            xER.ERposnr = A_BO.ER_GetPosnr(xWV.WVwvnr)
            xER.ERnavs = 50
            xER.ERzahlbetrag = 1200
            Assert.True(xER.Insert_ER(xER))
            ' 1200 paid less 200 tax
            Assert.Equal(1000D, New WVERTRAG().Read_WVERTRAG(xWV.WVwvnr).WVza_netto)
        Finally
            ' Restores the previous option value, using an empty string when it was Nothing.
            Parameterwert("KM1", "CTPtxt6", If(xAlt, ""))
        End Try
    End Sub

    ''' <summary>
    ''' Moving an invoice to a trade that does not exist must fail without changing the old trade;
    ''' once the target exists, the move succeeds and the target shows 1000.
    ''' </summary>
    <Fact>
    Public Sub Eingangsrechnung_umbuchen_auf_fehlendes_Gewerk_laesst_das_alte_Gewerk_unveraendert()
        Dim xWV = NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Umbuchung"), 5000)
        Dim xER = New ER().Read_ER(xWV.WVwvnr, NeueEingangsrechnung(xWV, 1200).ERposnr)
        ' Sets the rate to 1 so the moved amount is not converted.
        xER.ERwkurs = 1
        Dim xSql = "SELECT GEWvs_netto FROM GEWERKE WHERE GEWprojektnr = ? AND GEWgewerknr = ?"
        Dim xVorher = Wert(xSql, xWV.WVprojektnr, xWV.WVgewerknr)
        Assert.False(xER.Umbuchen_ER("Umbuchen", xER, xWV.WVprojektnr, xWV.WVbaulos, xWV.WVgewgruppe, "fehlt"))
        Assert.Equal(xVorher, Wert(xSql, xWV.WVprojektnr, xWV.WVgewerknr))
        ' Creates the target trade "ziel" so the second move has somewhere to go.
        NeuesGewerk(New PROJEKT().Read_PROJEKT(xWV.WVprojektnr), xWV.WVgewgruppe, "ziel")
        Assert.True(xER.Umbuchen_ER("Umbuchen", xER, xWV.WVprojektnr, xWV.WVbaulos, xWV.WVgewgruppe, "ziel"))
        Assert.Equal(1000D, CDec(Wert(xSql, xWV.WVprojektnr, "ziel")))
    End Sub

    ''' <summary>
    ''' When a file cannot be loaded, both assignments fail and keep the old stored file and old
    ''' business case; with a real PDF both succeed and remove the old ones.
    ''' </summary>
    <Fact>
    Public Sub Eingangsbuch_Datei_die_nicht_geladen_wird_laesst_alte_Datei_und_alten_Geschaeftsfall()
        Dim xWV = NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Ablage"), 5000)
        Dim xER = NeueEingangsrechnung(xWV, 1200)
        Dim xGF = NeuerGeschäftsfall(xWV.WVprojektnr, "Alte Rechnung")
        ' Links an existing business case as the invoice's second case, so its removal can be
        ' checked later.
        Ausfuehren("UPDATE ER SET ERgfnummer2 = " & xGF.GFgfnummer & " WHERE ERwvnr = " & xWV.WVwvnr & " AND ERposnr = " & xER.ERposnr)
        Dim xERB As New ER_BUCH
        xERB.ERBid = A_BO.GetNewRecordID("ERB")
        xERB.ERBwvnr = xWV.WVwvnr
        xERB.ERBposnr = xER.ERposnr
        xERB.ERBdatum = Today
        xERB.ERBstoreid = NeueDatei(0, "alt").STstoreid
        Assert.True(xERB.Insert_ER_BUCH(xERB))
        Dim xAlt = xERB.ERBstoreid
        ' A file name without an extension is not loaded.
        xERB.ERBfile = Path.Combine(Path.GetTempPath(), "rechnung-ohne-endung")
        ' Re-reads the stored id from the database to show the old store record is still attached
        ' and present.
        Assert.False(A_BO.ERB_FIBU_zuordnen(xERB))
        Assert.NotNull(New SYSTORE().Read_SYSTORE(CLng(Wert("SELECT ERBstoreid FROM ER_BUCH WHERE ERBid = ?", xERB.ERBid))))
        Assert.False(A_BO.ERB_ER_zuordnen(xERB))
        Assert.NotNull(New GFALL().Read_GFALL(CLng(Wert("SELECT ERgfnummer2 FROM ER WHERE ERwvnr = ? AND ERposnr = ?", xWV.WVwvnr, xER.ERposnr))))

        ' A one-page PDF can be loaded, so both assignments now go through.
        xERB.ERBfile = EinePdfSeite("Eingangsrechnung")
        Assert.True(A_BO.ERB_FIBU_zuordnen(xERB))
        ' The old store record is gone once the new file replaced it.
        Assert.Null(New SYSTORE().Read_SYSTORE(xAlt))
        Assert.True(A_BO.ERB_ER_zuordnen(xERB))
        Assert.Null(New GFALL().Read_GFALL(xGF.GFgfnummer))
    End Sub

    ''' <summary>
    ''' The short description of an ELO record is updated and read back.
    ''' </summary>
    <Fact>
    Public Sub Eingangsrechnung_ELO_Kurzbezeichnung_wird_geaendert()
        Dim xELO As New ER_ELO
        xELO.ELOid = "KURZ-" & A_BO.GetNewRecordID("ELO")
        xELO.ELOkurzbezeichnung = "Alt"
        Assert.True(xELO.Insert_ER_ELO(xELO))
        xELO = xELO.Read_ER_ELO(xELO.ELOid)
        xELO.ELOkurzbezeichnung = "Neu"
        Assert.True(xELO.Update_ER_ELO(xELO))
        Assert.Equal("Neu", New ER_ELO().Read_ER_ELO(xELO.ELOid).ELOkurzbezeichnung)
    End Sub

    ''' <summary>
    ''' A plan of 4 quarters whose completion falls after the last quarter books the milestone
    ''' income into quarter 4, not quarter 1.
    ''' </summary>
    <Fact>
    Public Sub Liquiditaet_Meilenstein_nach_dem_letzten_Quartal_landet_im_letzten()
        ' Plan of 4 quarters; completion lies in the 5th.
        Dim xPJ = LiquiditätsProjekt(4, 13)
        Dim xLQ As New Liquidität
        ' Passes the calculation's message as the failure text when it returns False.
        Assert.True(xLQ.Liquidität_Berechnen(xPJ, False), xLQ.xMsg)
        Assert.Equal(84000D, Isteinnahme(xPJ, 4))
        Assert.Equal(0D, Isteinnahme(xPJ, 1))
    End Sub

    ''' <summary>
    ''' Rebuilding project rights sets "*" for a user with area '1' and leaves exactly one row for
    ''' another assigned user.
    ''' </summary>
    <Fact>
    Public Sub Projektdaten_Neuaufbau_der_Projektrechte_laesst_Rechte_fremder_Benutzer()
        Dim xPJ = NeuesProjekt("Rechte")
        Dim xBereich = "B" & A_BO.GetNewRecordID("USR")
        Dim xFremd = "F" & A_BO.GetNewRecordID("USR")
        ' Gives the first user area '1' in BENUTZER_BER; the second user has none.
        Ausfuehren("INSERT INTO BENUTZER_BER (USBbenutzer, USBbereich) VALUES ('" & xBereich & "', '1')")
        For Each xName In {xBereich, xFremd}
            Dim xPJU As New PROJEKT_USR
            xPJU.PJUprojektnr = xPJ.PJprojektnr
            xPJU.PJUbenutzer = xName
            Assert.True(xPJU.Insert_PROJEKT_USR(xPJU))
        Next
        Assert.True(PROJEKT_USR.Gen_PROJEKT_USR_PJ(xPJ.PJprojektnr))
        Assert.Equal("*", Wert("SELECT PJUberechtigung FROM PROJEKT_USR WHERE PJUprojektnr = ? AND PJUbenutzer = ?", xPJ.PJprojektnr, xBereich))
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM PROJEKT_USR WHERE PJUprojektnr = ? AND PJUbenutzer = ?", xPJ.PJprojektnr, xFremd)))
    End Sub

    ''' <summary>
    ''' The unit sum adds planned units where actual units are NULL: 10 + 20 = 30.
    ''' </summary>
    <Fact>
    Public Sub Projektdaten_Einheitensumme_zaehlt_Planeinheiten_ohne_Isteinheiten()
        Dim xPJ = NeuesProjekt("Einheiten")
        For xLfd = 1 To 2
            Dim xPQ As New PROJEKT_LQ
            xPQ.PQprojektnr = xPJ.PJprojektnr
            xPQ.PQlfd = xLfd
            ' Quarters start in January and April, i.e. months 1 and 4 for xLfd 1 and 2.
            xPQ.PQquartal = New Date(Today.Year, 3 * xLfd - 2, 1)
            xPQ.PQplanEH = 10 * xLfd
            Assert.True(xPQ.Insert_PROJEKT_LQ(xPQ))
        Next
        ' Clears the actual units afterwards, so only the planned units can count.
        Ausfuehren("UPDATE PROJEKT_LQ SET PQistEH = NULL WHERE PQprojektnr = " & xPJ.PJprojektnr)
        Assert.Equal(30L, New PROJEKT_LQListe().SumEH_PROJEKT_LQ(xPJ.PJprojektnr))
    End Sub

    ''' <summary>
    ''' Setting a quarter that is already in the list replaces it where it stands instead of adding
    ''' or reordering.
    ''' </summary>
    <Fact>
    Public Sub Projektdaten_Quartal_wird_in_der_Liste_an_seiner_Stelle_ersetzt()
        Dim xPJ = NeuesProjekt("Quartale")
        Ausfuehren("INSERT INTO PROJEKT_LQ (PQprojektnr, PQlfd) VALUES (" & xPJ.PJprojektnr & ", 1), (" & xPJ.PJprojektnr & ", 2)")
        Dim xListe As New PROJEKT_LQListe
        ' Loaded in descending order, so position 1 holds quarter 2 and position 2 holds quarter
        ' 1.
        xListe.Load_PROJEKT_LQ_Liste("", "WHERE PQprojektnr = " & xPJ.PJprojektnr & " ORDER BY PQlfd DESC")
        Dim xNeu As New PROJEKT_LQ
        xNeu.PQlfd = 1
        xNeu.PQplanEH = 99
        xListe.Set_PROJEKT_LQ(xNeu)
        ' Still two entries, quarter 2 still first, and quarter 1 at position 2 carries the new
        ' 99.
        Assert.Equal(2L, xListe.Count_PROJEKT_LQ)
        Assert.Equal(2L, xListe.Get_PROJEKT_LQ(1).PQlfd)
        Assert.Equal(99L, xListe.Get_PROJEKT_LQ(2).PQplanEH)
    End Sub

    ''' <summary>
    ''' Assigning an address whose key already exists under another work contract moves that row to
    ''' the new contract.
    ''' </summary>
    <Fact>
    Public Sub Projektdaten_Adresszuordnung_mit_vorhandenem_Schluessel_geht_auf_neuen_Werkvertrag()
        Dim xPJ = NeuesProjekt("Zuordnung")
        Dim xAlt = A_BO.GetNewRecordID("WV"), xNeu = A_BO.GetNewRecordID("WV")
        Dim xPJA As New PROJEKT_AD
        xPJA.PJAprojektnr = xPJ.PJprojektnr
        xPJA.PJAadnr = NeueAdresse("Bauleiter").ADadnr
        xPJA.PJAarbeiten = "0"
        xPJA.PJAgewgruppe = ""
        xPJA.PJAgewerknr = ""
        xPJA.PJAwvnr = xAlt
        Assert.True(xPJA.Insert_PROJEKT_AD(xPJA))
        ' The row already exists, so this must move it to xNeu rather than add a second one.
        Assert.True(xPJA.Insert_PROJEKT_AD_WV(xPJA, xNeu))
        Assert.Equal(xNeu, CLng(Wert("SELECT PJAwvnr FROM PROJEKT_AD WHERE PJAprojektnr = ?", xPJ.PJprojektnr)))
    End Sub

    ''' <summary>
    ''' A time value of a unit is updated under its old date key and then deleted.
    ''' </summary>
    <Fact>
    Public Sub Zeitstand_einer_Einheit_wird_geaendert_und_geloescht()
        Dim xPJ = NeuesProjekt()
        Dim xZ As New TOPZST
        xZ.TZSprojektnr = xPJ.PJprojektnr
        xZ.TZSeinheitennr = "Z1"
        xZ.TZSart = "A"
        xZ.TZSdatum = New Date(2024, 3, 15)
        xZ.TZSwert = 10
        Assert.True(xZ.Insert_TOPZST(xZ))
        xZ = xZ.Read_TOPZST(xPJ.PJprojektnr, "Z1", "A", New Date(2024, 3, 15))
        xZ.TZSwert = 12.5D
        ' Passes the stored date, which is part of the key, so the row is found for the update.
        Assert.True(xZ.Update_TOPZST(xZ, xZ.TZSdatum))
        Assert.Equal(12.5D, CDec(Wert("SELECT TZSwert FROM TOPZST WHERE TZSprojektnr = ?", xPJ.PJprojektnr)))
        Assert.True(xZ.Delete_TOPZST(xZ))
        Assert.Equal(0L, CLng(Wert("SELECT COUNT(*) FROM TOPZST WHERE TZSprojektnr = ?", xPJ.PJprojektnr)))
    End Sub

    ''' <summary>
    ''' An automatic WBF amount with cents, 1234.5, is stored unchanged.
    ''' </summary>
    <Fact>
    Public Sub Automatische_WBF_mit_Cent_wird_gespeichert()
        Dim xT = NeueEinheit(NeuesProjekt(), "W1")
        xT.TOPwbfauto = 1234.5D
        Assert.True(xT.Update_TOPS_Wbf(xT))
        Assert.Equal(1234.5D, CDec(Wert("SELECT TOPwbfauto FROM TOPS WHERE TOPprojektnr = ?", xT.TOPprojektnr)))
    End Sub

    ''' <summary>
    ''' Setting a document's approval also stamps the change user with gWinUser and the change date
    ''' with today.
    ''' </summary>
    <Fact>
    Public Sub Freigabe_eines_Dokuments_setzt_den_Aenderungsstempel()
        Dim xST = New SYSTORE().Read_SYSTORE(NeueDatei(0, "Plan").STstoreid)
        xST.STfreidat = New Date(2024, 1, 15)
        xST.STfreiusr = "Pruefer"
        Assert.True(xST.Update_SYSTORE_Freigabe(xST))
        Dim xNeu = New SYSTORE().Read_SYSTORE(xST.STstoreid)
        Assert.Equal("Pruefer", xNeu.STfreiusr)
        Assert.Equal(gWinUser, xNeu.STaeuser)
        Assert.Equal(Today, xNeu.STaeda.Date)
    End Sub

    ''' <summary>
    ''' The bank guarantee term of 36 is kept when the work contract is updated.
    ''' </summary>
    <Fact>
    Public Sub Laufzeit_der_Bankgarantie_wird_beim_Aendern_des_Werkvertrags_gespeichert()
        Dim xWV = NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Garant"), 5000)
        xWV = New WVERTRAG().Read_WVERTRAG(xWV.WVwvnr)
        xWV.WVlaufzeitBG = 36
        Assert.True(xWV.Update_WVERTRAG(xWV))
        Assert.Equal(36L, New WVERTRAG().Read_WVERTRAG(xWV.WVwvnr).WVlaufzeitBG)
    End Sub

    ''' <summary>
    ''' Shifting the first three pictures of a project moves them round: order 1,2,3 becomes 2,3,1.
    ''' </summary>
    <Fact>
    Public Sub Die_drei_ersten_Bilder_eines_Projekts_werden_reihum_verschoben()
        Dim xPJ = NeuesProjekt()
        Dim xIds As New List(Of String)
        For i = 1 To 3
            Dim xWA As New WWW_ANHANG
            xWA.WAprojektnr = xPJ.PJprojektnr
            xWA.WAeinheitennr = ""
            xWA.WAstoreid = CStr(NeueDatei(0, "Bild " & i).STstoreid)
            xWA.WAbereich = "B"
            xWA.WAsort = i
            ' WAsort 1 to 3 fixes the loading order used by the list below.
            Assert.True(xWA.Insert_WWW_ANHANG(xWA))
            xIds.Add(xWA.WAstoreid)
        Next
        Dim xListe As New WWW_ANHANGListe
        xListe.Load_WWW_ANHANG_Liste("", "WHERE WAprojektnr = " & xPJ.PJprojektnr & " ORDER BY WAsort")
        xListe.Shift_Bilder(2)
        ' The list is indexed from 0 here; the store ids are compared as strings.
        Assert.Equal({xIds(1), xIds(2), xIds(0)}, {0L, 1L, 2L}.Select(Function(k) CStr(xListe.Get_WWW_ANHANG(k).WAstoreid)))
    End Sub

    <Fact>
    Public Sub Berichtszeile_18b_liest_Geschaefte_und_Abstellplaetze()
        Dim xZ As New ZREPORT18b
        xZ.PJprojektnr = NeuesProjekt().PJprojektnr
        xZ.GSges = 4
        xZ.APkum = 2.5
        Assert.True(xZ.Insert_ZREPORT18b(xZ))
        Dim xListe As New ZREPORT18bListe
        xListe.Load_ZREPORT18b_Liste("", "WHERE PJprojektnr = " & xZ.PJprojektnr)
        Assert.Equal(4L, xListe.Get_ZR18b(1).GSges)
        Assert.Equal(2.5, xListe.Get_ZR18b(1).APkum)
    End Sub

    ''' <summary>
    ''' An invoice linked to a business case that was already deleted is still deleted fully,
    ''' including its stored file.
    ''' </summary>
    <Fact>
    Public Sub Ausgangsrechnung_zu_geloeschtem_Geschaeftsfall_wird_ganz_geloescht()
        Dim xGF = NeuerGeschäftsfall(0, "Rechnung")
        Dim xAR = NeueAusgangsrechnung(NeuesProjekt(), NeueAdresse("Fallweg"), 100)
        ' The business case is deleted before the invoice is linked, so the link points to a case
        ' that no longer exists.
        A_BO.Geschäftsfall_löschen(xGF.GFgfnummer)
        xAR.ARKgfnummer = xGF.GFgfnummer
        xAR.ARKstoreid2 = NeueDatei(0, "Rechnung").STstoreid
        Assert.True(xAR.Update_AR_GF(xAR))
        A_BO.Ausgangsrechnung_löschen(xAR.ARKarechnungsnr)
        Assert.Null(New SYSTORE().Read_SYSTORE(xAR.ARKstoreid2))
    End Sub

    ''' <summary>
    ''' Approval writes an attachment to the ELO folder only when the check sheet gives a PDF; a
    ''' missing store record writes nothing.
    ''' </summary>
    <Fact>
    Public Sub Freigabe_schreibt_den_Anhang_nur_mit_dem_PDF_des_Pruefblatts()
        ' A fresh folder with a random name keeps files from other runs out of the checks.
        Dim xOrdner = Path.Combine(Path.GetTempPath(), "elo-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(xOrdner)
        Parameterwert("ELO", "CTPtxt1", xOrdner)
        Dim xER = NeueEingangsrechnung(NeuerWerkvertrag(NeuesProjekt(), NeueAdresse("Prüfer"), 1000), 1200)
        Dim xELO As New ER_ELO
        xELO.ELOid = "FRG-" & A_BO.GetNewRecordID("ELO")
        Assert.True(xELO.Insert_ER_ELO(xELO))

        ' A store record that is missing gives no PDF, so no attachment is spooled.
        xER.ERstoreid = A_BO.GetNewRecordID("ST")
        Assert.True(ELO.ERtoELOapprove(xER, xELO, False))
        Assert.Empty(Directory.GetFiles(xOrdner))

        ' A Word check sheet gives the PDF and the attachment that names it.
        Dim xST = New SYSTORE().Read_SYSTORE(NeueDatei(0, "Prüfblatt").STstoreid)
        ' Marks the stored file as "docx", so approval turns it into a PDF.
        xST.STfiletype = "docx"
        Assert.True(xST.Update_SYSTORE(xST))
        xER.ERstoreid = xST.STstoreid
        Assert.True(ELO.ERtoELOapprove(xER, xELO, False))
        Dim xPdf = Path.GetFileName(Directory.GetFiles(xOrdner, "*.pdf").Single())
        ' The single XML file must name the single PDF written beside it.
        Assert.Contains("name=""" & xPdf & """", File.ReadAllText(Directory.GetFiles(xOrdner, "*.xml").Single()))
    End Sub
End Class
