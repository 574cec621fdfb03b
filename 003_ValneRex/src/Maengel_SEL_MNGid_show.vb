''' <summary>
''' Hosts a Maengel_SEL_MNGid control in a modal FormWindow placed at the stored mouse position,
''' then copies the control's ErgMNGid and ErgMNGbeschreibung into public fields, so callers read
''' them right after New returns.
''' </summary>
Public Class Maengel_SEL_MNGid_show
    Private xAnfang As Long
    Public ErgMNGid As Long
    Public ErgMNGbeschreibung As String
    Public Sub New(ByVal nAnfang As Long)
        xAnfang = nAnfang
        Dim xForm As FormWindow
        Dim xMNG As Maengel_SEL_MNGid

        '''''Form vorbereiten
        xForm = New FormWindow
        xMNG = New Maengel_SEL_MNGid
        xMNG.Maengel_SEL_MNGid_show(xAnfang, "")

        GCON.syFunktionen.CalcWindowPos()
        xForm.Controls.Add(xMNG)
        ' SendToBack puts cmdExit beneath the added control, and clearing TabStop keeps keyboard
        ' focus off it.
        xForm.cmdExit.SendToBack()
        xForm.cmdExit.TabStop = False
        xForm.Height = xMNG.Height
        xForm.Width = xMNG.Width
        ' Without Manual, Windows Forms ignores the Top and Left values set below.
        xForm.StartPosition = FormStartPosition.Manual
        xForm.Top = GCON.syKonstanten.gMousePosY
        xForm.Left = GCON.syKonstanten.gMousePosX
        xForm.Text = "  Mangel auswählen"
        'Formular öffnen
        xForm.ShowDialog()
        xForm.Dispose()
        ' ShowDialog blocks until the form closes, so these values reflect the user's final
        ' choice.
        ErgMNGid = xMNG.ErgMNGid
        ErgMNGbeschreibung = xMNG.ErgMNGbeschreibung
    End Sub
End Class
