''' <summary>
''' Shows a Mvertrag_SEL_MVKvertragsnr control in a modal FormWindow, then copies its four results
''' into public fields that the caller reads after construction.
''' </summary>
Public Class Mvertrag_SEL_MVKvertragsnr_show
    Public ErgMVKprojektnr As Long
    Public ErgMVKvertragsnr As Long
    Public ErgXXXMieter As String
    Public ErgButton As String

    Sub New(ByVal nAnfang As Long, ByVal nSUBE As String)
        Dim xForm As New FormWindow
        Dim xMV As New Mvertrag_SEL_MVKvertragsnr
        xMV.Mvertrag_SEL_MVKvertragsnr_show(nAnfang, nSUBE)
        xForm.Controls.Add(xMV)

        GCON.syFunktionen.CalcWindowPos(xForm.Height, xForm.Width)
        ' Manual is needed so the Top and Left values below take effect when the dialog opens.
        xForm.StartPosition = FormStartPosition.Manual
        xForm.Top = GCON.syKonstanten.gMousePosY
        xForm.Left = GCON.syKonstanten.gMousePosX


        xForm.Text = "  Mietvertrag auswählen"
        xForm.ShowDialog()
        xForm.Dispose()

        ' ShowDialog blocks until the form closes, so these fields hold whatever xMV set during
        ' the dialog.
        ErgMVKprojektnr = xMV.ErgMVKprojektnr
        ErgMVKvertragsnr = xMV.ErgMVKvertragsnr
        ErgXXXMieter = xMV.ErgXXXMieter
        ErgButton = xMV.ErgButton
    End Sub
End Class
