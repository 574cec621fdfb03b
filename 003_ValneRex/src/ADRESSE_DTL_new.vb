''' <summary>
''' Shows a new address (filled by the caller, ADadnr already given) for checking: OK saves it
''' with Insert_ADRESSE, Abbrechen saves nothing. New shows the dialog modally.
''' </summary>
Public Class ADRESSE_DTL_new
    Public Sub New(ByVal nADRESSE As CALTEZO.ADRESSE)
        Dim xForm As New FormWindow
        Dim xAD As New ADRESSE_DTL
        xAD.ADRESSE_DTL_show(nADRESSE)

        GCON.syFunktionen.CalcWindowPos()
        xForm.Controls.Add(xAD)
        xForm.cmdExit.SendToBack()
        xForm.cmdExit.TabStop = False
        xForm.Height = xAD.Height
        xForm.Width = xAD.Width
        xForm.StartPosition = FormStartPosition.Manual
        xForm.Top = GCON.syKonstanten.gMousePosY
        xForm.Left = GCON.syKonstanten.gMousePosX
        xForm.Text = "  Neue Adresse " & nADRESSE.ADadnr
        xForm.ShowDialog()
        xForm.Dispose()
    End Sub
End Class

''' <summary>
''' The main fields of an address, one text box each; OK writes them back and inserts the address.
''' </summary>
Public Class ADRESSE_DTL
    Inherits UserControl

    ' Field of ADRESSE and its label.
    Private Shared ReadOnly mFelder As String(,) = {
        {"ADsube", "Suchbegriff"}, {"ADznf1", "Name"}, {"ADvnf2", "Vorname"}, {"ADstrasse", "Straße"},
        {"ADland", "Land"}, {"ADplz", "PLZ"}, {"ADort", "Ort"}, {"ADtelf", "Telefon Firma"},
        {"ADtelp", "Telefon privat"}, {"ADmobil1", "Mobil"}, {"ADemail", "E-Mail"},
        {"ADinternet", "Internet"}, {"ADbemerkung", "Bemerkung"}}
    Friend txtFelder As New Dictionary(Of String, TextBox)
    Friend WithEvents cmdOK As New Button With {.Text = "OK"}
    Friend WithEvents cmdAbbrechen As New Button With {.Text = "Abbrechen"}
    Private mADRESSE As CALTEZO.ADRESSE

    Public Sub New()
        For i As Integer = 0 To mFelder.GetUpperBound(0)
            Controls.Add(New Label With {.Text = mFelder(i, 1), .Location = New Point(8, 11 + i * 28), .Size = New Size(100, 18)})
            txtFelder(mFelder(i, 0)) = New TextBox With {.Location = New Point(110, 8 + i * 28), .Width = 320}
            Controls.Add(txtFelder(mFelder(i, 0)))
        Next
        Dim y As Integer = 16 + (mFelder.GetUpperBound(0) + 1) * 28
        cmdOK.SetBounds(274, y, 75, 26)
        cmdAbbrechen.SetBounds(355, y, 75, 26)
        Controls.AddRange(New Control() {cmdOK, cmdAbbrechen})
        Size = New Size(440, y + 34)
    End Sub

    Public Sub ADRESSE_DTL_show(ByVal nADRESSE As CALTEZO.ADRESSE)
        mADRESSE = nADRESSE
        For Each lFeld As KeyValuePair(Of String, TextBox) In txtFelder
            lFeld.Value.Text = CStr(CallByName(mADRESSE, lFeld.Key, CallType.Get))
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        For Each lFeld As KeyValuePair(Of String, TextBox) In txtFelder
            CallByName(mADRESSE, lFeld.Key, CallType.Let, lFeld.Value.Text)
        Next
        ' Insert_ADRESSE reports its own errors; the dialog then stays open.
        If mADRESSE.Insert_ADRESSE(mADRESSE) Then ParentForm.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        ParentForm.Close()
    End Sub
End Class
