''' <summary>
''' Builds a pick list of MAENGEL records from CALTEZO.MAENGELListe. The list is filtered to one
''' project number when nAnfang is positive and is always sorted by MNGid. Rows whose MNGloek is "*"
''' are left out. The search text is then placed in txtSuche before Liste_anzeigen shows the list.
''' The Uebernehmen override copies the chosen object's id and description into ErgMNGid and
''' ErgMNGbeschreibung.
''' </summary>
Public Delegate Sub Maengel_SEL_MNGid_EventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

''' <summary>
''' Pick list of the defects (MAENGEL) of one project; nAnfang 0 lists every project.
''' </summary>
Public Class Maengel_SEL_MNGid
    Inherits SEL_Liste

    Public ErgMNGid As Long
    Public ErgMNGbeschreibung As String = ""

    Public Sub Maengel_SEL_MNGid_show(ByVal nAnfang As Long, ByVal nSuchen As String)
        Dim lListe As New CALTEZO.MAENGELListe
        Dim lWhere As String = "ORDER BY MAENGEL.MNGid"
        ' With nAnfang 42 the clause becomes "WHERE MAENGEL.MNGprojektnr = 42 ORDER BY
        ' MAENGEL.MNGid". With zero or a negative value, only the ordering remains.
        If nAnfang > 0 Then lWhere = "WHERE MAENGEL.MNGprojektnr = " & CStr(nAnfang) & " " & lWhere
        lListe.Load_MAENGEL_Liste("", lWhere)

        Spalten("Nr|60", "Projekt|90", "Einheit|70", "Gewerk|130", "Beschreibung|250")
        For i As Long = 1 To lListe.Count_MAENGEL
            Dim m As CALTEZO.MAENGEL = lListe.Get_MAENGEL(i)
            If m.MNGloek <> "*" Then Zeile(m, m.MNGid, m._PJkurzzeichen, m.MNGeinheitennr, m._GEWbezeichnung, m.MNGbeschreibung)
        Next
        txtSuche.Text = nSuchen
        Liste_anzeigen()
    End Sub

    Protected Overrides Sub Uebernehmen(ByVal nObjekt As Object)
        ErgMNGid = nObjekt.MNGid
        ErgMNGbeschreibung = nObjekt.MNGbeschreibung
    End Sub
End Class
