''' <summary>
''' Pick list of the rental contracts (MVERTRAG) of one project (nAnfang 0: every project);
''' nSUBE is the first search text, e.g. a tenant's name.
''' </summary>
Public Class Mvertrag_SEL_MVKvertragsnr
    Inherits SEL_Liste

    Public ErgMVKprojektnr As Long
    Public ErgMVKvertragsnr As Long
    Public ErgXXXMieter As String = ""
    ' "ok" when a contract was taken, "exit" otherwise.
    Public ErgButton As String = "exit"

    Public Sub Mvertrag_SEL_MVKvertragsnr_show(ByVal nAnfang As Long, ByVal nSUBE As String)
        Dim lListe As New CALTEZO.MVERTRAGListe
        Dim lWhere As String = "ORDER BY MVERTRAG.MVKprojektnr, MVERTRAG.MVKvertragsnr"
        If nAnfang > 0 Then lWhere = "WHERE MVERTRAG.MVKprojektnr = " & CStr(nAnfang) & " " & lWhere
        lListe.Load_MVERTRAG_Liste("", lWhere)

        Spalten("Projekt|90", "Vertrag|70", "Mieter|180", "Mieter 2|120", "Tops|70", "Beginn|80")
        For i As Long = 1 To lListe.Count_MVERTRAG
            Dim m As CALTEZO.MVERTRAG = lListe.Get_MVERTRAG(i)
            If m.MVKloek <> "*" Then Zeile(m, m._PJkurzzeichen, m.MVKvertragsnr, m._ADsube, m._ADsube2, m.MVKtops, Format(m.MVKbeginn, "d"))
        Next
        txtSuche.Text = nSUBE
        Liste_anzeigen()
    End Sub

    Protected Overrides Sub Uebernehmen(ByVal nObjekt As Object)
        ErgMVKprojektnr = nObjekt.MVKprojektnr
        ErgMVKvertragsnr = nObjekt.MVKvertragsnr
        ErgXXXMieter = nObjekt._ADsube
        If nObjekt._ADsube2 <> "" Then ErgXXXMieter = ErgXXXMieter & " / " & nObjekt._ADsube2
        ErgButton = "ok"
    End Sub
End Class
