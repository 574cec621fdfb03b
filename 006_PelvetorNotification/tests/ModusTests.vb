''' <summary>
''' One test per mode of Pelvetor_Notification: the rows a mode looks for are made, the program
''' runs as the scheduled task runs it, and the mails in the sink, the rows and the log are read.
''' </summary>
<Collection("Pelvetor")>
Public Class ModusTests
    ''' <summary>
    ''' The one Programmlauf of the "Pelvetor" collection is shared by every test here, so rows a
    ''' test inserts stay in the database for the tests that run after it.
    ''' </summary>
    Private ReadOnly D As Programmlauf

    Public Sub New(ByVal nDaten As Programmlauf)
        D = nDaten
    End Sub

    ''' <summary>
    ''' Reads the log the program writes into its run folder. File.ReadAllText throws when the run
    ''' wrote none, so tests that expect no log use File.Exists instead.
    ''' </summary>
    Private Shared Function Log(ByVal nOrdner As String) As String
        Return File.ReadAllText(Path.Combine(nOrdner, "Pelvetor_Notification.log"))
    End Function

    ''' <summary>
    ''' Inserts an incoming invoice on the fixture's contract, with the fixture's supplier and the
    ''' lot, group and trade codes of the fixture's Gewerk. nFreigabe1 and nFreigabe2 fill the two
    ''' approver fields and nGF the case number, and Insert_ER must report success.
    ''' </summary>
    Private Sub Rechnung(ByVal nNr As String, ByVal nFreigabe1 As String, ByVal nFreigabe2 As String, ByVal nStatus As String, ByVal nGF As Long, ByVal nZahlbetrag As Decimal, ByVal nBrutto4 As Decimal)
        Dim xER As New ER With {.ERwvnr = D.Werkvertrag.WVwvnr, .ERposnr = A_BO.GetNewRecordID("ER"), .ERprojektnr = D.Vorarlberg.PJprojektnr, .ERbaulos = "1", .ERgewgruppe = "2", .ERgewerknr = "07", .ERwkurs = 1, .ERwcode = "EUR", .ERadnr = D.Lieferant.ADadnr,
            .ERerechnungsnr = nNr, .ERdatum = #12/1/2026#, .ERfbUser = nFreigabe1, .ERfbUser2 = nFreigabe2, .ERfbStatus = nStatus, .ERgfnummer = nGF,
            .ERzahlbetrag = nZahlbetrag, .ERbrutto4 = nBrutto4}
        Assert.True(xER.Insert_ER(xER))
    End Sub

    <Fact>
    Public Sub ER_Rechnungen_zur_Freigabe()
        ' Each approver gets one mail listing their invoices. R-1 names huber in the second
        ' approver field and R-2 names gruber in the first, with status "1". R-4 equals R-1 except
        ' for case number 0 and must not appear.
        Rechnung("R-1", "", "huber", "0", 11, 1234.5D, 0)
        Rechnung("R-2", "gruber", "", "1", 12, 0, 99)
        ' R-3 names leitner, yet the count of two mails below means leitner is expected to get
        ' none.
        Rechnung("R-3", "", "leitner", "0", 13, 50, 0)
        Rechnung("R-4", "", "huber", "0", 0, 70, 0)
        Dim xOrdner As String = ""
        ' xOrdner is passed ByRef, so the run reports its fresh folder back, and the log check at
        ' the end reads it.
        Dim xMails = Programmlauf.Starten(xOrdner, "ER")

        Assert.Equal(2, xMails.Count)
        Dim xHuber = Assert.Single(An(xMails, "huber@localhost"))
        Assert.Equal("Bitte Rechnungen prüfen/freigeben", xHuber.Headers.Subject)
        Assert.Equal("pelvetor@localhost", xHuber.Headers.From.Address)
        Assert.Contains("<td>R-1</td>", Text(xHuber))
        ' 1234.5 shows as "1.234,50" because Starten runs the program with LANG de_AT.UTF-8.
        Assert.Contains("1.234,50", Text(xHuber))
        Assert.DoesNotContain("R-4", Text(xHuber))
        Assert.Contains("Guten Tag", Text(xHuber))
        Dim xGruber = Assert.Single(An(xMails, "gruber@localhost"))
        Assert.Contains("<td>R-2</td>", Text(xGruber))
        ' R-2 has a payment amount of 0, and its ERbrutto4 of 99 is expected in the mail as
        ' "99,00".
        Assert.Contains("99,00", Text(xGruber))
        ' A run of this mode is expected to write no log file at all.
        Assert.False(File.Exists(Path.Combine(xOrdner, "Pelvetor_Notification.log")))
    End Sub

    <Fact>
    Public Sub WV_faellige_Wiedervorlagen()
        ' Days count from today: -1 is overdue, 0 is due today, 1 is not yet due and -2 is already
        ' done. huber creates all four, one of them for leitner.
        For Each xWV In {New With {.Von = "huber", .Fuer = "huber", .Tag = -1, .Text = "Angebot nachfassen", .Erledigt = 0},
                         New With {.Von = "huber", .Fuer = "leitner", .Tag = 0, .Text = "Plan pruefen", .Erledigt = 0},
                         New With {.Von = "huber", .Fuer = "huber", .Tag = 1, .Text = "Morgen faellig", .Erledigt = 0},
                         New With {.Von = "huber", .Fuer = "huber", .Tag = -2, .Text = "Schon erledigt", .Erledigt = 1}}
            ' gWinUser is set to the creator before each insert. The delegated mail below is
            ' expected at huber, who is the current user while leitner's row is inserted.
            gWinUser = xWV.Von
            Dim xTMN As New WIEDERVORLAGE With {.TMNbenutzer = xWV.Fuer, .TMNid = A_BO.GetNewRecordID("TM"), .TMNdatum = Today.AddDays(xWV.Tag),
                .TMNsubject = xWV.Text, .TMNtext = xWV.Text, .TMNerledigt = xWV.Erledigt, .TMNprojektnr = D.Vorarlberg.PJprojektnr}
            Assert.True(xTMN.Insert_WIEDERVORLAGE(xTMN))
        Next
        ' Restores the fixture's user, so later tests in the shared collection run as "*TEST".
        gWinUser = "*TEST"
        Dim xOrdner As String = ""
        Dim xMails = Programmlauf.Starten(xOrdner, "WV")

        Dim xHuber = An(xMails, "huber@localhost")
        ' huber gets one mail for his own due items and one for the item he gave to leitner.
        Assert.Equal(2, xHuber.Count)
        Dim xEigene = xHuber.Single(Function(m) m.Headers.Subject = "Fällige Wiedervorlagen (eigene)")
        Assert.Contains("Angebot nachfassen", Text(xEigene))
        Assert.DoesNotContain("Morgen faellig", Text(xEigene))
        Assert.DoesNotContain("Schon erledigt", Text(xEigene))
        Dim xDelegiert = xHuber.Single(Function(m) m.Headers.Subject = "Fällige Wiedervorlagen (delegiert)")
        ' The delegated row shows USRname ("Leitner", proper-cased by the fixture), today's date
        ' as dd.MM.yyyy and the text, in adjacent table cells.
        Assert.Contains("<td>Leitner</td><td>" & Today.ToString("dd.MM.yyyy") & "</td><td>Plan pruefen</td>", Text(xDelegiert))
        Dim xLeitner = Assert.Single(An(xMails, "leitner@localhost"))
        Assert.Equal("Fällige Wiedervorlagen (eigene)", xLeitner.Headers.Subject)
        ' gruber created and holds no follow-up, so he gets nothing.
        Assert.Empty(An(xMails, "gruber@localhost"))
    End Sub

    <Fact>
    Public Sub KT_Kontoauszuege_ohne_Zuordnung()
        ' Ids start at 101 because xId is raised before each insert.
        Dim xId As Long = 100
        ' Three rows carry the Vorarlberg project's IBAN without its spaces, and the DE row
        ' carries that of no project. "Bereits zugeordnet" has a non-zero invoice number and
        ' "Nicht offen" has KTAoffen "N", and both are expected in no mail.
        For Each xZeile In {New With {.Iban = "AT123456789012345678", .Name = "Mieter Berger", .Nr = 0L, .Offen = ""},
                            New With {.Iban = "DE00999988887777666655", .Name = "Unbekannt AG", .Nr = 0L, .Offen = ""},
                            New With {.Iban = "AT123456789012345678", .Name = "Bereits zugeordnet", .Nr = 5L, .Offen = ""},
                            New With {.Iban = "AT123456789012345678", .Name = "Nicht offen", .Nr = 0L, .Offen = "N"}}
            xId += 1
            ' Plain SQL with "?" placeholders, which the values after the statement fill in order.
            Programmlauf.Ausfuehren("INSERT INTO KONTOAZ (KTAid, KTAdatum, KTAibanCrd, KTAibanDbt, KTAnameDbt, KTAvaluta, KTAbetrag, KTAtext, KTAarechnungsnr, KTAzahlungsnr, KTAmvertragsnr, KTAmvzposnr, KTAoffen) " &
                                    "VALUES (?, ?, ?, 'AT000000000000000001', ?, ?, 850.5, 'Miete Dezember', ?, 0, 0, 0, ?)", CStr(xId), #12/1/2026#, xZeile.Iban, xZeile.Name, #12/1/2026#, xZeile.Nr, xZeile.Offen)
        Next
        Dim xOrdner As String = ""
        Dim xMails = Programmlauf.Starten(xOrdner, "KT")

        Assert.Equal(2, xMails.Count)
        Dim xHuber = Assert.Single(An(xMails, "huber@localhost"))
        ' huber is PJsachb of both fixture projects, and he gets the rows that match a project
        ' IBAN.
        Assert.Equal("Bitte Kontoauszüge bearbeiten", xHuber.Headers.Subject)
        Assert.Contains("Mieter Berger", Text(xHuber))
        Assert.Contains("850,50", Text(xHuber))
        Assert.DoesNotContain("Bereits zugeordnet", Text(xHuber))
        Assert.DoesNotContain("Nicht offen", Text(xHuber))
        ' Rows whose IBAN belongs to no project go to buchhaltung@localhost, the Email of the ini
        ' that Starten writes.
        Dim xOhne = Assert.Single(An(xMails, "buchhaltung@localhost"))
        Assert.Equal("Bitte bearbeiten: Kontoauszugsdaten für IBAN ohne Projektzuordnung! ", xOhne.Headers.Subject)
        Assert.Contains("Unbekannt AG", Text(xOhne))
        Assert.DoesNotContain("Mieter Berger", Text(xOhne))
    End Sub

    ''' <summary>
    ''' Creates a buyer whose mail is the lower-cased name at localhost and whose salutation is
    ''' "Liebe Frau" plus the name. It then adds one sales contract for that buyer in nProjekt, with
    ''' the given handover and signing dates. The address is returned so callers can reach the
    ''' contract through KVKadnr.
    ''' </summary>
    Private Function Kaeufer(ByVal nName As String, ByVal nGeburtstag As Date, ByVal nProjekt As PROJEKT, ByVal nUebergabe As Date, ByVal nUnterschrift As Date) As ADRESSE
        Dim xAD As New ADRESSE With {.ADadnr = A_BO.GetNewRecordID("AD"), .ADanrede = "1", .ADznf1 = nName, .ADvnf2 = "Eva", .ADsube = nName & " Eva", .ADbriefa = "Liebe Frau " & nName,
            .ADemail = nName.ToLower & "@localhost", .ADgebdatum = nGeburtstag, .ADland = "A", .ADloek = ""}
        Assert.True(xAD.Insert_ADRESSE(xAD))
        Dim xNr = A_BO.GetNewRecordID("KV")
        Programmlauf.Ausfuehren("INSERT INTO KVERTRAG (KVKvertragsnr, KVKprojektnr, KVKadnr, KVKadnr2, KVKuebergabe, KVKunterschrift) VALUES (?, ?, ?, 0, ?, ?)",
                                xNr, nProjekt.PJprojektnr, xAD.ADadnr, nUebergabe, nUnterschrift)
        Return xAD
    End Function

    <Fact>
    Public Sub BD_Geburtstagsmails_eines_Bereichs()
        ' Only Berger is expected to get a mail. Moser differs by a set handover date, Wolf's
        ' birthday is tomorrow, and Hofer belongs to the Tirol project of area 010 while the run
        ' asks for area 001.
        Kaeufer("Berger", Today.AddYears(-40), D.Vorarlberg, #1/1/1900#, #1/1/2022#)
        Kaeufer("Moser", Today.AddYears(-50), D.Vorarlberg, #6/1/2026#, #1/1/2022#)
        Kaeufer("Wolf", Today.AddDays(1).AddYears(-30), D.Vorarlberg, #1/1/1900#, #1/1/2022#)
        Kaeufer("Hofer", Today.AddYears(-35), D.Tirol, #1/1/1900#, #1/1/2022#)
        Dim xOrdner As String = ""
        ' Without sender and copy address the mode does nothing.
        Assert.Empty(Programmlauf.Starten(xOrdner, "BD", "001"))
        ' The run that sends nothing also writes no log.
        Assert.False(File.Exists(Path.Combine(xOrdner, "Pelvetor_Notification.log")))
        Dim xMails = Programmlauf.Starten(xOrdner, "BD", "001", "marketing@localhost", "kopie@localhost")

        Dim xMail = Assert.Single(xMails)
        ' The copy address is in no To header but is among the recipients the sink recorded.
        Assert.Equal("berger@localhost", xMail.Headers.To.Single().Address)
        Assert.Equal("marketing@localhost", xMail.Headers.From.Address)
        Assert.Contains("kopie@localhost", Empfaenger(xMail))
        Assert.Equal("Alles Gute zum Geburtstag!", xMail.Headers.Subject)
        Assert.Contains("<p>Liebe Frau Berger</p>", Text(xMail))
        ' The single attachment has content id logo.png, which the HTML body can reference as an
        ' inline image.
        Assert.Equal("logo.png", xMail.Attachments.Single().ContentId)
        Assert.Contains("Geburtstagsmail gesendet : Berger Eva (berger@localhost)", Log(xOrdner))
    End Sub

    <Fact>
    Public Sub ZG_Abschlussglocke()
        ' A contract with two units in Tirol, one with a unit in Vorarlberg, one signed before 2023.
        Dim xNeu = Kaeufer("Neu", #3/3/1980#, D.Tirol, #1/1/1900#, Today.AddDays(-2))
        Dim xNeu2 = Kaeufer("Neuer", #3/3/1980#, D.Vorarlberg, #1/1/1900#, Today.AddDays(-1))
        Dim xAlt = Kaeufer("Alt", #3/3/1980#, D.Tirol, #1/1/1900#, #12/1/2022#)
        ' Neu's contract holds two Tirol units, Neuer's holds one Vorarlberg unit and Alt's holds
        ' one Tirol unit. Each unit number is unique within its project.
        For Each xTop In {New With {.AD = xNeu, .PJ = D.Tirol, .Nr = "1", .Art = "W"}, New With {.AD = xNeu, .PJ = D.Tirol, .Nr = "2", .Art = "G"},
                          New With {.AD = xNeu2, .PJ = D.Vorarlberg, .Nr = "1", .Art = "T"}, New With {.AD = xAlt, .PJ = D.Tirol, .Nr = "3", .Art = "W"}}
            ' Adds a TOPS row for each unit, then a KVERTRAG_TOP row linking it to the contract
            ' found through the buyer's address number.
            Programmlauf.Ausfuehren("INSERT INTO TOPS (TOPprojektnr, TOPeinheitennr, TOPbaulos, TOPeinheitenart) VALUES (?, ?, '1', ?)", xTop.PJ.PJprojektnr, xTop.Nr, xTop.Art)
            Programmlauf.Ausfuehren("INSERT INTO KVERTRAG_TOP (KVTvertragsnr, KVTprojektnr, KVTeinheitennr) SELECT KVKvertragsnr, KVKprojektnr, ? FROM KVERTRAG WHERE KVKadnr = ?", xTop.Nr, xTop.AD.ADadnr)
        Next
        Dim xOrdner As String = ""
        ' The one argument is the sender address expected in From.
        Dim xMails = Programmlauf.Starten(xOrdner, "ZG", "vertrieb@localhost")

        Dim xMail = Assert.Single(xMails)
        Assert.Equal("vertrieb@localhost", xMail.Headers.From.Address)
        Assert.Equal("alle@localhost", xMail.Headers.To.Single().Address)
        Assert.Equal("geschaeftsfuehrung@localhost", xMail.Headers.Cc.Single().Address)
        Assert.Contains("archiv@localhost", Empfaenger(xMail))
        Assert.Contains("Bei PELLEVIK Vorarlberg + PELLEVIK Tirol konnten ein neuer Kaufvertrag unterschrieben werden!", Text(xMail))
        Assert.Contains("Die PELLEVIK-Glocke hat geläutet", Log(xOrdner))
        ' The new contract gets today's date in KVKunterschriftnachricht, while the old one stays
        ' null. Wert returns DBNull for a null column.
        Assert.Equal(Today, CDate(Programmlauf.Wert("SELECT KVKunterschriftnachricht FROM KVERTRAG WHERE KVKadnr = ?", xNeu.ADadnr)))
        Assert.IsType(Of DBNull)(Programmlauf.Wert("SELECT KVKunterschriftnachricht FROM KVERTRAG WHERE KVKadnr = ?", xAlt.ADadnr))
        ' Rung once: the next run finds nothing.
        Assert.Empty(Programmlauf.Starten(xOrdner, "ZG", "vertrieb@localhost"))
    End Sub

    <Fact>
    Public Sub BG_ablaufende_Bankgarantien()
        ' Both guarantees belong to the fixture's contract. The position number is the days to
        ' expiry, so the stamp check below can select position 30.
        Dim xWV = D.Werkvertrag
        For Each xTage In {30, 200}
            Dim xBG As New WVERTRAG_BG With {.WVBwvnr = xWV.WVwvnr, .WVBposnr = xTage, .WVBgarantieart = "1", .WVBbetrag = 5000, .WVBdatausgestellt = #1/1/2026#,
                .WVBdatablauf = Today.AddDays(xTage), .WVBnummer = "BG-" & xTage}
            Assert.True(xBG.Insert_WVERTRAG_BG(xBG))
        Next
        Dim xOrdner As String = ""
        ' Only the guarantee due in 30 days is expected in the mail, and the one due in 200 days
        ' is not.
        Dim xMails = Programmlauf.Starten(xOrdner, "BG")

        Dim xMail = Assert.Single(xMails)
        Assert.Equal("Erinnerung: Ablauf Bankgarantien Lieferanten", xMail.Headers.Subject)
        ' The recipients are huber, the project's PJsachb, then gruber, its PJuserZF, in that
        ' order. The copy goes to the address in the memo of area 001.
        Assert.Equal({"huber@localhost", "gruber@localhost"}, xMail.Headers.To.Select(Function(a) a.Address).ToArray())
        Assert.Equal("bereich001@localhost", xMail.Headers.Cc.Single().Address)
        Assert.Contains(Today.AddDays(30).ToString("dd.MM.yyyy"), Text(xMail))
        Assert.DoesNotContain(Today.AddDays(200).ToString("dd.MM.yyyy"), Text(xMail))
        ' After the mail, the guarantee's WVBmaildat holds today, and a second run on the same day
        ' sends nothing.
        Assert.Equal(Today, CDate(Programmlauf.Wert("SELECT WVBmaildat FROM WVERTRAG_BG WHERE WVBwvnr = ? AND WVBposnr = 30", xWV.WVwvnr)))
        Assert.Empty(Programmlauf.Starten(xOrdner, "BG"))
    End Sub
End Class
