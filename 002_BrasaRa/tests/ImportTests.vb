''' <summary>
''' The import job: BrasaRa.exe started on one file of a folder imports every XML file there into
''' ER_ELO, flags unknown suppliers in Projektcontrolling, moves the files to Processed and deletes
''' what is no XML.
''' </summary>
Public Class ImportTests
    Implements IClassFixture(Of Programmlauf)

    ''' <summary>
    ''' Builds one obj element. nIndex holds name/value pairs read two at a time, so it must have an
    ''' even count, or nIndex(i + 1) runs past the end. Passing no pairs gives an empty indexlist.
    ''' </summary>
    Private Shared Function Obj(ByVal nGuid As String, ByVal nIdate As String, ParamArray nIndex() As String) As String
        Dim xText = "<obj guid=""" & nGuid & """><desc value=""Rechnung " & nGuid & """/><idate value=""" & nIdate & """/><indexlist>"
        For i = 0 To nIndex.Length - 1 Step 2
            xText &= "<index name=""" & nIndex(i) & """ value=""" & nIndex(i + 1) & """/>"
        Next
        Return xText & "</indexlist></obj>"
    End Function

    ''' <summary>
    ''' UTF8Encoding(False) writes no byte order mark, so the bytes start with the declaration that
    ''' names UTF-8.
    ''' </summary>
    Private Shared Sub Xml(ByVal nDatei As String, ParamArray nObj() As String)
        File.WriteAllText(nDatei, "<?xml version=""1.0"" encoding=""UTF-8""?><export><objects>" & String.Join("", nObj) & "</objects></export>", New Text.UTF8Encoding(False))
    End Sub

    <Fact>
    Public Sub Ordner_importieren()
        ' The five-digit suffix goes into every id and supplier number, so rows left by earlier
        ' runs in the shared databases do not collide with this run's rows.
        Dim xKenn = New Random().Next(10000, 99999).ToString()
        Dim xLief As New ADRESSE
        xLief.ADadnr = A_BO.GetNewRecordID("AD")
        xLief.ADznf1 = "Dachbau GmbH"
        xLief.ADsube = "Dachbau GmbH " & xKenn
        ' ADkonto "7" & xKenn is the number that A carries in S_SUPPLIER_NO, so the import matches
        ' A to this address (see the ELOadnr and ELOsube checks below).
        xLief.ADkonto = "7" & xKenn
        xLief.ADloek = ""
        Assert.True(xLief.Insert_ADRESSE(xLief))
        ' C (status 9) and D (status 1) exist before the import with old values. The expected
        ' results below are that C is reactivated and overwritten, while D keeps "ALT", barcode 55
        ' and status 1.
        For Each xAlt In {New With {.Id = "C" & xKenn, .Status = "9", .Wv = 0L}, New With {.Id = "D" & xKenn, .Status = "1", .Wv = 5L}}
            Dim xER As New ER_ELO With {.ELOid = xAlt.Id, .ELOstatus = xAlt.Status, .ELObarcode = "55", .ELOrenr = "ALT", .ELObemerkungen = "alt", .ELOwvnr = xAlt.Wv, .ELOposnr = xAlt.Wv}
            Assert.True(xER.Insert_ER_ELO(xER))
        Next
        ' This connection stays open for both program runs and is closed only at the end of the
        ' test.
        Dim xPC As New OleDbConnection("Provider=SQLOLEDB;Data Source=app01.example\TOOLS;Initial Catalog=Projektcontrolling;Integrated Security=SSPI;")
        xPC.Open()
        ' Deleting first lets the insert succeed even when an earlier run left a row with this
        ' number. The flag starts at 0 so the later check can see the import set it to 1.
        Programmlauf.Ausfuehren("DELETE FROM Lieferanten WHERE LiefNr = ?", xPC, "9" & xKenn)
        Programmlauf.Ausfuehren("INSERT INTO Lieferanten (LiefNr, LiefName, is_transferred_to_pelvetor) VALUES (?, ?, 0)", xPC, "9" & xKenn, "Neubau KG " & xKenn)

        Dim xExe = Programmlauf.Ordner()
        ' The ini points the copied program at the test database on localhost.
        File.WriteAllText(Path.Combine(xExe, "Pelvetor-ELO-Import.ini"), "<Pelvetor><Pelvetor-DB>localhost|" & Programmlauf.Datenbank & "</Pelvetor-DB></Pelvetor>")
        Dim xEin = Path.Combine(xExe, "Eingang")
        Directory.CreateDirectory(Path.Combine(xEin, "Processed"))
        ' A is a new invoice of a known supplier; B follows in the same file with fewer index values
        ' and a supplier known only to Projektcontrolling.
        Xml(Path.Combine(xEin, "rechnung.xml"),
            Obj("A" & xKenn, "20261201", "S_BARCODE", "DE4711", "S_RESPONSIBLE", "mayer", "S_INVOICE_RECEIPT_DATE", "20261202", "S_DUE_DATE", "20261230",
                "S_INCOMING_INV_NO", "R-100", "S_INVOICE_NETTO_AMOUNT", "1234,56", "S_PROJECT_NO", "12", "S_SUPPLIER_NO", "7" & xKenn, "S_SUPPLIER_TITLE", "Dachbau"),
            Obj("B" & xKenn, "20261203", "S_BARCODE", "4712", "S_INCOMING_INV_NO", "R-200", "S_SUPPLIER_NO", "9" & xKenn, "S_SUPPLIER_TITLE", "Neubau KG " & xKenn))
        ' status.xml is never named on the command line. Its checks below show that one start
        ' processes every XML file in the folder.
        Xml(Path.Combine(xEin, "status.xml"), Obj("C" & xKenn, "20261204", "S_BARCODE", "4713", "S_INCOMING_INV_NO", "R-300"),
            Obj("D" & xKenn, "20261204", "S_BARCODE", "4714", "S_INCOMING_INV_NO", "R-400"))
        ' A file that is not XML is expected to be deleted. The broken XML file is expected to
        ' stay in Eingang, be logged and be written to the event log.
        File.WriteAllText(Path.Combine(xEin, "notiz.txt"), "keine Rechnung")
        File.WriteAllText(Path.Combine(xEin, "kaputt.xml"), "<export><obj guid=")

        Programmlauf.Starten(xExe, "BrasaRa.exe", Path.Combine(xEin, "rechnung.xml"))

        Dim xA = New ER_ELO().Read_ER_ELO("A" & xKenn)
        Assert.Equal("0", xA.ELOstatus)
        Assert.Equal(xLief.ADadnr, xA.ELOadnr)
        Assert.Equal(xLief.ADsube, xA.ELOsube)
        Assert.Equal("*ELO-Import", xA.ELOeruser)
        ' The input barcode "DE4711" is expected to be stored as "94711", while B's purely numeric
        ' "4712" is logged unchanged.
        Assert.Equal("94711", xA.ELObarcode)
        ' "1234,56" uses a decimal comma. The program runs with LANG de_AT, so this reads as
        ' 1234.56. The due date 20261230 reads as yyyyMMdd.
        Assert.Equal(1234.56D, xA.ELOnetto)
        Assert.Equal(#12/30/2026#, xA.ELOfällig)
        Assert.EndsWith("R-100 / 94711 importiert", xA.ELObemerkungen)
        ' B keeps none of A's values.
        Dim xB = New ER_ELO().Read_ER_ELO("B" & xKenn)
        ' 9xxxxx matches no ADRESSE, so B gets address 0 and its name comes from S_SUPPLIER_TITLE.
        ' The missing due date, net amount and responsible person must stay empty rather than
        ' carry A's values.
        Assert.Equal(0L, xB.ELOadnr)
        Assert.Equal("Neubau KG " & xKenn, xB.ELOsube)
        Assert.Equal(#12/3/2026#, xB.ELOdatum)
        Assert.True(xB.ELOfällig < #1/1/2000#)
        Assert.Equal(0D, xB.ELOnetto)
        Assert.Equal("", xB.ELObenutzer)
        Assert.Equal(1, CInt(Programmlauf.Wert("SELECT is_transferred_to_pelvetor FROM Lieferanten WHERE LiefNr = ?", xPC, "9" & xKenn)))
        Dim xC = New ER_ELO().Read_ER_ELO("C" & xKenn)
        Assert.Equal("0", xC.ELOstatus)
        Assert.Equal("R-300", xC.ELOrenr)
        Assert.Equal("*TEST", xC.ELOeruser)
        ' The old remark "alt" is kept on its own line ahead of the new entry.
        Assert.StartsWith("alt" & vbCrLf, xC.ELObemerkungen)
        Assert.EndsWith("R-300 / 4713 erneut importiert", xC.ELObemerkungen)
        Dim xD = New ER_ELO().Read_ER_ELO("D" & xKenn)
        Assert.Equal("1", xD.ELOstatus)
        Assert.Equal("ALT", xD.ELOrenr)
        ' D is refused because of its status, so the remark reports D's old number and barcode,
        ' not R-400 / 4714.
        Assert.EndsWith("ALT / 55 nicht importiert (Status)", xD.ELObemerkungen)

        Dim xLog = File.ReadAllText(Path.Combine(xExe, "Pelvetor-ELO-Import.log"))
        Assert.Contains(vbTab & "rechnung.xml - 94711 importiert", xLog)
        Assert.Contains(vbTab & "rechnung.xml - 4712 importiert", xLog)
        Assert.Contains("Lieferant über Nummer <9" & xKenn & "> importiert", xLog)
        Assert.Contains("status.xml - 4713 importiert (reaktiviert)", xLog)
        Assert.Contains("status.xml - 55 nicht importiert (Status)", xLog)
        Assert.Contains("Fehler beim Verarbeiten der Datei", xLog)
        Assert.True(File.Exists(Path.Combine(xEin, "Processed", "rechnung.xml")))
        Assert.True(File.Exists(Path.Combine(xEin, "Processed", "status.xml")))
        Assert.False(File.Exists(Path.Combine(xEin, "notiz.txt")))
        Assert.True(File.Exists(Path.Combine(xEin, "kaputt.xml")))
        ' Starten points MONO_EVENTLOG_TYPE at the eventlog folder, so each entry lands in a file
        ' there. At least one file must name the source and the broken file.
        Assert.Contains(Directory.GetFiles(Path.Combine(xExe, "eventlog"), "*.log", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f)),
                        Function(t) t.Contains("Source: ELO-Import") AndAlso t.Contains("kaputt.xml"))

        ' The same file again: A is a duplicate in status 0 and takes the new values, and the file
        ' goes beside the first one in Processed.
        File.Delete(Path.Combine(xEin, "kaputt.xml"))
        ' A again, now with net amount 1300, while A is in status 0 after the first run.
        Xml(Path.Combine(xEin, "rechnung.xml"), Obj("A" & xKenn, "20261201", "S_BARCODE", "DE4711", "S_INCOMING_INV_NO", "R-100", "S_INVOICE_NETTO_AMOUNT", "1300", "S_SUPPLIER_NO", "7" & xKenn))
        Programmlauf.Starten(xExe, "BrasaRa.exe", Path.Combine(xEin, "rechnung.xml"))
        xA = New ER_ELO().Read_ER_ELO("A" & xKenn)
        Assert.Equal(1300D, xA.ELOnetto)
        ' The first import line stays, followed by a new line and the duplicate entry.
        Assert.Contains("R-100 / 94711 importiert" & vbCrLf, xA.ELObemerkungen)
        Assert.EndsWith("R-100 / 94711 importiert (Duplikat)", xA.ELObemerkungen)
        Assert.Contains("rechnung.xml - 94711 importiert (Duplikat)", File.ReadAllText(Path.Combine(xExe, "Pelvetor-ELO-Import.log")))
        ' Processed already holds rechnung.xml from the first run, so the second copy is expected
        ' under a name with a "Duplikat_" suffix. Exactly one such file must exist.
        Assert.Single(Directory.GetFiles(Path.Combine(xEin, "Processed"), "rechnung.xml.Duplikat_*"))
        xPC.Close()
    End Sub

    <Fact>
    Public Sub Ordner_Processed_wird_angelegt()
        Dim xKenn = New Random().Next(10000, 99999).ToString()
        ' A fresh folder, so Processed does not exist yet. Only Eingang is created below.
        Dim xExe = Programmlauf.Ordner()
        File.WriteAllText(Path.Combine(xExe, "Pelvetor-ELO-Import.ini"), "<Pelvetor><Pelvetor-DB>localhost|" & Programmlauf.Datenbank & "</Pelvetor-DB></Pelvetor>")
        Dim xEin = Path.Combine(xExe, "Eingang")
        Directory.CreateDirectory(xEin)
        Xml(Path.Combine(xEin, "neu.xml"), Obj("E" & xKenn, "20261205", "S_BARCODE", "4715", "S_INCOMING_INV_NO", "R-500"))

        Programmlauf.Starten(xExe, "BrasaRa.exe", Path.Combine(xEin, "neu.xml"))

        ' Without a Processed folder the file stayed and was imported again on every run.
        Assert.Equal("R-500", New ER_ELO().Read_ER_ELO("E" & xKenn).ELOrenr)
        ' The program itself must create Processed and move the file into it.
        Assert.True(File.Exists(Path.Combine(xEin, "Processed", "neu.xml")))
        Assert.False(File.Exists(Path.Combine(xEin, "neu.xml")))
    End Sub
End Class
