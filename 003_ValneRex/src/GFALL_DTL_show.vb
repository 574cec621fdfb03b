''' <summary>
''' Edit a business case before it is filed: New shows the dialog modally. gCmdRC is "ok" when
''' the user confirmed and "exit" otherwise; the GFX fields hold the edited values.
''' </summary>
Public Class GFALL_DTL_show
    ''' <summary>
    ''' The outer class copies these from the control after the dialog closes, whatever button
    ''' closed it; on cancel they hold the control's starting values (empty texts, code "0", project
    ''' 0), so callers should check gCmdRC before using them.
    ''' </summary>
    Public GFXbezeichnung As String
    Public GFXbemerkung As String
    Public GFXdatum As Date
    Public GFXprojektnr As Long
    Public GFXkategorie As String
    Public GFXklasse As String
    Public GFXmangelid As Long
    Public GFXvertraulich As String
    Public GFXmaildelete As Boolean
    Public GFXforward As Boolean
    Public GFXreply As Boolean

    ''' <summary>nKlasse is the Outlook item class: 43 (mail) offers delete, forward and reply.</summary>
    Public Sub New(ByVal nKlasse As Long, ByVal nGFgfnummer As Long, ByVal nBezeichnung As String, ByVal nBemerkung As String,
                   ByVal nDatum As Date, ByVal nProjektnr As Long, ByVal nKategorie As String)
        Dim xForm As New FormWindow
        Dim xGF As New GFALL_DTL
        ' The control is filled before it is added to the form; its size is fixed in its
        ' constructor, so the form takes Height and Width from it afterwards.
        xGF.GFALL_DTL_show(nKlasse, nBezeichnung, nBemerkung, nDatum, nProjektnr, nKategorie)

        GCON.syFunktionen.CalcWindowPos()
        xForm.Controls.Add(xGF)
        xForm.cmdExit.SendToBack()
        xForm.cmdExit.TabStop = False
        xForm.Height = xGF.Height
        xForm.Width = xGF.Width
        xForm.StartPosition = FormStartPosition.Manual
        xForm.Top = GCON.syKonstanten.gMousePosY
        xForm.Left = GCON.syKonstanten.gMousePosX
        xForm.Text = "  Geschäftsfall " & nGFgfnummer
        ' ShowDialog blocks until OK, Abbrechen or Escape closes the form; only then are the
        ' results read.
        xForm.ShowDialog()
        xForm.Dispose()

        ' These fields are plain fields of the control, so they stay readable after the form is
        ' disposed.
        GFXbezeichnung = xGF.GFXbezeichnung
        GFXbemerkung = xGF.GFXbemerkung
        GFXdatum = xGF.GFXdatum
        GFXprojektnr = xGF.GFXprojektnr
        GFXkategorie = xGF.GFXkategorie
        GFXklasse = xGF.GFXklasse
        GFXmangelid = xGF.GFXmangelid
        GFXvertraulich = xGF.GFXvertraulich
        GFXmaildelete = xGF.GFXmaildelete
        GFXforward = xGF.GFXforward
        GFXreply = xGF.GFXreply
    End Sub
End Class

''' <summary>
''' The fields of a business case: title, remark, date, project, category, class, defect and
''' confidentiality, for mails also delete / forward / reply. The code lists come from
''' gDTcodepos (KATEGORIE, GFALLKLASSE, VERTRAULICH), the projects from PROJEKTListe.
''' </summary>
Public Class GFALL_DTL
    Inherits UserControl

    Public GFXbezeichnung As String = ""
    Public GFXbemerkung As String = ""
    Public GFXdatum As Date
    Public GFXprojektnr As Long
    ''' <summary>
    ''' These "0" defaults preselect the code lists: GFALL_DTL_show passes GFXklasse and
    ''' GFXvertraulich as starting values, so class and confidentiality always start at code "0".
    ''' </summary>
    Public GFXkategorie As String = "0"
    Public GFXklasse As String = "0"
    Public GFXmangelid As Long
    Public GFXvertraulich As String = "0"
    Public GFXmaildelete As Boolean
    Public GFXforward As Boolean
    Public GFXreply As Boolean

    Friend txtBezeichnung As New TextBox
    Friend txtBemerkung As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend dtpDatum As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "dd.MM.yyyy HH:mm"}
    Friend cboProjekt As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend cboKategorie As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend cboKlasse As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend cboVertraulich As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend lblMangel As New Label With {.AutoSize = False, .BorderStyle = BorderStyle.Fixed3D}
    Friend WithEvents cmdMangel As New Button With {.Text = "Mangel ..."}
    Friend chkLoeschen As New CheckBox With {.Text = "Mail löschen"}
    Friend chkWeiterleiten As New CheckBox With {.Text = "Weiterleiten"}
    Friend chkAntworten As New CheckBox With {.Text = "Antworten"}
    Friend WithEvents cmdOK As New Button With {.Text = "OK"}
    Friend WithEvents cmdAbbrechen As New Button With {.Text = "Abbrechen"}
    ' The key (project number or code index) of each combo box entry, in list order.
    Private mSchluessel As New Dictionary(Of ComboBox, List(Of String))
    ''' <summary>
    ''' True only for item class 43; it gates both the visibility of the three check boxes and the
    ''' flags returned by OK.
    ''' </summary>
    Private mMail As Boolean

    Public Sub New()
        Dim y As Integer = 8
        ' Each entry is label text, control and height; every row sits at x 100 and y grows by
        ' height + 8, e.g. 8, 38, 166, 196 … and ends at 346 after the Mangel row.
        For Each lFeld As Object() In New Object()() {
                New Object() {"Bezeichnung", txtBezeichnung, 22}, New Object() {"Bemerkung", txtBemerkung, 120},
                New Object() {"Datum", dtpDatum, 22}, New Object() {"Projekt", cboProjekt, 22},
                New Object() {"Kategorie", cboKategorie, 22}, New Object() {"Klasse", cboKlasse, 22},
                New Object() {"Vertraulich", cboVertraulich, 22}, New Object() {"Mangel", lblMangel, 22}}
            Controls.Add(New Label With {.Text = lFeld(0), .Location = New Point(8, y + 3), .Size = New Size(90, 18)})
            lFeld(1).Location = New Point(100, y)
            ' The defect label is narrower (100 + 330 = 430) so cmdMangel at x 440 fits beside it.
            lFeld(1).Size = New Size(If(lFeld(1) Is lblMangel, 330, 420), lFeld(2))
            Controls.Add(lFeld(1))
            y += lFeld(2) + 8
        Next
        ' y - 30 is the top of the last row (Mangel): its height 22 plus the gap 8, i.e. 316 for y
        ' = 346.
        cmdMangel.SetBounds(440, y - 30, 80, 24)
        chkLoeschen.SetBounds(100, y, 110, 22)
        chkWeiterleiten.SetBounds(220, y, 110, 22)
        chkAntworten.SetBounds(340, y, 110, 22)
        cmdOK.SetBounds(364, y + 32, 75, 26)
        cmdAbbrechen.SetBounds(445, y + 32, 75, 26)
        Controls.AddRange(New Control() {cmdMangel, chkLoeschen, chkWeiterleiten, chkAntworten, cmdOK, cmdAbbrechen})
        ' OK and Abbrechen start at y + 32 and are 26 high, leaving 8 pixels below them inside y +
        ' 66.
        Size = New Size(528, y + 66)
    End Sub

    Public Sub GFALL_DTL_show(ByVal nKlasse As Long, ByVal nBezeichnung As String, ByVal nBemerkung As String,
                              ByVal nDatum As Date, ByVal nProjektnr As Long, ByVal nKategorie As String)
        ' Preset so that every close other than OK (Abbrechen, Escape, the window's close box)
        ' reports "exit".
        GCON.syKonstanten.gCmdRC = "exit"
        ' The defect notice after filing is sent only for a defect picked in this dialog.
        GCON.syKonstanten.gMangelMailTo = ""
        GCON.syKonstanten.gMangelMailBody = ""
        txtBezeichnung.Text = nBezeichnung
        txtBemerkung.Text = nBemerkung
        ' Setting Value below MinDate would throw; an empty date (Date's default) keeps the
        ' picker's own value.
        If nDatum > dtpDatum.MinDate Then dtpDatum.Value = nDatum

        ' Key "0" is added first, so project 0 shows "(kein Projekt)" instead of a bare number
        ' appended by Waehlen.
        Eintrag(cboProjekt, "0", "(kein Projekt)")
        Dim lProjekte As New CALTEZO.PROJEKTListe
        lProjekte.Load_PROJEKT_Liste("", "", False)
        For i As Long = 1 To lProjekte.Count_PROJEKT
            Dim p As CALTEZO.PROJEKT = lProjekte.Get_PROJEKT(i)
            Eintrag(cboProjekt, CStr(p.PJprojektnr), p.PJkurzzeichen & "  " & p.PJname)
        Next
        ' A project number not in the loaded list is appended with its number as text, so the
        ' caller's project stays selected.
        Waehlen(cboProjekt, CStr(nProjektnr))
        Codes_laden(cboKategorie, "KATEGORIE", nKategorie)
        Codes_laden(cboKlasse, "GFALLKLASSE", GFXklasse)
        Codes_laden(cboVertraulich, "VERTRAULICH", GFXvertraulich)

        ' Delete, forward and reply exist only for mails.
        mMail = (nKlasse = 43)
        chkLoeschen.Visible = mMail
        chkWeiterleiten.Visible = mMail
        chkAntworten.Visible = mMail
    End Sub

    Private Sub Eintrag(ByVal cbo As ComboBox, ByVal nSchluessel As String, ByVal nText As String)
        ' Eintrag is the only place that adds combo items, which keeps key index i equal to item
        ' index i; adding items any other way would shift Wert's lookup.
        If Not mSchluessel.ContainsKey(cbo) Then mSchluessel(cbo) = New List(Of String)
        mSchluessel(cbo).Add(nSchluessel)
        cbo.Items.Add(nText)
    End Sub

    ''' <summary>Selects the entry with key nSchluessel, adding it when the list lacks it.</summary>
    Private Sub Waehlen(ByVal cbo As ComboBox, ByVal nSchluessel As String)
        ' Example: Waehlen(cboProjekt, "42") with no project 42 appends key "42" with text "42"
        ' and selects that last index.
        If Not mSchluessel.ContainsKey(cbo) OrElse Not mSchluessel(cbo).Contains(nSchluessel) Then Eintrag(cbo, nSchluessel, nSchluessel)
        cbo.SelectedIndex = mSchluessel(cbo).IndexOf(nSchluessel)
    End Sub

    Private Function Wert(ByVal cbo As ComboBox) As String
        ' Every combo box is given a selection through Waehlen in GFALL_DTL_show, and drop-down
        ' lists cannot be cleared by the user, so the index points into the key list.
        Return mSchluessel(cbo)(cbo.SelectedIndex)
    End Function

    Private Sub Codes_laden(ByVal cbo As ComboBox, ByVal nCodename As String, ByVal nWert As String)
        ' Without a CodeName column the list holds only the entry Waehlen adds for the starting
        ' value.
        If GCON.syKonstanten.gDTcodepos.Columns.Contains("CodeName") Then
            ' Rows come sorted by CodeSort, then CodeText; CodeIndex becomes the key and CodeText
            ' the shown text.
            For Each r As DataRow In GCON.syKonstanten.gDTcodepos.Select("CodeName = '" & nCodename & "'", "CodeSort, CodeText")
                Eintrag(cbo, CStr(r("CodeIndex")), CStr(r("CodeText")))
            Next
        End If
        Waehlen(cbo, nWert)
    End Sub

    Private Sub cmdMangel_Click(sender As Object, e As EventArgs) Handles cmdMangel.Click
        ' The defect pick list is opened for the project currently selected here, not the one
        ' passed in.
        Dim lMangel As New Maengel_SEL_MNGid_show(CLng(Wert(cboProjekt)))
        ' A result of 0 means nothing was taken; the earlier defect and notice target then stay as
        ' they were.
        If lMangel.ErgMNGid > 0 Then
            GFXmangelid = lMangel.ErgMNGid
            lblMangel.Text = lMangel.ErgMNGid & "  " & lMangel.ErgMNGbeschreibung
            ' The notice goes to the defect's responsible user (MNGzustaendig).
            Dim lZustaendig As CALTEZO.BENUTZER = New CALTEZO.BENUTZER().Read_BENUTZER(New CALTEZO.MAENGEL().Read_MAENGEL(lMangel.ErgMNGid).MNGzustaendig)
            ' A responsible user that cannot be read leaves the notice address empty.
            GCON.syKonstanten.gMangelMailTo = If(lZustaendig Is Nothing, "", lZustaendig.USRemail)
            GCON.syKonstanten.gMangelMailBody = lblMangel.Text
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        GFXbezeichnung = txtBezeichnung.Text
        GFXbemerkung = txtBemerkung.Text
        GFXdatum = dtpDatum.Value
        ' GFXmangelid is not set here; it is set when the defect is picked in cmdMangel_Click.
        GFXprojektnr = CLng(Wert(cboProjekt))
        GFXkategorie = Wert(cboKategorie)
        GFXklasse = Wert(cboKlasse)
        GFXvertraulich = Wert(cboVertraulich)
        ' For non-mail items the flags are False regardless of the hidden check boxes.
        GFXmaildelete = mMail And chkLoeschen.Checked
        GFXforward = mMail And chkWeiterleiten.Checked
        GFXreply = mMail And chkAntworten.Checked
        GCON.syKonstanten.gCmdRC = "ok"
        ParentForm.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        ' gCmdRC stays "exit" as preset in GFALL_DTL_show.
        ParentForm.Close()
    End Sub
End Class
