''' <summary>
''' New shows the dialog modally, so the Erg fields are filled once it returns.
''' </summary>
Public Class Mvertrag_SEL_MVKvertragsnr_show
    Public ErgMVKprojektnr As Long
    Public ErgMVKvertragsnr As Long
    Public ErgXXXMieter As String
    Public ErgButton As String

    Sub New(ByVal nAnfang As Long, ByVal nSUBE As String)
        Dim MyF As New FormWindow
        Dim MyX As New Mvertrag_SEL_MVKvertragsnr
        MyX.Mvertrag_SEL_MVKvertragsnr_show(nAnfang, nSUBE)
        MyF.Controls.Add(MyX)

        GCON.syFunktionen.CalcWindowPos(MyF.Height, MyF.Width)
        ' Without Manual, ShowDialog ignores the Top and Left set below.
        MyF.StartPosition = FormStartPosition.Manual
        MyF.Top = GCON.syKonstanten.gMousePosY
        MyF.Left = GCON.syKonstanten.gMousePosX


        MyF.Text = "  Mietvertrag auswählen"
        MyF.ShowDialog()
        MyF.Dispose()

        ' Copied after ShowDialog returns, so these hold the user's final choice.
        ErgMVKprojektnr = MyX.ErgMVKprojektnr
        ErgMVKvertragsnr = MyX.ErgMVKvertragsnr
        ErgXXXMieter = MyX.ErgXXXMieter
        ErgButton = MyX.ErgButton
    End Sub
End Class
