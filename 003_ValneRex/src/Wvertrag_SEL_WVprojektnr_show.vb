''' <summary>
''' Shows a Wvertrag_SEL_WVprojektnr box for a project as a modal FormWindow. The window is sized to
''' the box and placed at the stored mouse position. After the dialog closes, the box's three
''' results are copied into matching public fields.
''' </summary>
Public Class Wvertrag_SEL_WVprojektnr_show

    Public ErgWVprojektnr As Long
    Public ErgWVwvnr As Long
    Public ErgWVadnr As Long

    Sub New(ByVal nProjektnr As Long, ByVal nAnfang As String)
        Dim myForm As New FormWindow
        Dim box As New Wvertrag_SEL_WVprojektnr

        box.Wvertrag_SEL_WVprojektnr_show(nProjektnr, nAnfang)

        GCON.syFunktionen.CalcWindowPos()

        myForm.Controls.Add(box)
        ' Sending cmdExit to the back of the z-order puts the box added above over it. Taking it
        ' out of the tab order keeps it from receiving focus through Tab.
        myForm.cmdExit.SendToBack()
        myForm.cmdExit.TabStop = False
        myForm.Height = box.Height
        myForm.Width = box.Width
        myForm.StartPosition = FormStartPosition.Manual
        myForm.Top = GCON.syKonstanten.gMousePosY
        myForm.Left = GCON.syKonstanten.gMousePosX
        myForm.Text = "  Werkvertrag auswählen"
        ' ShowDialog blocks until the window closes, so the fields below receive whatever the box
        ' set during the dialog.
        myForm.ShowDialog()
        myForm.Dispose()

        ErgWVprojektnr = box.ErgWVprojektnr
        ErgWVwvnr = box.ErgWVwvnr
        ErgWVadnr = box.ErgWVadnr
    End Sub

End Class

Public Delegate Sub Wvertrag_SEL_WVprojektnr_EventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
