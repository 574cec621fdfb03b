''' <summary>
''' Pick the address of an e-mail: New shows the dialog modally, ErgADadnr is 0 when none was
''' taken.
''' </summary>
Public Class Adresse_SEL_ADemail_show
    Public ErgADadnr As Long

    Public Sub New(ByVal nEmail As String, ByVal nName As String)
        Dim xForm As New FormWindow
        Dim xAD As New Adresse_SEL_ADemail
        xAD.Adresse_SEL_ADemail_show(nEmail, nName)

        GCON.syFunktionen.CalcWindowPos()
        xForm.Controls.Add(xAD)
        xForm.cmdExit.SendToBack()
        xForm.cmdExit.TabStop = False
        xForm.Height = xAD.Height
        xForm.Width = xAD.Width
        xForm.StartPosition = FormStartPosition.Manual
        xForm.Top = GCON.syKonstanten.gMousePosY
        xForm.Left = GCON.syKonstanten.gMousePosX
        xForm.Text = "  Adresse auswählen: " & nName & " <" & nEmail & ">"
        xForm.ShowDialog()
        xForm.Dispose()
        ErgADadnr = xAD.ErgADadnr
    End Sub
End Class

''' <summary>
''' Pick list of the addresses; the search starts with the e-mail address, or with the name
''' when no address holds that e-mail.
''' </summary>
Public Class Adresse_SEL_ADemail
    Inherits SEL_Liste

    Public ErgADadnr As Long

    Public Sub Adresse_SEL_ADemail_show(ByVal nEmail As String, ByVal nName As String)
        Dim lListe As New CALTEZO.ADRESSEListe
        lListe.Load_ADRESSE_Liste("", "WHERE ADRESSE.ADadnr > 0 ORDER BY ADRESSE.ADsube")

        Spalten("Nr|60", "Suchbegriff|200", "Ort|130", "E-Mail|220")
        For i As Long = 1 To lListe.Count_ADRESSE
            Dim a As CALTEZO.ADRESSE = lListe.Get_ADRESSE(i)
            If a.ADloek <> "*" Then Zeile(a, a.ADadnr, a.ADsube, a.ADort, a.ADemail)
        Next
        txtSuche.Text = nEmail
        If lvListe.Items.Count = 0 Then txtSuche.Text = nName
        Liste_anzeigen()
    End Sub

    Protected Overrides Sub Uebernehmen(ByVal nObjekt As Object)
        ErgADadnr = nObjekt.ADadnr
    End Sub
End Class
