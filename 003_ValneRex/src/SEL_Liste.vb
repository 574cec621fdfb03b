''' <summary>
''' Common layout of the pick lists (Maengel, Mietvertrag, Werkvertrag, Adresse): a search
''' text, the list of rows and OK / Abbrechen. OK or a double click hands the selected row's
''' object to Uebernehmen; both buttons close the host form.
''' </summary>
Public MustInherit Class SEL_Liste
    Inherits UserControl

    Friend WithEvents txtSuche As TextBox
    Friend WithEvents lvListe As ListView
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdAbbrechen As Button
    ' Every row loaded; the list shows those whose texts contain the search text.
    Protected mZeilen As New List(Of ListViewItem)

    Protected Sub New()
        Dim lblSuche As New Label With {.Text = "Suche:", .Location = New Point(8, 11), .AutoSize = True}
        txtSuche = New TextBox With {.Location = New Point(70, 8), .Width = 300}
        lvListe = New ListView With {.Location = New Point(8, 36), .Size = New Size(624, 320), .View = View.Details,
                                     .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .GridLines = True}
        cmdOK = New Button With {.Text = "OK", .Location = New Point(476, 364), .Size = New Size(75, 26)}
        cmdAbbrechen = New Button With {.Text = "Abbrechen", .Location = New Point(557, 364), .Size = New Size(75, 26)}
        Controls.AddRange(New Control() {lblSuche, txtSuche, lvListe, cmdOK, cmdAbbrechen})
        Size = New Size(640, 398)
    End Sub

    ''' <summary>Sets the column titles and widths ("Titel|Breite").</summary>
    Protected Sub Spalten(ByVal ParamArray nSpalten() As String)
        lvListe.Columns.Clear()
        For Each s As String In nSpalten
            lvListe.Columns.Add(s.Split("|"c)(0), CInt(s.Split("|"c)(1)))
        Next
    End Sub

    ''' <summary>Adds one row; nObjekt is what Uebernehmen gets back.</summary>
    Protected Sub Zeile(ByVal nObjekt As Object, ByVal ParamArray nTexte() As Object)
        Dim lItem As New ListViewItem(CStr(nTexte(0)))
        For i As Integer = 1 To nTexte.Length - 1
            lItem.SubItems.Add(CStr(nTexte(i)))
        Next
        lItem.Tag = nObjekt
        mZeilen.Add(lItem)
    End Sub

    Protected MustOverride Sub Uebernehmen(ByVal nObjekt As Object)

    ''' <summary>Shows the rows that contain the search text (all rows when it is empty).</summary>
    Protected Sub Liste_anzeigen()
        lvListe.BeginUpdate()
        lvListe.Items.Clear()
        For Each lItem As ListViewItem In mZeilen
            Dim lTreffer As Boolean = (txtSuche.Text = "")
            For Each lSub As ListViewItem.ListViewSubItem In lItem.SubItems
                If InStr(lSub.Text, txtSuche.Text, CompareMethod.Text) > 0 Then lTreffer = True
            Next
            If lTreffer Then lvListe.Items.Add(lItem)
        Next
        lvListe.EndUpdate()
        If lvListe.Items.Count > 0 Then lvListe.Items(0).Selected = True
    End Sub

    Private Sub txtSuche_TextChanged(sender As Object, e As EventArgs) Handles txtSuche.TextChanged
        Liste_anzeigen()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click, lvListe.DoubleClick
        If lvListe.SelectedItems.Count = 0 Then Exit Sub
        Uebernehmen(lvListe.SelectedItems(0).Tag)
        If ParentForm IsNot Nothing Then ParentForm.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(sender As Object, e As EventArgs) Handles cmdAbbrechen.Click
        If ParentForm IsNot Nothing Then ParentForm.Close()
    End Sub
End Class
