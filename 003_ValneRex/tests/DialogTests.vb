Imports ValneRex

''' <summary>
''' Each test opens a dialog the way its caller does, picks or edits a row and confirms, then
''' opens it again and cancels. Projects 9301 and 9302 and addresses 930101-930103 come from
''' Testhilfe.Verbinden.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so Verbinden runs before every test,
    ''' but mVerbunden makes the setup and the seed rows happen only once per run.
    ''' </summary>
    Public Sub New()
        Verbinden()
    End Sub

    <Fact>
    Public Sub Maengel_SEL_MNGid_show_liefert_den_gewaehlten_Mangel()
        ' The MNGloek of " " is not the deletion mark "*", so these rows count as live.
        SQL("INSERT INTO MAENGEL (MNGid, MNGprojektnr, MNGbeschreibung, MNGloek) VALUES (?, ?, ?, ?)", 930101, 9301, "Riss im Putz", " ")
        SQL("INSERT INTO MAENGEL (MNGid, MNGprojektnr, MNGbeschreibung, MNGloek) VALUES (?, ?, ?, ?)", 930102, 9301, "Fenster undicht", " ")
        ' This row belongs to project 9302, so the list for 9301 should show two rows, not three,
        ' which lZeilen checks.
        SQL("INSERT INTO MAENGEL (MNGid, MNGprojektnr, MNGbeschreibung, MNGloek) VALUES (?, ?, ?, ?)", 930103, 9302, "Anderes Projekt", " ")
        Dim lZeilen As Integer
        ' Register the action before the dialog opens, because the _show constructor below does
        ' not return until the modal dialog closes; the timer then runs the action from inside the
        ' dialog's message loop.
        Beim_Oeffnen(Of Maengel_SEL_MNGid)(Sub(u)
                                               lZeilen = u.lvListe.Items.Count
                                               Zeile_waehlen(u.lvListe, "930102")
                                               u.cmdOK.PerformClick()
                                           End Sub)
        Dim m As New Maengel_SEL_MNGid_show(9301)
        ' An empty Fehler means the action threw nothing, no other form was left open and the
        ' dialog closed within two ticks.
        Assert.Equal("", Fehler)
        Assert.Equal(2, lZeilen)
        Assert.Equal(930102L, m.ErgMNGid)
        Assert.Equal("Fenster undicht", m.ErgMNGbeschreibung)

        ' After a cancel the result fields keep their default, so ErgMNGid is 0.
        Beim_Oeffnen(Of Maengel_SEL_MNGid)(Sub(u) u.cmdAbbrechen.PerformClick())
        m = New Maengel_SEL_MNGid_show(9301)
        Assert.Equal(0L, m.ErgMNGid)
    End Sub

    <Fact>
    Public Sub Mvertrag_SEL_MVKvertragsnr_show_sucht_den_Mieter()
        ' The first contract's tenant is address 930101 ("Huber Anna") and the second's is 930103
        ' ("Maler Moser"), both seeded in Verbinden.
        SQL("INSERT INTO MVERTRAG (MVKvertragsnr, MVKprojektnr, MVKadnr, MVKtops, MVKloek) VALUES (?, ?, ?, ?, ?)", 930101, 9301, 930101, "Top 1", " ")
        SQL("INSERT INTO MVERTRAG (MVKvertragsnr, MVKprojektnr, MVKadnr, MVKtops, MVKloek) VALUES (?, ?, ?, ?, ?)", 930102, 9301, 930103, "Top 2", " ")
        Dim lZeilen As Integer
        Beim_Oeffnen(Of Mvertrag_SEL_MVKvertragsnr)(Sub(u)
                                                        lZeilen = u.lvListe.Items.Count
                                                        ' No row is picked before OK; the asserts below
                                                        ' expect the one listed contract.
                                                        u.cmdOK.PerformClick()
                                                    End Sub)
        ' The search text "Huber" leaves only one of the two contracts of project 9301 in the
        ' list, so lZeilen is 1.
        Dim m As New Mvertrag_SEL_MVKvertragsnr_show(9301, "Huber")
        Assert.Equal("", Fehler)
        Assert.Equal(1, lZeilen)
        Assert.Equal(9301L, m.ErgMVKprojektnr)
        Assert.Equal(930101L, m.ErgMVKvertragsnr)
        Assert.Equal("Huber Anna", m.ErgXXXMieter)
        Assert.Equal("ok", m.ErgButton)

        Beim_Oeffnen(Of Mvertrag_SEL_MVKvertragsnr)(Sub(u) u.cmdAbbrechen.PerformClick())
        ' With an empty search text and a cancel, ErgButton is "exit" and no contract number is
        ' returned.
        m = New Mvertrag_SEL_MVKvertragsnr_show(9301, "")
        Assert.Equal(0L, m.ErgMVKvertragsnr)
        Assert.Equal("exit", m.ErgButton)
    End Sub

    <Fact>
    Public Sub Wvertrag_SEL_WVprojektnr_show_liefert_Vertrag_und_Auftragnehmer()
        ' A WVloek of " " keeps both rows; Wvertrag_SEL_WVprojektnr_show skips only rows marked
        ' "*".
        SQL("INSERT INTO WVERTRAG (WVwvnr, WVprojektnr, WVadnr, WVvertragsnr, WVloek) VALUES (?, ?, ?, ?, ?)", 930101, 9301, 930102, "WV-1", " ")
        SQL("INSERT INTO WVERTRAG (WVwvnr, WVprojektnr, WVadnr, WVvertragsnr, WVloek) VALUES (?, ?, ?, ?, ?)", 930102, 9301, 930103, "WV-2", " ")
        Dim lZeilen As Integer
        Beim_Oeffnen(Of Wvertrag_SEL_WVprojektnr)(Sub(u)
                                                      lZeilen = u.lvListe.Items.Count
                                                      Zeile_waehlen(u.lvListe, "930102")
                                                      u.cmdOK.PerformClick()
                                                  End Sub)
        ' An empty nAnfang gives no search text, so both contracts are listed, ordered by WVwvnr.
        Dim w As New Wvertrag_SEL_WVprojektnr_show(9301, "")
        Assert.Equal("", Fehler)
        Assert.Equal(2, lZeilen)
        Assert.Equal(9301L, w.ErgWVprojektnr)
        Assert.Equal(930102L, w.ErgWVwvnr)
        ' Uebernehmen copies WVadnr from the picked row's object, so picking 930102 yields
        ' contractor 930103.
        Assert.Equal(930103L, w.ErgWVadnr)

        Beim_Oeffnen(Of Wvertrag_SEL_WVprojektnr)(Sub(u) u.cmdAbbrechen.PerformClick())
        w = New Wvertrag_SEL_WVprojektnr_show(9301, "")
        Assert.Equal(0L, w.ErgWVwvnr)
    End Sub

    <Fact>
    Public Sub Adresse_SEL_ADemail_show_findet_die_Adresse_der_Mail()
        Dim lZeilen As Integer
        Beim_Oeffnen(Of Adresse_SEL_ADemail)(Sub(u)
                                                 lZeilen = u.lvListe.Items.Count
                                                 u.cmdOK.PerformClick()
                                             End Sub)
        ' The mail address matches address 930101 from Verbinden, the only row listed.
        Dim a As New Adresse_SEL_ADemail_show("huber@valnerex.test", "Anna Huber")
        Assert.Equal("", Fehler)
        Assert.Equal(1, lZeilen)
        Assert.Equal(930101L, a.ErgADadnr)

        Beim_Oeffnen(Of Adresse_SEL_ADemail)(Sub(u) u.cmdAbbrechen.PerformClick())
        a = New Adresse_SEL_ADemail_show("huber@valnerex.test", "Anna Huber")
        Assert.Equal(0L, a.ErgADadnr)
    End Sub

    <Fact>
    Public Sub GFALL_DTL_show_liefert_die_Eingaben_und_gCmdRC()
        Dim lDatum As New Date(2026, 3, 2, 9, 30, 0)
        Beim_Oeffnen(Of GFALL_DTL)(Sub(u)
                                       u.txtBezeichnung.Text = "Neue Bezeichnung"
                                       u.chkWeiterleiten.Checked = True
                                       u.cmdOK.PerformClick()
                                   End Sub)
        ' The remaining arguments are passed straight through; the asserts below expect them back
        ' unchanged in the GFX fields.
        Dim g As New GFALL_DTL_show(43, "4711", "Betreff", "Text", lDatum, 9301, "0")
        Assert.Equal("", Fehler)
        ' OK sets gCmdRC to "ok"; the cancel run below expects "exit".
        Assert.Equal("ok", GCON.syKonstanten.gCmdRC)
        Assert.Equal("Neue Bezeichnung", g.GFXbezeichnung)
        Assert.Equal("Text", g.GFXbemerkung)
        Assert.Equal(lDatum, g.GFXdatum)
        Assert.Equal(9301L, g.GFXprojektnr)
        Assert.Equal("0", g.GFXkategorie)
        Assert.True(g.GFXforward)
        Assert.False(g.GFXreply)

        Beim_Oeffnen(Of GFALL_DTL)(Sub(u) u.cmdAbbrechen.PerformClick())
        g = New GFALL_DTL_show(26, 4711, "Betreff", "Text", lDatum, 9301, "0")
        Assert.Equal("exit", GCON.syKonstanten.gCmdRC)
    End Sub

    <Fact>
    Public Sub ADRESSE_DTL_new_speichert_nur_nach_OK()
        Beim_Oeffnen(Of ADRESSE_DTL)(Sub(u)
                                         ' txtFelder is indexed by column name; this sets ADort of
                                         ' the new address.
                                         u.txtFelder("ADort").Text = "Graz"
                                         u.cmdOK.PerformClick()
                                     End Sub)
        Dim lNeu As New ADRESSE_DTL_new(New CALTEZO.ADRESSE With {.ADadnr = 930150, .ADadtype = "P", .ADsube = "Neumann Eva", .ADznf1 = "Neumann"})
        Assert.Equal("", Fehler)
        ' The row exists with ADort "Graz" only if OK saved the edited fields.
        Assert.Equal(1L, Anzahl("SELECT COUNT(*) FROM ADRESSE WHERE ADadnr = ? AND ADort = ?", 930150, "Graz"))

        Beim_Oeffnen(Of ADRESSE_DTL)(Sub(u) u.cmdAbbrechen.PerformClick())
        lNeu = New ADRESSE_DTL_new(New CALTEZO.ADRESSE With {.ADadnr = 930151, .ADadtype = "P", .ADsube = "Abbruch"})
        ' A cancel must leave no row for 930151 in ADRESSE.
        Assert.Equal(0L, Anzahl("SELECT COUNT(*) FROM ADRESSE WHERE ADadnr = ?", 930151))
    End Sub

    <Fact>
    Public Sub eMailversand_liefert_Empfaenger_und_die_gespeicherte_Mail()
        Dim lStore As New CALTEZO.SYSTORE With {.STtitel = "Anfrage", .STfilename = "4711_1_GF_Anfrage.msg", .STfiletype = "msg"}
        ' The first pass sends and the second cancels.
        For Each lSenden As Boolean In {True, False}
            ' As the add-in opens it for a reply (Connect.Pelvetor_store).
            Dim frm As New FormWindow
            ' A fresh control for each pass, because eMailversand_show only adds to ForwardMail
            ' and lATT and never clears them.
            Dim FOR_REP As New eMailversand
            FOR_REP.eMailversand_show(Me, Nothing, False, True, 9301, New ArrayList From {930101L}, Nothing,
                                      New ArrayList From {lStore}, "Anfrage", "", 0, "0", "0", "0")
            ' The control is hosted in a FormWindow so that ParentForm.Close in its buttons closes
            ' this form; Beim_Oeffnen finds it through the form's child controls.
            frm.Controls.Add(FOR_REP)
            frm.Height = FOR_REP.Height
            frm.Width = FOR_REP.Width
            Beim_Oeffnen(Of eMailversand)(Sub(u) If lSenden Then u.cmdSenden.PerformClick() Else u.cmdAbbrechen.PerformClick())
            ' ShowDialog blocks until a button closes the form, so the action registered above
            ' must already be waiting.
            frm.ShowDialog()
            frm.Dispose()
            Assert.Equal("", Fehler)
            Assert.Equal(If(lSenden, "ok", "exit"), GCON.syKonstanten.gCmdRC)
            If lSenden Then
                Assert.Equal("huber@valnerex.test", FOR_REP.lTO)
                Assert.Equal("Anfrage", FOR_REP.lSubject)
                ' gFilePath was set to the temp path in Verbinden, and the only stored file has
                ' type "msg", so it becomes ForwardMail and lATT stays empty.
                Assert.Equal(IO.Path.GetTempPath() & "4711_1_GF_Anfrage.msg", FOR_REP.ForwardMail)
                Assert.Empty(FOR_REP.lATT)
                Assert.Equal(9301L, FOR_REP.lProjektnr)
            End If
        Next
    End Sub

    <Fact>
    Public Sub FolderBrowser_show_liefert_den_gewaehlten_Ordner()
        ' With T as Form, the first visible form matches directly, so the action receives the
        ' folder dialog itself.
        Beim_Oeffnen(Of Form)(Sub(f)
                                  Dim tv As TreeView = f.Controls.OfType(Of TreeView)().First()
                                  tv.SelectedNode = tv.Nodes(0)
                                  f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                              End Sub)
        Dim fb As New FolderBrowser_show
        Assert.Equal("", Fehler)
        ' The asserts expect the first tree node to stand for the desktop folder.
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), fb.ErgPath)

        Beim_Oeffnen(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
        fb = New FolderBrowser_show
        ' A cancel leaves ErgPath empty.
        Assert.Equal("", fb.ErgPath)
    End Sub
End Class
