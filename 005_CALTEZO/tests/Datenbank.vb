Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The test database, shared by all tests: created afresh once per run by the setup script, then
''' connected and started the way the programs do it (gSQLserver, dbConnection.Connect "S",
''' InitCodetabelle, Standardwerte_initialisieren). Every test makes its own rows with new numbers,
''' so no test depends on another one or on the order.
''' </summary>
Public Class Datenbank
    Implements IDisposable

    ''' <summary>
    ''' The same name goes to setup.sh and to dbConnection.Connect, so the tests open exactly the
    ''' database the script has just created.
    ''' </summary>
    Public Const Name As String = "caltezo_test"

    Public Sub New()
        ' The repository root comes from the assembly's AssemblyMetadata entry with the key Repo;
        ' First throws if the assembly carries no such entry, so the fixture fails before any
        ' script runs.
        Dim xRepo = GetType(Datenbank).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyMetadataAttribute), False).
            Cast(Of Reflection.AssemblyMetadataAttribute).First(Function(a) a.Key = "Repo").Value
        ' bash is started directly (UseShellExecute off) with the script path and two arguments:
        ' the database name and pelvetor_auswertung.
        Dim xStart As New ProcessStartInfo("bash", Path.Combine(xRepo, "005_CALTEZO", "db", "setup.sh") & " " & Name & " pelvetor_auswertung") With {.UseShellExecute = False}
        Using xSetup As Process = Process.Start(xStart)
            ' The script must finish before connecting; a non-zero exit throws, so the whole DB
            ' collection fails instead of running against a half-built database.
            xSetup.WaitForExit()
            If xSetup.ExitCode <> 0 Then Throw New InvalidOperationException("setup.sh endete mit " & xSetup.ExitCode)
        End Using

        ' CALTEZO reports errors in message boxes; they are closed at once and written to a log.
        Dim xSchliesser As New Thread(AddressOf BoxenSchliessen) With {.IsBackground = True}
        ' As a background thread, its endless loop doesn't keep the test process alive once the
        ' run ends. It starts before Connect, so a box shown during Connect or the start-up calls
        ' below is already caught.
        xSchliesser.Start()

        gSQLserver = "localhost"
        ' No result of Connect is used here; gCnn's state is checked instead, and anything but
        ' Open stops the fixture.
        Call New dbConnection().Connect(Name, "S")
        If gCnn.State <> ConnectionState.Open Then Throw New InvalidOperationException("Datenbank " & Name & " ist nicht offen")
        gWinUser = "*TEST"
        ' The code rows a company sets up before its first work: country, standard VAT code and rate.
        For Each xZeile In {({"LAND", "A", "1", "Österreich"}), ({"*STD", "1", "20", ""}), ({"MWST", "20", "20 %", ""})}
            ' OleDb binds ? placeholders by position, so the four values of a row fill
            ' CTPcodename, CTPindex, CTPtxt1 and CTPtxt2 in that order, while CTPsort 1, CTPnum1
            ' 20 and CTPloek ' ' are fixed; e.g. {"MWST", "20", "20 %", ""} gives code MWST, index
            ' 20, text 20 %. A new command per row keeps the parameter lists from piling up.
            Using xCmd As New OleDbCommand("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPsort, CTPtxt1, CTPtxt2, CTPnum1, CTPloek) VALUES (?, ?, 1, ?, ?, 20, ' ')", gCnn)
                For Each xWert In xZeile
                    xCmd.Parameters.AddWithValue("@p", xWert)
                Next
                xCmd.ExecuteNonQuery()
            End Using
        Next
        ' The code table is loaded only after the three rows exist, so the copy in memory holds
        ' them; rows added later need RefreshCodetabelle, as Testdaten.Code does.
        A_BO.InitCodetabelle("")
        ' Default settings are read after the code table, in the programs' start-up order;
        ' Parameterwert repeats this call after changing a *PAR row.
        Parameter.Standardwerte_initialisieren()
        ' The file store and the temp path are one folder under the system temp folder;
        ' CreateDirectory leaves an existing folder and its files alone, so files from earlier
        ' runs stay.
        gFilePath = Path.Combine(Path.GetTempPath(), "caltezo-ablage")
        gTempPath = gFilePath
        Directory.CreateDirectory(gFilePath)
    End Sub

    ''' <summary>
    ''' Loops forever: every 100 ms it takes a snapshot of the open forms, logs each one's caption
    ''' and text and asks it to close. Every open form is closed this way, not only message boxes.
    ''' </summary>
    Private Shared Sub BoxenSchliessen()
        Do
            Thread.Sleep(100)
            ' Any error, e.g. a form closed between the snapshot and BeginInvoke, is swallowed, so
            ' the loop never ends by itself.
            Try
                ' ToArray copies the list first, because closing forms changes
                ' Application.OpenForms while it is being walked.
                For Each xForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    ' Mono's message box keeps its text in the field msgbox_text.
                    Dim xText = xForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    ' Without a msgbox_text field GetField returns Nothing and the log gets an
                    ' empty text; appending keeps the messages of all runs in one file.
                    File.AppendAllText(Path.Combine(Path.GetTempPath(), "caltezo-tests-meldungen.log"), Now & " " & xForm.Text & ": " & If(xText?.GetValue(xForm), "") & vbLf)
                    ' BeginInvoke hands Close to the thread that owns the form instead of closing
                    ' it from this one, and doesn't wait for it.
                    xForm.BeginInvoke(New MethodInvoker(AddressOf xForm.Close))
                Next
            Catch
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the connection is closed; the database stays until setup.sh recreates it on the
        ' next run.
        Call New dbConnection().DisConnect()
    End Sub
End Class

''' <summary>
''' Test classes marked Collection("DB") share one Datenbank, made before their first test and
''' disposed after their last; xUnit doesn't run tests of one collection in parallel, so they never
''' use gCnn and the global settings at the same time.
''' </summary>
<CollectionDefinition("DB")>
Public Class DatenbankSammlung
    Implements ICollectionFixture(Of Datenbank)
End Class

''' <summary>Reading back from the database, and the rows most jobs start from.</summary>
Public Module Testdaten

    ''' <summary>The first column of the first row of a query on gCnn, or Nothing.</summary>
    Public Function Wert(ByVal nSql As String, ParamArray nWerte() As Object) As Object
        ' Parameters bind by position, in the order of nWerte.
        Using xCmd As New OleDbCommand(nSql, gCnn)
            For Each xWert In nWerte
                xCmd.Parameters.AddWithValue("@p", xWert)
            Next
            Dim xErg = xCmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when no row matches and DBNull for a NULL column; both
            ' come back as Nothing.
            Return If(IsDBNull(xErg), Nothing, xErg)
        End Using
    End Function

    ''' <summary>
    ''' No parameters: callers put values into the SQL text themselves.
    ''' </summary>
    Public Sub Ausfuehren(ByVal nSql As String)
        Using xCmd As New OleDbCommand(nSql, gCnn)
            xCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A code row, also put into the code table in memory.</summary>
    Public Sub Code(ByVal nName As String, ByVal nIndex As String, Optional ByVal nTxt1 As String = "", Optional ByVal nTxt2 As String = "",
                    Optional ByVal nTxt3 As String = "", Optional ByVal nTxt4 As String = "", Optional ByVal nNum1 As Decimal = 0)
        Dim xCP As New CODE_POS
        ' An existing row with the same name and index ends the call unchanged, so a second call
        ' with other texts keeps the first ones.
        If xCP.Read_CODE_POS(nName, nIndex) IsNot Nothing Then Exit Sub
        xCP.CTPcodename = nName
        xCP.CTPindex = nIndex
        xCP.CTPsort = 1
        xCP.CTPtxt1 = nTxt1
        xCP.CTPtxt2 = nTxt2
        xCP.CTPtxt3 = nTxt3
        xCP.CTPtxt4 = nTxt4
        xCP.CTPnum1 = nNum1
        ' A failed insert fails the test at once; the same Assert.True guards every insert in this
        ' module.
        Assert.True(xCP.Insert_CODE_POS(xCP))
        ' Only the named code is reloaded into memory, so lookups see the new row at once.
        A_BO.RefreshCodetabelle(nName)
    End Sub

    Public Function NeueAdresse(ByVal nName As String, Optional ByVal nVorname As String = "") As ADRESSE
        Dim xAD As New ADRESSE
        xAD.ADadnr = A_BO.GetNewRecordID("AD")
        xAD.ADanrede = "1"
        xAD.ADznf1 = nName
        xAD.ADvnf2 = nVorname
        ' With no first name ADsube ends in a space: NeueAdresse("Erwerber") gives "Erwerber ".
        xAD.ADsube = nName & " " & nVorname
        xAD.ADstrasse = "Hauptstraße 1"
        xAD.ADland = "A"
        xAD.ADplz = "1010"
        xAD.ADort = "Wien"
        xAD.ADemail = nName.ToLower() & "@example.org"
        Assert.True(xAD.Insert_ADRESSE(xAD))
        Return xAD
    End Function

    Public Function NeuesProjekt(Optional ByVal nName As String = "Wohnpark") As PROJEKT
        Dim xPJ As New PROJEKT
        xPJ.PJprojektnr = A_BO.PJ_GetProjektnr()
        xPJ.PJname = nName
        xPJ.PJkurzzeichen = "P" & xPJ.PJprojektnr
        xPJ.PJbereich = "1"
        xPJ.PJland = "A"
        xPJ.PJland2 = "A"
        xPJ.PJland3 = "A"
        xPJ.PJwcd = "EUR"
        xPJ.PJustproz = 20
        xPJ.PJzahlplan = "STD"
        Assert.True(xPJ.Insert_PROJEKT(xPJ))
        Return xPJ
    End Function

    Public Function NeuesGewerk(ByVal nPJ As PROJEKT, ByVal nGruppe As String, ByVal nGewerk As String) As GEWERKE
        Dim xBL As New BAULOS
        ' Baulos 1 is created only with a project's first trade; further trades reuse it.
        If xBL.Read_BAULOS(nPJ.PJprojektnr, "1") Is Nothing Then
            xBL.BLprojektnr = nPJ.PJprojektnr
            xBL.BLbaulos = "1"
            Assert.True(xBL.Insert_BAULOS(xBL))
        End If
        Dim xGEW As New GEWERKE
        xGEW.GEWprojektnr = nPJ.PJprojektnr
        xGEW.GEWbaulos = "1"
        xGEW.GEWgewgruppe = nGruppe
        xGEW.GEWgewerknr = nGewerk
        xGEW.GEWbezeichnung = "Gewerk " & nGruppe & nGewerk
        xGEW.GEWustproz = 20
        Assert.True(xGEW.Insert_GEWERKE(xGEW, False))
        Return xGEW
    End Function

    Public Function NeueEinheit(ByVal nPJ As PROJEKT, ByVal nTop As String, Optional ByVal nPreis As Decimal = 0) As TOPS
        Dim xT As New TOPS
        xT.TOPprojektnr = nPJ.PJprojektnr
        xT.TOPeinheitennr = nTop
        xT.TOPbaulos = "1"
        xT.TOPbezeichnung = "Top " & nTop
        xT.TOPeinheitenart = "1"
        xT.TOPwohnflaeche = 70
        xT.TOPvkpreisbrutto = nPreis
        ' The net price takes off 20 % VAT: 120000 gross gives 100000 net; the default 0 gives 0
        ' for both.
        xT.TOPvkpreisnetto = nPreis / 1.2D
        Assert.True(xT.Insert_TOPS(xT))
        Return xT
    End Function

    Public Function NeuerWerkvertrag(ByVal nPJ As PROJEKT, ByVal nAD As ADRESSE, ByVal nNetto As Decimal) As WVERTRAG
        ' The project worked on sets the currency the amounts are converted to.
        gPJwcd = nPJ.PJwcd
        ' Each contract gets its own trade in group 2, numbered from the GW sequence, so two
        ' contracts never share one.
        Dim xGEW = NeuesGewerk(nPJ, "2", CStr(A_BO.GetNewRecordID("GW")))
        Dim xWV As New WVERTRAG
        xWV.WVwvnr = A_BO.GetNewRecordID("WV")
        xWV.WVprojektnr = nPJ.PJprojektnr
        xWV.WVbaulos = xGEW.GEWbaulos
        xWV.WVgewgruppe = xGEW.GEWgewgruppe
        xWV.WVgewerknr = xGEW.GEWgewerknr
        xWV.WVadnr = nAD.ADadnr
        xWV.WVvertragsnr = "WV-" & xWV.WVwvnr
        xWV.WVvertragsdat = Today
        xWV.WVvs_netto = nNetto
        xWV.WVustproz = 20
        ' Gross is net plus 20 %: 1000 gives 1200. With gPJwcd EUR, Werkvertrag_Nachträge.Runden
        ' leaves amounts as they are, without five-centime rounding.
        xWV.WVvs_brutto = nNetto * 1.2D
        xWV.WVwcode = "EUR"
        xWV.WVwkurs = 1
        Assert.True(xWV.Insert_WVERTRAG(xWV))
        Return xWV
    End Function

    Public Function NeueAusgangsrechnung(ByVal nPJ As PROJEKT, ByVal nAD As ADRESSE, ByVal nNetto As Decimal, Optional ByVal nDatum As Date = Nothing) As AR
        Dim xAR As New AR
        xAR.ARKarechnungsnr = A_BO.GetNewRecordID("AR")
        xAR.ARKprojektnr = nPJ.PJprojektnr
        xAR.ARKadnr = nAD.ADadnr
        ' A Date parameter can't be left out, so its default Nothing (the minimum date) stands for
        ' none and becomes today; passing that date on purpose also gives today.
        xAR.ARKdatum = If(nDatum = Nothing, Today, nDatum)
        xAR.ARKfaellig = xAR.ARKdatum.AddDays(14)
        xAR.ARKnetto = nNetto
        xAR.ARKmwstproz = 20
        ' For 1000 net: 200 VAT, 1200 gross, all of it open.
        xAR.ARKmwst = nNetto * 0.2D
        xAR.ARKbrutto = nNetto * 1.2D
        xAR.ARKoffen = xAR.ARKbrutto
        xAR.ARKrekreis = "0"
        xAR.ARKstatus = "1"
        xAR.ARKrechart = "AR"
        Assert.True(xAR.Insert_AR(xAR))
        Return xAR
    End Function

    Public Function NeuerGeschäftsfall(ByVal nPJ As Long, ByVal nBezeichnung As String) As GFALL
        Dim xGF As New GFALL
        xGF.GFgfnummer = A_BO.GetNewRecordID("GF")
        xGF.GFprojektnr = nPJ
        xGF.GFbezeichnung = nBezeichnung
        xGF.GFdatum = Now
        Assert.True(xGF.Insert_GFALL(xGF))
        Return xGF
    End Function

    ''' <summary>A file in the store (SYSTORE row and the file under gFilePath).</summary>
    Public Function NeueDatei(ByVal nGF As Long, ByVal nInhalt As String) As SYSTORE
        Dim xST As New SYSTORE
        xST.STstoreid = A_BO.GetNewRecordID("ST")
        xST.STtitel = "Test " & xST.STstoreid
        ' The case and store numbers take eight digits each: case 42 and store 7 give
        ' \00000042_00000007.txt, placed under gFilePath.
        xST.STfilename = "\" & Format(nGF, "00000000") & "_" & Format(xST.STstoreid, "00000000") & ".txt"
        xST.STfileorig = "notiz.txt"
        xST.STdatum = Now
        File.WriteAllText(xFilePath(gFilePath & xST.STfilename), nInhalt)
        Assert.True(xST.Insert_SYSTORE(xST))
        Return xST
    End Function

    ''' <summary>A rental contract on one unit; the pending (A) rent is 5 % above the current one.</summary>
    Public Function NeuerMietvertrag(ByVal nPJ As PROJEKT, ByVal nAD As ADRESSE, ByVal nTop As String, ByVal nNetto As Decimal, ByVal nIndexanp2 As Date) As MVERTRAG
        Dim xMV As New MVERTRAG
        xMV.MVKvertragsnr = A_BO.GetNewRecordID("MV")
        xMV.MVKprojektnr = nPJ.PJprojektnr
        xMV.MVKadnr = nAD.ADadnr
        xMV.MVKtops = nTop
        xMV.MVKdatum = Today.AddYears(-1)
        xMV.MVKbeginn = Today.AddYears(-1)
        xMV.MVKindexanp2 = nIndexanp2
        Assert.True(xMV.Insert_MVERTRAG(xMV))
        Dim xT As New MVERTRAG_TOP
        xT.MVTvertragsnr = xMV.MVKvertragsnr
        xT.MVTprojektnr = nPJ.PJprojektnr
        xT.MVTeinheitennr = nTop
        xT.MVTmwstproz = 10
        xT.MVTnetto = nNetto
        ' Current rent at 10 % VAT: 1000 net gives 100 VAT and 1100 gross; the A amounts are 1050,
        ' 105 and 1155, as 1.155 is 1.05 times 1.1.
        xT.MVTmwst = nNetto / 10
        xT.MVTbrutto = nNetto * 1.1D
        xT.MVTnettoA = nNetto * 1.05D
        xT.MVTmwstA = nNetto * 0.105D
        xT.MVTbruttoA = nNetto * 1.155D
        Assert.True(xT.Insert_MVERTRAG_TOP(xT))
        Return xMV
    End Function

    ''' <summary>
    ''' A purchase contract of one unit (gross nBrutto, 20 % VAT) with the instalments 30 % and 70 %
    ''' (kind V) and the project manager's share (position -1).
    ''' </summary>
    Public Function NeuerKaufvertrag(ByVal nBrutto As Decimal) As KVERTRAG
        ' Every call makes a new project with unit K1 and a new buyer, so purchase contracts never
        ' share a project.
        Dim xPJ = NeuesProjekt()
        NeueEinheit(xPJ, "K1", nBrutto)
        Dim xKV As New KVERTRAG
        xKV.KVKvertragsnr = A_BO.GetNewRecordID("KV")
        xKV.KVKprojektnr = xPJ.PJprojektnr
        xKV.KVKadnr = NeueAdresse("Erwerber").ADadnr
        xKV.KVKdatum = Today
        xKV.KVKmwstproz = 20
        xKV.KVKvertragsart = "1"
        xKV.KVKsteuertyp = "1"
        xKV.KVKtops = "K1"
        Assert.True(xKV.Insert_KVERTRAG(xKV))
        Dim xT As New KVERTRAG_TOP
        xT.KVTvertragsnr = xKV.KVKvertragsnr
        xT.KVTprojektnr = xPJ.PJprojektnr
        xT.KVTeinheitennr = "K1"
        xT.KVTmwstproz = 20
        xT.KVTbrutto = nBrutto
        ' 120000 gross splits into 100000 net and 20000 VAT.
        xT.KVTnetto = nBrutto / 1.2D
        xT.KVTmwst = nBrutto - xT.KVTnetto
        Assert.True(xT.Insert_KVERTRAG_TOP(xT))
        ' Positive numbers become instalments of kind V with shares 30 and 70, together 100;
        ' position -1 becomes kind S with share 0.
        For Each xPos In {({1, 30}), ({2, 70}), ({-1, 0})}
            Dim xP As New KVERTRAG_POS
            xP.KVPvertragsnr = xKV.KVKvertragsnr
            xP.KVPposnr = xPos(0)
            xP.KVPpositionsart = If(xPos(0) > 0, "V", "S")
            xP.KVPanteilproz = xPos(1)
            xP.KVPmwstproz = 20
            Assert.True(xP.Insert_KVERTRAG_POS(xP))
        Next
        Return xKV
    End Function

    Public Function NeueEingangsrechnung(ByVal nWV As WVERTRAG, ByVal nBrutto As Decimal) As ER
        Dim xER As New ER
        xER.ERwvnr = nWV.WVwvnr
        xER.ERposnr = A_BO.ER_GetPosnr(nWV.WVwvnr)
        xER.ERprojektnr = nWV.WVprojektnr
        xER.ERbaulos = nWV.WVbaulos
        xER.ERgewgruppe = nWV.WVgewgruppe
        xER.ERgewerknr = nWV.WVgewerknr
        xER.ERadnr = nWV.WVadnr
        xER.ERrechnungsart = "TR"
        xER.ERerechnungsnr = "L-" & xER.ERposnr
        xER.ERdatum = Today
        xER.EReindat = Today
        xER.ERfaellig = Today.AddDays(30)
        xER.ERustproz = 20
        ' 1200 gross gives 1000 net and 200 VAT.
        xER.ERnetto = nBrutto / 1.2D
        xER.ERust = nBrutto - xER.ERnetto
        xER.ERbrutto = nBrutto
        ' The checked amounts (4) equal the invoice.
        xER.ERnetto4 = xER.ERnetto
        xER.ERust4 = xER.ERust
        xER.ERbrutto4 = nBrutto
        xER.ERwcode = "EUR"
        Assert.True(xER.Insert_ER(xER))
        Return xER
    End Function

    Public Function NeuerBenutzer(ByVal nName As String, ByVal nPasswort As String) As BENUTZER
        Dim xU As New BENUTZER
        xU.USRbenutzer = nName
        xU.USRname = "Test " & nName
        xU.USRpassword = nPasswort
        xU.USRbersystem = "1"
        ' The screen colours InitAppUser applies.
        xU.USRchdr1 = "-1" : xU.USRchdr2 = "-1" : xU.USRcbot1 = "-1" : xU.USRcbot2 = "-1" : xU.USRctab1 = "-1" : xU.USRctab2 = "-1"
        xU.USRctaba1 = "-1" : xU.USRctaba2 = "-1" : xU.USRctabc1 = "-1" : xU.USRctabc2 = "-1" : xU.USRcgridh1 = "-1" : xU.USRcgridh2 = "-1" : xU.USRcgridr = "-1"
        Assert.True(xU.Insert_BENUTZER(xU))
        Return xU
    End Function

    ''' <summary>A one-page PDF in the temp folder.</summary>
    Public Function EinePdfSeite(ByVal nText As String) As String
        ' A new GUID in the name keeps calls with the same text from overwriting each other; nText
        ' must be usable in a file name. The single page is blank.
        Dim xDatei = Path.Combine(Path.GetTempPath(), nText & "-" & Guid.NewGuid().ToString("N") & ".pdf")
        Using xDoc As New PdfSharp.Pdf.PdfDocument()
            xDoc.AddPage()
            xDoc.Save(xDatei)
        End Using
        Return xDatei
    End Function

    ''' <summary>
    ''' A signed purchase contract (120000 gross; its 70 % instalment due at completion, code GF)
    ''' in a project with a liquidity plan of nQuartale quarters from 1 January of this year, and
    ''' completion nFertig months after that day.
    ''' </summary>
    Public Function LiquiditätsProjekt(ByVal nQuartale As Integer, ByVal nFertig As Integer) As PROJEKT
        Dim xKV = NeuerKaufvertrag(120000)
        Assert.True(A_BO.Kaufvertrag_neu_berechnen(xKV.KVKvertragsnr))
        NeuesGewerk(New PROJEKT().Read_PROJEKT(xKV.KVKprojektnr), "2", "01")
        Dim xStart = New Date(Today.Year, 1, 1)
        ' Position 2 is the 70 % instalment made by NeuerKaufvertrag; its payment code becomes GF.
        Ausfuehren("UPDATE KVERTRAG_POS SET KVPzahlung = 'GF' WHERE KVPvertragsnr = " & xKV.KVKvertragsnr & " AND KVPposnr = 2")
        Ausfuehren(String.Format("UPDATE KVERTRAG SET KVKdatum = '{0:yyyy-MM-dd}', KVKunterschrift = '{0:yyyy-MM-dd}' WHERE KVKvertragsnr = {1}", xStart, xKV.KVKvertragsnr))
        ' Completion lies nFertig months after the start: nFertig 5 gives 1 June of this year.
        Ausfuehren(String.Format("UPDATE PROJEKT SET PJliquid = '{0:yyyy-MM-dd}', PJlq = {1}, PQfertigdat = '{2:yyyy-MM-dd}', PJerloesRE = 120000, PJkostenRE = 100000 WHERE PJprojektnr = {3}",
                                 xStart, nQuartale, xStart.AddMonths(nFertig), xKV.KVKprojektnr))
        For xLfd = 1 To nQuartale
            Dim xPQ As New PROJEKT_LQ
            xPQ.PQprojektnr = xKV.KVKprojektnr
            xPQ.PQlfd = xLfd
            ' Row n starts 3(n-1) months after the start: rows 1 to 3 begin on 1 January, 1 April
            ' and 1 July.
            xPQ.PQquartal = xStart.AddMonths(3 * (xLfd - 1))
            Assert.True(xPQ.Insert_PROJEKT_LQ(xPQ))
        Next
        ' Read again, so the returned project carries the values the UPDATE statements set.
        Return New PROJEKT().Read_PROJEKT(xKV.KVKprojektnr)
    End Function

    ''' <summary>PQisteinn of one quarter row.</summary>
    Public Function Isteinnahme(ByVal nPJ As PROJEKT, ByVal nLfd As Integer) As Decimal
        ' CDec of Nothing is 0, so a missing row or an empty PQisteinn reads as 0.
        Return CDec(Wert("SELECT PQisteinn FROM PROJEKT_LQ WHERE PQprojektnr = ? AND PQlfd = ?", nPJ.PJprojektnr, nLfd))
    End Function

    ''' <summary>The text of the first file embedded in a PDF (the e-invoice XML).</summary>
    Public Function EingebettetesXml(ByVal nPdf As String) As String
        Using xDoc = PdfSharp.Pdf.IO.PdfReader.Open(nPdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            ' The catalog's /Names/EmbeddedFiles/Names array alternates file names and file
            ' specifications, so element 1 is the specification of the first file.
            Dim xNamen = xDoc.Internals.Catalog.Elements.GetDictionary("/Names").Elements.GetDictionary("/EmbeddedFiles").Elements.GetArray("/Names")
            Dim xDatei = xNamen.Elements.GetDictionary(1).Elements.GetDictionary("/EF").Elements.GetDictionary("/F")
            ' /EF /F holds the embedded stream; UnfilteredValue undoes its compression, and the
            ' bytes are read as UTF-8.
            Return System.Text.Encoding.UTF8.GetString(xDatei.Stream.UnfilteredValue)
        End Using
    End Function

    ''' <summary>Sets one column of a *PAR code row and reads the settings in again, as at start-up.</summary>
    Public Sub Parameterwert(ByVal nIndex As String, ByVal nSpalte As String, ByVal nWert As Object)
        ' The column name goes into the text, as OleDb can't bind a column name; value and index
        ' bind to the two ? in that order.
        Using xCmd As New OleDbCommand("UPDATE CODE_POS SET " & nSpalte & " = ? WHERE CTPcodename = '*PAR' AND CTPindex = ?", gCnn)
            xCmd.Parameters.AddWithValue("@w", nWert)
            xCmd.Parameters.AddWithValue("@i", nIndex)
            ' Exactly one row must change, so a wrong index or an absent *PAR row fails the test.
            Assert.Equal(1, xCmd.ExecuteNonQuery())
        End Using
        ' Reading the defaults again makes the global settings show the new value, as after a
        ' restart.
        Parameter.Standardwerte_initialisieren()
    End Sub
End Module
