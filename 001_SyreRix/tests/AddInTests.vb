Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' One test per job of the add-in, each through Connect as
''' Outlook calls it: start, user actions on the Outlook stand-in, folder events, shutdown.
''' </summary>
Public Class AddInTests
    Implements IDisposable

    Public Sub New()
        Einrichten()
        Starten()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Beenden()
    End Sub

    <Fact>
    Public Sub Start_und_Ende_verbinden_und_trennen()
        Assert.Equal("Pelvetor", Knopf.Caption)
        Assert.True(Knopf.Visible)
        Dim lSperre = Programm & "OutlookAddIn_" & Environment.MachineName & ".MailIn"
        IO.File.WriteAllText(lSperre, "")
        Beenden()
        Assert.Null(App.ActiveExplorer.CommandBars("Standard").FindControl(Tag:="891"))
        Assert.False(IO.File.Exists(lSperre))
        Assert.Null(GCON.syKonstanten.gCnn)
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub Start_ohne_aktives_Fenster_haengt_nur_die_Ordner_an()
        Starten(nOhneFenster:=True)
        Assert.Null(App.Explorers(1).CommandBars("Standard").FindControl(Tag:="891"))
        Assert.Empty(Unerwartet)
        Dim lAufgabe = Aufgabe(940203)
        lAufgabe.Complete = True
        lAufgabe.Save()
        App.Ereignisse_ausliefern()
        Assert.Equal("*", Zeilen("SELECT * FROM WIEDERVORLAGE WHERE TMNid = ?", 940203).Single()("TMNsynch"))
    End Sub

    ''' <summary>The case filed for a subject (the newest), or Nothing.</summary>
    Private Function Fall(ByVal nBetreff As String) As Dictionary(Of String, Object)
        Return Zeilen("SELECT * FROM GFALL WHERE GFbezeichnung = ? ORDER BY GFgfnummer DESC", nBetreff).FirstOrDefault
    End Function

    <Fact>
    Public Sub Knopf_legt_empfangene_Mail_als_Geschaeftsfall_ab()
        Dim lMail = Mail("Anfrage " & Now.Ticks, "karla@kunde.test", "office@firma.test")
        lMail.ReceivedByName = "Test"
        lMail.ReceivedTime = Now
        lMail.Move(Ordner(Outlook.OlDefaultFolders.olFolderInbox))
        Bedienen(Drücken("OK"), Drücken("OK"))
        Ablegen(lMail)

        Dim lFall = Fall(lMail.Subject)
        Assert.NotNull(lFall)
        Assert.Equal(-2L, CLng(lFall("GFgfvorlagenr")))
        Dim lVerteiler = Zeilen("SELECT * FROM GFALL_VTL WHERE GFVgfnummer = ? ORDER BY GFVkopie DESC", lFall("GFgfnummer"))
        Assert.Equal({"940001|0|Kundin Karla", "940002|-1|Hausverwaltung Karl"}, lVerteiler.Select(Function(v) v("GFVadnr") & "|" & v("GFVkopie") & "|" & v("GFVsort")).ToArray)
        Dim lAkt = Zeilen("SELECT * FROM GFALL_AKT WHERE GFAgfnummer = ?", lFall("GFgfnummer")).Single
        Assert.Equal("E", lAkt("GFAart"))
        Dim lStore = Zeilen("SELECT * FROM SYSTORE WHERE STstoreid = ?", lAkt("GFAstoreid")).Single
        Using lMsg As New MsgReader.Outlook.Storage.Message(Ablage & CStr(lStore("STfilename")))
            Assert.Equal(lMail.Subject, lMsg.Subject)
        End Using
        Assert.NotEqual(ConnectionState.Open, GCON.syKonstanten.gCnn.State)
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub Fehler_beim_Ablegen_gibt_Sperre_und_Verbindung_frei()
        ' A draft without recipients counts as sent: reading its recipient 1 throws.
        Dim lEntwurf = Mail("Entwurf " & Now.Ticks, "office@firma.test", "")
        lEntwurf.Save()
        Bedienen(Drücken("OK"))
        Ablegen(lEntwurf)

        Assert.False(IO.File.Exists(Programm & "OutlookAddIn_" & Environment.MachineName & ".MailIn"))
        Assert.NotEqual(ConnectionState.Open, GCON.syKonstanten.gCnn.State)
        Assert.StartsWith("Error: MailIn ...: ", Fenster.Single)
    End Sub

    ''' <summary>An appointment saved in the calendar; one created with a tag "switch|adnr|0" is filed by
    ''' CalItems_ItemAdd (its dialog answered OK) and re-tagged "switch|case".</summary>
    Private Function Termin(ByVal nBetreff As String, Optional ByVal nTag As String = "") As Outlook.AppointmentItem
        Dim lTermin As Outlook.AppointmentItem = App.CreateItem(Outlook.OlItemType.olAppointmentItem)
        lTermin.Subject = nBetreff
        lTermin.Body = "Ort: Baustelle"
        lTermin.Start = Today.AddDays(3).AddHours(9)
        lTermin.BillingInformation = nTag
        If nTag <> "" Then Bedienen(Drücken("OK"))
        lTermin.Save()
        App.Ereignisse_ausliefern()
        Return lTermin
    End Function

    <Fact>
    Public Sub Knopf_legt_Termin_einmal_ab()
        Dim lTermin = Termin("HS Begehung Keller " & Now.Ticks)
        Dim lTitel = "HS Kellerbegehung Nord " & Now.Ticks
        Bedienen(Drücken("OK"),
                 Sub(f)
                     Alle(f).OfType(Of TextBox).First.Text = lTitel
                     Drücken("OK")(f)
                 End Sub)
        Ablegen(lTermin)

        ' The case keeps the title typed in the dialog: the tag "*94|case" stays out of CalItems_ItemChg.
        Dim lFall = Fall(lTitel)
        Assert.Equal(-4L, CLng(lFall("GFgfvorlagenr")))
        Assert.Equal(lTermin.Start, CDate(lFall("GFdatum")))
        Assert.Equal("*94|" & lFall("GFgfnummer"), lTermin.BillingInformation)
        Assert.Single(Zeilen("SELECT * FROM GFALL_AKT WHERE GFAgfnummer = ?", lFall("GFgfnummer")))
        ' Filed once: a second press only says so.
        Bedienen(Drücken("OK"))
        Ablegen(lTermin)
        Assert.Single(Zeilen("SELECT * FROM GFALL WHERE GFbezeichnung = ?", lTitel))
        Assert.Equal("Termin ablegen: Termin wurde bereits mit Pelvetor verknüpft", Fenster.Last)
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub Knopf_legt_Kontakt_als_Adresse_an()
        Dim lName = "Muster" & Now.Ticks Mod 1000000
        Dim lKontakt As Outlook.ContactItem = App.CreateItem(Outlook.OlItemType.olContactItem)
        lKontakt.Title = "Herrn"
        lKontakt.FirstName = "Max"
        lKontakt.LastName = lName
        lKontakt.Email1Address = "max@muster.test"
        lKontakt.Email2Address = "max.privat@muster.test"
        lKontakt.HomeAddressStreet = "Hauptstraße 1"
        lKontakt.HomeAddressPostalCode = "A-5020"
        lKontakt.HomeAddressCity = "Salzburg"
        lKontakt.HomeTelephoneNumber = "(0662) 12/34"
        lKontakt.Save()
        Bedienen(Drücken("OK"))
        Ablegen(lKontakt)

        Dim lAdresse = Zeilen("SELECT * FROM ADRESSE WHERE ADznf1 = ?", lName).Single
        Assert.Equal({"1", "5020", "A", "Salzburg", "0662 1234", "max@muster.test", lName & " Max"},
                     {lAdresse("ADanrede"), lAdresse("ADplz"), lAdresse("ADland"), lAdresse("ADort"), lAdresse("ADtelp"), lAdresse("ADemail"), lAdresse("ADsube")})
        Assert.Equal("max.privat@muster.test", Zeilen("SELECT * FROM AD_CI WHERE ACIadnr = ? AND ACIart = ?", lAdresse("ADadnr"), "003").Single()("ACIkontakt"))
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub Weiterleiten_bereitet_Pelvetor_Mail_vor()
        Dim lMail = Mail("Rechnung " & Now.Ticks, "karla@kunde.test", "office@firma.test")
        lMail.ReceivedByName = "Test"
        lMail.Move(Ordner(Outlook.OlDefaultFolders.olFolderInbox))
        Bedienen(Drücken("OK"), Drücken("OK", "Weiterleiten"),
                 Sub(f)
                     Alle(f).OfType(Of TextBox).First(Function(t) t.Multiline).Text = "Bitte prüfen"
                     Drücken("Senden")(f)
                 End Sub)
        Ablegen(lMail)

        Dim lFall = Fall(lMail.Subject)
        Dim lNeu As Outlook.MailItem = Ordner(Outlook.OlDefaultFolders.olFolderDrafts).Items.Cast(Of Outlook.MailItem).Single
        Assert.Equal("WG: " & lMail.Subject, lNeu.Subject)
        Assert.Contains("Bitte prüfen", lNeu.HTMLBody)
        Assert.Contains("Text zu " & lMail.Subject, lNeu.HTMLBody)
        Assert.Equal(7, lNeu.BillingInformation.Split("|"c).Length)
        Assert.StartsWith("94|0|", lNeu.BillingInformation)
        Assert.True(CLng(lNeu.Mileage) > CLng(lFall("GFgfnummer")))
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub Mangelmeldung_nach_dem_Ablegen()
        SQL("Pelvetor", "DELETE FROM BENUTZER WHERE USRbenutzer = ?", "maengel")
        SQL("Pelvetor", "INSERT INTO BENUTZER (USRbenutzer, USRemail) VALUES (?, ?)", "maengel", "mangel@firma.test")
        SQL("Pelvetor", "DELETE FROM MAENGEL WHERE MNGid = ?", 940301)
        SQL("Pelvetor", "INSERT INTO MAENGEL (MNGid, MNGprojektnr, MNGbeschreibung, MNGzustaendig, MNGloek) VALUES (?, ?, ?, ?, ?)",
            940301, 0, "Riss im Putz", "maengel", " ")
        Dim lMail = Mail("Mangel " & Now.Ticks, "karla@kunde.test", "office@firma.test")
        lMail.ReceivedByName = "Test"
        lMail.Move(Ordner(Outlook.OlDefaultFolders.olFolderInbox))
        Bedienen(Drücken("OK"),
                 Sub(f)
                     Drücken("Mangel ...")(f)
                     Drücken("OK")(f)
                 End Sub,
                 Sub(f)
                     Alle(f).OfType(Of TextBox).Single.Text = "940301"
                     Drücken("OK")(f)
                 End Sub)
        Ablegen(lMail)
        ' A filing without a picked defect sends no notice.
        Bedienen(Drücken("OK"), Drücken("OK"))
        Ablegen(Termin("ohne Mangel " & Now.Ticks))

        Dim lNeu As Outlook.MailItem = Ordner(Outlook.OlDefaultFolders.olFolderDrafts).Items.Cast(Of Outlook.MailItem).Single
        Assert.Equal({"Pelvetor: Neuer Mangel zugewiesen ...", "mangel@firma.test", "*Pelvetor*", "940301  Riss im Putz"}, {lNeu.Subject, lNeu.To, lNeu.BillingInformation, lNeu.HTMLBody})
        Assert.Empty(Unerwartet)
    End Sub

    ''' <summary>A mail prepared by Pelvetor (tag and case number) is sent.</summary>
    Private Function Gesendet(ByVal nBetreff As String, ByVal nFall As Long) As Outlook.MailItem
        SQL("Pelvetor", "DELETE FROM GFALL WHERE GFgfnummer = ?", nFall)
        SQL("Pelvetor", "DELETE FROM GFALL_VTL WHERE GFVgfnummer = ?", nFall)
        SQL("Pelvetor", "DELETE FROM GFALL_AKT WHERE GFAgfnummer = ?", nFall)
        Dim lMail = Mail(nBetreff, "office@firma.test", "karla@kunde.test; bernd@berater.test")
        lMail.BillingInformation = "94|0|0|0|N"
        lMail.Mileage = CStr(nFall)
        lMail.Send()
        Warten(Function() lMail.Subject.EndsWith(ChrW(&HA0)))
        Return lMail
    End Function

    <Fact>
    Public Sub gesendete_Pelvetor_Mail_wird_abgelegt()
        Dim lMail = Gesendet("Angebot " & Now.Ticks, 940101)

        Dim lFall = Zeilen("SELECT * FROM GFALL WHERE GFgfnummer = ?", 940101).Single
        Assert.Equal(-3L, CLng(lFall("GFgfvorlagenr")))
        Assert.Equal("D", Zeilen("SELECT * FROM GFALL_AKT WHERE GFAgfnummer = ?", 940101).Single()("GFAart"))
        Assert.Equal({940001L, 940002L, 940003L}, Zeilen("SELECT * FROM GFALL_VTL WHERE GFVgfnummer = ? ORDER BY GFVadnr", 940101).Select(Function(v) CLng(v("GFVadnr"))).ToArray)
        Assert.Matches("^94\|0\|0\|0\|N\|done \d", lMail.BillingInformation)
        Assert.Same(Ordner(Outlook.OlDefaultFolders.olFolderSentMail), lMail.Parent)
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub andere_gesendete_Mail_nach_Rueckfrage_abgelegt()
        Dim lMail = Mail("Frage " & Now.Ticks, "office@firma.test", "bernd@berater.test")
        Bedienen(Drücken("Yes"), Drücken("OK"))
        lMail.Send()
        Warten(Function() lMail.Subject.EndsWith(ChrW(&HA0)))

        Dim lFall = Fall(lMail.Subject.TrimEnd(ChrW(&HA0)))
        Assert.Equal(CStr(lFall("GFgfnummer")), lMail.Mileage)
        Assert.Equal("E", Zeilen("SELECT * FROM GFALL_AKT WHERE GFAgfnummer = ?", lFall("GFgfnummer")).Single()("GFAart"))
        Assert.Equal(940003L, CLng(Zeilen("SELECT * FROM GFALL_VTL WHERE GFVgfnummer = ?", lFall("GFgfnummer")).Single()("GFVadnr")))
        Assert.Matches("^94\|0\|0\|0\|.*\|done \d", lMail.BillingInformation)
        Assert.StartsWith("Email in Pelvetor ablegen?: ", Fenster.First)
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub abgelegte_Mail_wird_markiert_und_geloescht()
        GCON.syKonstanten.gDeleteMailOut = True
        Try
            Dim lMail = Gesendet("Auftrag " & Now.Ticks, 940102)
            Warten(Function() lMail.Parent IsNot Ordner(Outlook.OlDefaultFolders.olFolderSentMail))
            Assert.Same(Ordner(Outlook.OlDefaultFolders.olFolderDeletedItems), lMail.Parent)
            Assert.EndsWith(ChrW(&HA0), lMail.Subject)
            Assert.Contains("|done ", lMail.BillingInformation)
        Finally
            GCON.syKonstanten.gDeleteMailOut = False
        End Try
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub neuer_Pelvetor_Termin_wird_Geschaeftsfall()
        Dim lTermin As Outlook.AppointmentItem = App.CreateItem(Outlook.OlItemType.olAppointmentItem)
        lTermin.Subject = "Übergabe " & Now.Ticks
        lTermin.Start = Today.AddDays(5).AddHours(14)
        lTermin.BillingInformation = "94|940003|0"
        Bedienen(Drücken("OK"))
        lTermin.Save()
        App.Ereignisse_ausliefern()

        Dim lFall = Fall(lTermin.Subject)
        Assert.Equal(-4L, CLng(lFall("GFgfvorlagenr")))
        Assert.Equal("94|" & lFall("GFgfnummer"), lTermin.BillingInformation)
        Assert.Equal(940003L, CLng(Zeilen("SELECT * FROM GFALL_VTL WHERE GFVgfnummer = ?", lFall("GFgfnummer")).Single()("GFVadnr")))
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub geaenderter_Termin_aendert_den_Geschaeftsfall()
        Dim lTermin = Termin("Termin " & Now.Ticks, "94|940003|0")
        Dim lNummer = Fall(lTermin.Subject)("GFgfnummer")

        lTermin.Subject = "verschoben " & Now.Ticks
        lTermin.Start = lTermin.Start.AddDays(1)
        lTermin.Save()
        App.Ereignisse_ausliefern()

        Dim lFall = Zeilen("SELECT * FROM GFALL WHERE GFgfnummer = ?", lNummer).Single
        Assert.Equal(lTermin.Subject, lFall("GFbezeichnung"))
        Assert.Equal(lTermin.Start, CDate(lFall("GFdatum")))
        Assert.Empty(Unerwartet)
    End Sub

    ''' <summary>A follow-up of user "syrerix" and a task linked to it.</summary>
    Private Function Aufgabe(ByVal nId As Long) As Outlook.TaskItem
        SQL("Pelvetor", "DELETE FROM WIEDERVORLAGE WHERE TMNid = ?", nId)
        SQL("Pelvetor", "INSERT INTO WIEDERVORLAGE (TMNbenutzer, TMNid, TMNgfnummer, TMNdatum, TMNsubject, TMNtext, TMNsynch, TMNerledigt) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
            "syrerix", nId, 0, Today, "Nachfassen", "", " ", 0)
        Dim lAufgabe As Outlook.TaskItem = App.CreateItem(Outlook.OlItemType.olTaskItem)
        lAufgabe.Subject = "Nachfassen"
        lAufgabe.BillingInformation = "94|" & nId
        lAufgabe.Save()
        App.Ereignisse_ausliefern()
        Return lAufgabe
    End Function

    <Fact>
    Public Sub geaenderte_Aufgabe_aendert_die_Wiedervorlage()
        Dim lAufgabe = Aufgabe(940201)
        lAufgabe.Subject = "Nachfassen erledigt"
        lAufgabe.Body = "angerufen"
        lAufgabe.StartDate = Today.AddDays(2)
        lAufgabe.Complete = True
        lAufgabe.Save()
        App.Ereignisse_ausliefern()

        Dim lWV = Zeilen("SELECT * FROM WIEDERVORLAGE WHERE TMNid = ?", 940201).Single
        Assert.Equal({"*", "Nachfassen erledigt", "angerufen", lAufgabe.EntryID}, {lWV("TMNsynch"), lWV("TMNsubject"), lWV("TMNtext"), lWV("TMNentryid")})
        Assert.Equal(Today.AddDays(2), CDate(lWV("TMNdatum")))
        Assert.NotEqual(0, CInt(lWV("TMNerledigt")))
        Assert.Empty(Unerwartet)
    End Sub

    <Fact>
    Public Sub geloeschter_Termin_und_Aufgabe_loeschen_Fall_und_Wiedervorlage()
        Dim lTermin = Termin("Termin " & Now.Ticks, "94|940003|0")
        Dim lNummer = Fall(lTermin.Subject)("GFgfnummer")
        Dim lAbgelegt = Termin("abgelegt " & Now.Ticks)
        Bedienen(Drücken("OK"), Drücken("OK"))
        Ablegen(lAbgelegt)
        Dim lAbgelegtNummer = Fall(lAbgelegt.Subject)("GFgfnummer")
        Dim lAufgabe = Aufgabe(940202)

        lTermin.Delete()
        lAbgelegt.Delete()
        lAufgabe.Delete()
        App.Ereignisse_ausliefern()

        Assert.Empty(Zeilen("SELECT * FROM GFALL WHERE GFgfnummer = ?", lNummer))
        Assert.Empty(Zeilen("SELECT * FROM GFALL_VTL WHERE GFVgfnummer = ?", lNummer))
        Assert.Empty(Zeilen("SELECT * FROM WIEDERVORLAGE WHERE TMNid = ?", 940202))
        ' A case filed with the button (tag "*94|case") stays.
        Assert.Single(Zeilen("SELECT * FROM GFALL WHERE GFgfnummer = ?", lAbgelegtNummer))
        Assert.Empty(Unerwartet)
    End Sub
End Class
