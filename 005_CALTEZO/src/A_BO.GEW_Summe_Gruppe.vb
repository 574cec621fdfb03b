' Builds currency totals from the GEWERKE table for one project and one Baulos, grouped by the
' codes in the GEWGRUPPE code table for a given Land. It runs one aggregate query per code, then
' three more: codes '1' to '6', codes '1' to '9', and all rows. Each result is a SortedList of
' twenty sums, keyed as in the WERTE lists, and is stored in one outer SortedList under the code,
' "##1", "##2" or "***". Every query runs on the shared connection gCnn, which ExecuteReader needs
' open, and each reader is closed before the next command starts.
Imports System.Data.OleDb
Imports Vintasoft.Imaging
Imports GCON.A_GCON.clsTyp
Imports GCON.A_GCON
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports GCON.A_LS
Imports GCON.A_BLG

Partial Public Class A_BO

#Region "Gewerke"

    ''' <summary>
    ''' Returns the outer SortedList described above; callers look up a group's totals by its code
    ''' or by one of the three fixed summary keys.
    ''' </summary>
    Public Shared Function GEW_Summe_Gruppe(ByVal nProjektnr As Long, ByVal nBaulos As String, ByVal nLand As String) As SortedList

        Dim nSql As String
        Dim nSqlSelect As String
        Dim nCmd As OleDbCommand
        Dim nRDR As OleDbDataReader

        ' Outer result list: the key is a group code or a summary marker, and the value is an
        ' inner SortedList of twenty currency sums.
        Dim LSsfgruppe As New SortedList

        ' The code table supplies the group codes; its "Code" column drives both the loop filter
        ' and the result keys.
        Dim GewgruppeTab As DataTable = LadeCodetabelle("GEWGRUPPE", nLand)

        'Summe der einzelnen Gruppen

        nSqlSelect = "SELECT Sum(GEWka_netto) as ka_netto, " & _
                      "Sum(GEWps_netto) as ps_netto, " & _
                      "Sum(GEWks_netto) as ks_netto, " & _
                      "Sum(GEWvs_netto) as vs_netto, " & _
                      "Sum(GEWvp_netto) as vp_netto, " & _
                      "Sum(GEWpr_netto) as pr_netto, " & _
                      "Sum(GEWre_netto) as re_netto, " & _
                      "Sum(GEWza_netto) as za_netto, " & _
                      "Sum(GEWfb_netto) as fb_netto, " & _
                      "Sum(GEWka_brutto) as ka_brutto, " & _
                      "Sum(GEWps_brutto) as ps_brutto, " & _
                      "Sum(GEWks_brutto) as ks_brutto, " & _
                      "Sum(GEWvs_brutto) as vs_brutto, " & _
                      "Sum(GEWvp_brutto) as vp_brutto, " & _
                      "Sum(GEWpr_brutto) as pr_brutto, " & _
                      "Sum(GEWre_brutto) as re_brutto, " & _
                      "Sum(GEWza_brutto) as za_brutto, " & _
                      "Sum(GEWfb_brutto) as fb_brutto, " & _
                      "Sum(GEWpr_bruttoA) as pr_bruttoA, " & _
                      "Sum(GEWpr_nettoA) as pr_nettoA "


        ' One query per code-table row. Because the SELECT has only aggregates and no GROUP BY,
        ' SQL returns exactly one row even when nothing matches, so each code still gets an entry
        ' whose sums come from NULL values.
        For Each tRow As DataRow In GewgruppeTab.Rows

            ' The Long project number is written into the SQL text as digits. Baulos and group
            ' code go in as positional "?" parameters.
            nSql = nSqlSelect & "FROM GEWERKE " & _
                          "WHERE GEWprojektnr = " & nProjektnr & " " & _
                          "AND GEWbaulos = ? " & _
                          "AND GEWgewgruppe = ? "

            nCmd = New OleDbCommand(nSql, gCnn)
            ' OleDb binds "?" placeholders by the order parameters are added, not by name, so
            ' Baulos must be added before the group code. A Nothing Baulos becomes "", so it
            ' matches only rows whose GEWbaulos equals "".
            nCmd.Parameters.AddWithValue("@Baulos", If(nBaulos, ""))
            nCmd.Parameters.AddWithValue("@Gewgruppe", tRow("Code").ToString())
            nRDR = nCmd.ExecuteReader

            'Gefundene Sätze übertragen
            If nRDR.HasRows Then

                ' Moves to the single aggregate row; without Read the column accesses below would
                ' fail.
                nRDR.Read()

                ' Created fresh for each group so entries do not share one list. Keys pair the
                ' alias prefix with n for the netto alias and b for the brutto alias, and nA/bA
                ' for the two pr_…A columns.
                Dim WERTE1 As New SortedList

                ' Each sum passes through CheckDBNull with the currency type, which handles the
                ' NULL that SUM yields when no rows match the filter.
                WERTE1.Add("KAn", CheckDBNull(nRDR("ka_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("PSn", CheckDBNull(nRDR("ps_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("KSn", CheckDBNull(nRDR("ks_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("VSn", CheckDBNull(nRDR("vs_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("VPn", CheckDBNull(nRDR("vp_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("PRn", CheckDBNull(nRDR("pr_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("REn", CheckDBNull(nRDR("re_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("ZAn", CheckDBNull(nRDR("za_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("FBn", CheckDBNull(nRDR("fb_netto"), enumObjectType.TypeCurrency))
                WERTE1.Add("KAb", CheckDBNull(nRDR("ka_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("PSb", CheckDBNull(nRDR("ps_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("KSb", CheckDBNull(nRDR("ks_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("VSb", CheckDBNull(nRDR("vs_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("VPb", CheckDBNull(nRDR("vp_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("PRb", CheckDBNull(nRDR("pr_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("REb", CheckDBNull(nRDR("re_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("ZAb", CheckDBNull(nRDR("za_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("FBb", CheckDBNull(nRDR("fb_brutto"), enumObjectType.TypeCurrency))
                WERTE1.Add("PRnA", CheckDBNull(nRDR("pr_nettoA"), enumObjectType.TypeCurrency))
                WERTE1.Add("PRbA", CheckDBNull(nRDR("pr_bruttoA"), enumObjectType.TypeCurrency))

                ' SortedList.Add throws on an existing key, so a code that appears twice in the
                ' code table stops the method here.
                LSsfgruppe.Add(tRow("Code"), WERTE1)


            End If
            ' Closed before the next ExecuteReader on gCnn, which runs either in the next loop
            ' pass or in the "##1" query.
            nRDR.Close()
        Next

        ' Summe Codes 1  bis 6
        nSql = nSqlSelect & "FROM GEWERKE " & _
"WHERE GEWprojektnr = " & nProjektnr & " " & _
"AND GEWbaulos = ? " & _
"AND GEWgewgruppe >= '1' " & _
"AND GEWgewgruppe <= '6'"

        ' GEWgewgruppe is compared as text, so the range is lexical. For example, '12' falls
        ' between '1' and '6' because its first character '1' sorts before '6', while '7' is
        ' outside the range.
        nCmd = New OleDbCommand(nSql, gCnn)
        ' This query has only one placeholder, the Baulos, with the same "" substitution for
        ' Nothing.
        nCmd.Parameters.AddWithValue("@Baulos", If(nBaulos, ""))
        nRDR = nCmd.ExecuteReader

        'Gefundene Sätze übertragen
        If nRDR.HasRows Then

            ' The aggregate query again yields one row; its sums go under "##1" in the same
            ' twenty-key layout.
            nRDR.Read()

            Dim WERTE2 As New SortedList

            WERTE2.Add("KAn", CheckDBNull(nRDR("ka_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PSn", CheckDBNull(nRDR("ps_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KSn", CheckDBNull(nRDR("ks_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VSn", CheckDBNull(nRDR("vs_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VPn", CheckDBNull(nRDR("vp_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRn", CheckDBNull(nRDR("pr_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("REn", CheckDBNull(nRDR("re_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("ZAn", CheckDBNull(nRDR("za_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("FBn", CheckDBNull(nRDR("fb_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KAb", CheckDBNull(nRDR("ka_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PSb", CheckDBNull(nRDR("ps_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KSb", CheckDBNull(nRDR("ks_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VSb", CheckDBNull(nRDR("vs_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VPb", CheckDBNull(nRDR("vp_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRb", CheckDBNull(nRDR("pr_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("REb", CheckDBNull(nRDR("re_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("ZAb", CheckDBNull(nRDR("za_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("FBb", CheckDBNull(nRDR("fb_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRnA", CheckDBNull(nRDR("pr_nettoA"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRbA", CheckDBNull(nRDR("pr_bruttoA"), enumObjectType.TypeCurrency))
            ' "##1" and the later keys cannot clash with a code unless the code table holds those
            ' exact strings, in which case Add would throw.
            LSsfgruppe.Add("##1", WERTE2)

        End If
        ' Closed so the "##2" command can open its own reader on gCnn.
        nRDR.Close()


        ' Summe Codes 1  bis 9
        nSql = nSqlSelect & "FROM GEWERKE " & _
"WHERE GEWprojektnr = " & nProjektnr & " " & _
"AND GEWbaulos = ? " & _
"AND GEWgewgruppe >= '1' " & _
"AND GEWgewgruppe <= '9'"

        ' Same lexical range, with '9' as the upper bound; this covers every code whose text
        ' starts with a digit from '1' to '9' (for example '95'), but not codes such as '0' or
        ' text outside that range.
        nCmd = New OleDbCommand(nSql, gCnn)
        nCmd.Parameters.AddWithValue("@Baulos", If(nBaulos, ""))
        nRDR = nCmd.ExecuteReader

        'Gefundene Sätze übertragen
        If nRDR.HasRows Then

            nRDR.Read()

            ' A separate WERTE2 is declared inside this If block, so it is a new list and not the
            ' one stored under "##1".
            Dim WERTE2 As New SortedList

            WERTE2.Add("KAn", CheckDBNull(nRDR("ka_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PSn", CheckDBNull(nRDR("ps_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KSn", CheckDBNull(nRDR("ks_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VSn", CheckDBNull(nRDR("vs_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VPn", CheckDBNull(nRDR("vp_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRn", CheckDBNull(nRDR("pr_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("REn", CheckDBNull(nRDR("re_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("ZAn", CheckDBNull(nRDR("za_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("FBn", CheckDBNull(nRDR("fb_netto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KAb", CheckDBNull(nRDR("ka_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PSb", CheckDBNull(nRDR("ps_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("KSb", CheckDBNull(nRDR("ks_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VSb", CheckDBNull(nRDR("vs_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("VPb", CheckDBNull(nRDR("vp_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRb", CheckDBNull(nRDR("pr_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("REb", CheckDBNull(nRDR("re_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("ZAb", CheckDBNull(nRDR("za_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("FBb", CheckDBNull(nRDR("fb_brutto"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRnA", CheckDBNull(nRDR("pr_nettoA"), enumObjectType.TypeCurrency))
            WERTE2.Add("PRbA", CheckDBNull(nRDR("pr_bruttoA"), enumObjectType.TypeCurrency))
            ' Stored as "##2"; its totals include everything counted in "##1" plus the codes
            ' between '6' and '9'.
            LSsfgruppe.Add("##2", WERTE2)

        End If
        ' Reader closed before the final whole-Baulos query.
        nRDR.Close()

        'Anschließend die Summe aller Codes  
        nSql = nSqlSelect & "FROM GEWERKE " & _
                      "WHERE GEWprojektnr = " & nProjektnr & " " & _
                      "AND GEWbaulos = ?"

        ' No group filter here, so rows with any GEWgewgruppe, including codes missing from the
        ' code table or empty ones, count toward the "***" totals.
        nCmd = New OleDbCommand(nSql, gCnn)
        nCmd.Parameters.AddWithValue("@Baulos", If(nBaulos, ""))
        nRDR = nCmd.ExecuteReader

        'Gefundene Sätze übertragen
        If nRDR.HasRows Then

            ' Only the first (and only) aggregate row is read.
            nRDR.Read()

            Dim WERTE3 As New SortedList

            WERTE3.Add("KAn", CheckDBNull(nRDR("ka_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("PSn", CheckDBNull(nRDR("ps_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("KSn", CheckDBNull(nRDR("ks_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("VSn", CheckDBNull(nRDR("vs_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("VPn", CheckDBNull(nRDR("vp_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("PRn", CheckDBNull(nRDR("pr_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("REn", CheckDBNull(nRDR("re_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("ZAn", CheckDBNull(nRDR("za_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("FBn", CheckDBNull(nRDR("fb_netto"), enumObjectType.TypeCurrency))
            WERTE3.Add("KAb", CheckDBNull(nRDR("ka_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("PSb", CheckDBNull(nRDR("ps_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("KSb", CheckDBNull(nRDR("ks_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("VSb", CheckDBNull(nRDR("vs_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("VPb", CheckDBNull(nRDR("vp_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("PRb", CheckDBNull(nRDR("pr_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("REb", CheckDBNull(nRDR("re_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("ZAb", CheckDBNull(nRDR("za_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("FBb", CheckDBNull(nRDR("fb_brutto"), enumObjectType.TypeCurrency))
            WERTE3.Add("PRnA", CheckDBNull(nRDR("pr_nettoA"), enumObjectType.TypeCurrency))
            WERTE3.Add("PRbA", CheckDBNull(nRDR("pr_bruttoA"), enumObjectType.TypeCurrency))
            ' "***" holds the grand total over the whole project and Baulos.
            LSsfgruppe.Add("***", WERTE3)

        End If
        nRDR.Close()

        ' The list contains the code entries in SortedList key order, followed by the three
        ' summary keys, each inserted at its sorted position; nothing outside this method holds a
        ' reference to it.
        Return LSsfgruppe

    End Function

#End Region

End Class
