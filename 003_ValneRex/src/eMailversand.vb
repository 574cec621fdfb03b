''' <summary>
''' Prepares a forward or reply of a filed mail: recipients, subject, text. Senden sets gCmdRC
''' to "ok" and the l* fields; the caller then creates the mail. The stored .msg of the case
''' (first SYSTORE of type msg) becomes ForwardMail, the other stored files become lATT.
''' Project, category, class, defect and confidentiality are handed on unchanged.
''' </summary>
Public Class eMailversand
    Inherits UserControl

    Public lProjektnr As Long
    Public lKategorie As String = ""
    Public lTO As String = ""
    Public lCC As String = ""
    Public lBCC As String = ""
    Public lSubject As String = ""
    Public lBody As String = ""
    Public lATT As New ArrayList
    Public lMangelId As Long
    Public ForwardMail As String = ""
    Public lVertraulich As String = ""
    Public lKOP As String = ""
    Public lKlasse As String = ""

    Friend txtTO As New TextBox
    Friend txtCC As New TextBox
    Friend txtBCC As New TextBox
    Friend txtSubject As New TextBox
    Friend txtBody As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend lstAnhang As New ListBox
    Friend WithEvents cmdAdresse As New Button With {.Text = "Adresse ..."}
    Friend WithEvents cmdSenden As New Button With {.Text = "Senden"}
    Friend WithEvents cmdAbbrechen As New Button With {.Text = "Abbrechen"}

    Public Sub New()
        Dim y As Integer = 8
        For Each lFeld As Object() In New Object()() {
                New Object() {"An", txtTO, 22}, New Object() {"Cc", txtCC, 22}, New Object() {"Bcc", txtBCC, 22},
                New Object() {"Betreff", txtSubject, 22}, New Object() {"Text", txtBody, 160}, New Object() {"Anlagen", lstAnhang, 60}}
            Controls.Add(New Label With {.Text = lFeld(0), .Location = New Point(8, y + 3), .Size = New Size(70, 18)})
            lFeld(1).Location = New Point(80, y)
            lFeld(1).Size = New Size(If(lFeld(1) Is txtTO, 370, 460), lFeld(2))
            Controls.Add(lFeld(1))
            y += lFeld(2) + 8
        Next
        cmdAdresse.SetBounds(455, 7, 85, 24)
        cmdSenden.SetBounds(384, y + 4, 75, 26)
        cmdAbbrechen.SetBounds(465, y + 4, 75, 26)
        Controls.AddRange(New Control() {cmdAdresse, cmdSenden, cmdAbbrechen})
        Size = New Size(548, y + 38)
    End Sub

    ''' <summary>
    ''' aADnr: address numbers for "An" (reply: the sender), aADnrCC for "Cc"; aregAkt: the
    ''' SYSTORE rows of the case.
    ''' </summary>
    Public Sub eMailversand_show(ByVal nOwner As Object, ByVal nObjekt As Object, ByVal nForward As Boolean, ByVal nReply As Boolean,
                                 ByVal nProjektnr As Long, ByVal aADnr As ArrayList, ByVal aADnrCC As ArrayList, ByVal aregAkt As ArrayList,
                                 ByVal nSubject As String, ByVal nBody As String, ByVal nMangelId As Long, ByVal nVertraulich As String,
                                 ByVal nKategorie As String, ByVal nKlasse As String)
        GCON.syKonstanten.gCmdRC = "exit"
        lProjektnr = nProjektnr
        lMangelId = nMangelId
        lVertraulich = nVertraulich
        lKategorie = nKategorie
        lKlasse = nKlasse
        txtTO.Text = Adressen(aADnr)
        txtCC.Text = Adressen(aADnrCC)
        txtSubject.Text = nSubject
        txtBody.Text = nBody
        If aregAkt IsNot Nothing Then
            For Each lST As CALTEZO.SYSTORE In aregAkt
                If ForwardMail = "" And LCase(lST.STfiletype) = "msg" Then
                    ForwardMail = GCON.syKonstanten.gFilePath & lST.STfilename
                Else
                    lATT.Add(GCON.syKonstanten.gFilePath & lST.STfilename)
                End If
                lstAnhang.Items.Add(lST.STtitel & "  (" & lST.STfilename & ")")
            Next
        End If
    End Sub

    ' The e-mail addresses of the address numbers, separated by "; ".
    Private Function Adressen(ByVal aADnr As ArrayList) As String
        Dim lListe As New List(Of String)
        If aADnr IsNot Nothing Then
            For Each lADnr As Object In aADnr
                Dim lEmail As String = CALTEZO.ADRESSE.GetF_ADemail(CLng(lADnr))
                If lEmail <> "" Then lListe.Add(lEmail)
            Next
        End If
        Return String.Join("; ", lListe)
    End Function

    Private Sub cmdAdresse_Click(sender As Object, e As EventArgs) Handles cmdAdresse.Click
        Dim lAD As New Adresse_SEL_ADemail_show("", "")
        If lAD.ErgADadnr = 0 Then Exit Sub
        txtTO.Text = If(txtTO.Text = "", "", txtTO.Text & "; ") & Adressen(New ArrayList From {lAD.ErgADadnr})
    End Sub

    Private Sub cmdSenden_Click(sender As Object, e As EventArgs) Handles cmdSenden.Click
        lTO = txtTO.Text
        lCC = txtCC.Text
        lBCC = txtBCC.Text
        lSubject = txtSubject.Text
        ' The caller puts lBody into the mail's HTML body.
        lBody = txtBody.Text.Replace(vbCrLf, "<br>")
        GCON.syKonstanten.gCmdRC = "ok"
        ParentForm.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        ParentForm.Close()
    End Sub
End Class
