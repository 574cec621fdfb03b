''' <summary>
''' Pick list of the work contracts (WVERTRAG) of project nProjektnr; nAnfang is the first
''' search text, e.g. the contractor's name.
''' </summary>
Public Class Wvertrag_SEL_WVprojektnr
    Inherits SEL_Liste

    Public ErgWVprojektnr As Long
    Public ErgWVwvnr As Long
    Public ErgWVadnr As Long

    Public Sub Wvertrag_SEL_WVprojektnr_show(ByVal nProjektnr As Long, ByVal nAnfang As String)
        Dim lListe As New CALTEZO.WVERTRAGListe
        lListe.Load_WVERTRAG_Liste("", "WHERE WVERTRAG.WVprojektnr = " & CStr(nProjektnr) & " ORDER BY WVERTRAG.WVwvnr")

        Spalten("Nr|60", "Vertrag|100", "Auftragnehmer|220", "Gewerk|200")
        For i As Long = 1 To lListe.Count_WVERTRAG
            Dim w As CALTEZO.WVERTRAG = lListe.Get_WVERTRAG(i)
            If w.WVloek <> "*" Then Zeile(w, w.WVwvnr, w.WVvertragsnr, w._ADsube, w._GEWbezeichnung)
        Next
        txtSuche.Text = nAnfang
        Liste_anzeigen()
    End Sub

    Protected Overrides Sub Uebernehmen(ByVal nObjekt As Object)
        ErgWVprojektnr = nObjekt.WVprojektnr
        ErgWVwvnr = nObjekt.WVwvnr
        ErgWVadnr = nObjekt.WVadnr
    End Sub
End Class
