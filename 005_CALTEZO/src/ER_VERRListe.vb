' Reads ER_VERR records together with their linked invoice, address, contract and trade data into
' an in-memory SortedList of ER_VERR objects, then offers lookup and counting over that list.
' Load_ER_VERR_Liste must run first. It clears the list, runs a query built from caller-supplied
' fragments, and stores one object per row. Get_ER_VERR and Count_ER_VERR only read what the last
' load left in the shared list.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class ER_VERRListe

    ''' <summary>
    ''' Keyed by the 1-based row counter from the load loop (a Long), so the key order is the read
    ''' order, not any record id.
    ''' </summary>
    Dim lstER_VERR As New SortedList

    Public Sub Load_ER_VERR_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim MyER_VERR As ER_VERR
        Dim i As Long
        ' Clearing first makes a reload replace the list instead of appending. After an error, the
        ' rows read before the failure stay in the list.
        lstER_VERR.Clear()

        On Error GoTo Load_ER_VERR_Liste_Error
        Dim cmd As OleDb.OleDbCommand
        Dim rRec As OleDb.OleDbDataReader
        ' gSQLlimit goes right after SELECT and gSQLwhere after the last join, so the latter can
        ' also carry ORDER BY. Both are pasted in as raw text. The LEFT JOIN chain keeps ER_VERR
        ' rows that have no matching invoice, contract or trade; the joined columns of such rows
        ' come back null.
        Dim SQLstring = "SELECT " & gSQLlimit & " " & _
              "ER_VERR.*, " & _
              " ER.ERgfnummer2, ER.ERgfnrpos2, ER.ERerechnungsnr, ER.ERdatum, ER.ERzahlbetrag, ER.ERustproz, ER.ERustfikt, ER.ERnetto4, ER.ERbrutto4, " & _
              " ADRESSE1.ADsube as ERsube, ADRESSE2.ADsube as WVsube, " & _
              " GEWERKE.GEWnummer, GEWERKE.GEWbezeichnung " & _
                      "   FROM ((((( " & _
              "  ER_VERR  " & _
              "  LEFT JOIN ER on ER_VERR.ERWwvnr = ER.ERwvnr and ER_VERR.ERWposnr = ER.ERposnr) " & _
              "   LEFT JOIN ADRESSE as ADRESSE1 on ER.ERadnr = ADRESSE1.ADadnr) " & _
              "   LEFT JOIN WVERTRAG on ER_VERR.ERWwvnr2 = WVERTRAG.WVwvnr) " & _
              "   LEFT JOIN ADRESSE as ADRESSE2 on WVERTRAG.WVadnr = ADRESSE2.ADadnr) " & _
              "   LEFT JOIN GEWERKE on (ER.ERgewerknr = GEWERKE.GEWgewerknr) AND (ER.ERgewgruppe = GEWERKE.GEWgewgruppe) AND (ER.ERbaulos = GEWERKE.GEWbaulos) AND (ER.ERprojektnr = GEWERKE.GEWprojektnr)) " & _
              gSQLwhere

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        rRec = cmd.ExecuteReader

        While rRec.Read

            ' i starts at 0, so the first row gets key 1.
            i += 1
            MyER_VERR = New ER_VERR
            MyER_VERR.ERWid = CheckDBNull(rRec.Item("ERWid"), enumObjectType.VTLng)
            MyER_VERR.ERWwvnr = CheckDBNull(rRec.Item("ERWwvnr"), enumObjectType.VTLng)
            MyER_VERR.ERWposnr = CheckDBNull(rRec.Item("ERWposnr"), enumObjectType.VTLng)
            MyER_VERR.ERWprojektnr = CheckDBNull(rRec.Item("ERWprojektnr"), enumObjectType.VTLng)
            MyER_VERR.ERWwvnr2 = CheckDBNull(rRec.Item("ERWwvnr2"), enumObjectType.VTLng)
            MyER_VERR.ERWmangelid = CheckDBNull(rRec.Item("ERWmangelid"), enumObjectType.VTLng)
            MyER_VERR.ERWbezeichnung = CheckDBNull(rRec.Item("ERWbezeichnung"), enumObjectType.VTStr)
            MyER_VERR.ERWnetto = CheckDBNull(rRec.Item("ERWnetto"), enumObjectType.VTDbl)
            MyER_VERR.ERWustproz = CheckDBNull(rRec.Item("ERWustproz"), enumObjectType.VTDbl)
            MyER_VERR.ERWbrutto = CheckDBNull(rRec.Item("ERWbrutto"), enumObjectType.VTDbl)
            MyER_VERR.ERWzahlbetrag = CheckDBNull(rRec.Item("ERWzahlbetrag"), enumObjectType.VTDbl)
            MyER_VERR.ERWart = CheckDBNull(rRec.Item("ERWart"), enumObjectType.VTStr)
            MyER_VERR.ERWabgerechnet = CheckDBNull(rRec.Item("ERWabgerechnet"), enumObjectType.VTStr)
            MyER_VERR.ERWaeda = CheckDBNull(rRec.Item("ERWaeda"), enumObjectType.VTDate)
            MyER_VERR.ERWaeuser = CheckDBNull(rRec.Item("ERWaeuser"), enumObjectType.VTStr)
            MyER_VERR.ERWerda = CheckDBNull(rRec.Item("ERWerda"), enumObjectType.VTDate)
            MyER_VERR.ERWeruser = CheckDBNull(rRec.Item("ERWeruser"), enumObjectType.VTStr)

            ' The underscore fields hold joined values that are not columns of ER_VERR itself.
            MyER_VERR._WVsube = CheckDBNull(rRec.Item("WVsube"), enumObjectType.VTStr)
            MyER_VERR._ERgfnummer2 = CheckDBNull(rRec.Item("ERgfnummer2"), enumObjectType.VTLng)
            MyER_VERR._ERgfnrpos2 = CheckDBNull(rRec.Item("ERgfnrpos2"), enumObjectType.VTLng)
            MyER_VERR._ERsube = CheckDBNull(rRec.Item("ERsube"), enumObjectType.VTStr)
            MyER_VERR._ERerechnungsnr = CheckDBNull(rRec.Item("ERerechnungsnr"), enumObjectType.VTStr)
            MyER_VERR._ERdatum = CheckDBNull(rRec.Item("ERdatum"), enumObjectType.VTDate)
            MyER_VERR._GEWnummer = CheckDBNull(rRec.Item("GEWnummer"), enumObjectType.VTStr)
            MyER_VERR._GEWbezeichnung = CheckDBNull(rRec.Item("GEWbezeichnung"), enumObjectType.VTStr)
            MyER_VERR._ERnetto4 = CheckDBNull(rRec.Item("ERnetto4"), enumObjectType.VTDbl)
            MyER_VERR._ERbrutto4 = CheckDBNull(rRec.Item("ERbrutto4"), enumObjectType.VTDbl)

            ' ERustfikt takes precedence over ERustproz. Only when it reads as 0 is ERustproz
            ' used. For example, ERustfikt 0 with ERustproz 19 gives 19, while ERustfikt 7.7 gives
            ' 7.7.
            MyER_VERR._ERustproz = CheckDBNull(rRec.Item("ERustfikt"), enumObjectType.VTDbl)
            If MyER_VERR._ERustproz = 0 Then MyER_VERR._ERustproz = CheckDBNull(rRec.Item("ERustproz"), enumObjectType.VTDbl)
            MyER_VERR._ERzahlbetrag = CheckDBNull(rRec.Item("ERzahlbetrag"), enumObjectType.VTDbl)

            ' i is unique per row, so Add never hits a duplicate key.
            lstER_VERR.Add(i, MyER_VERR)
        End While
        rRec.Close()
        Exit Sub

Load_ER_VERR_Liste_Error:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_ER_VERR")
        ' The reader is closed only if ExecuteReader got far enough to create it.
        If rRec IsNot Nothing AndAlso Not rRec.IsClosed Then rRec.Close()

    End Sub

    ''' <summary>
    ''' The argument is looked up among the row-counter keys 1..n, so 3 returns the third row
    ''' loaded. An absent key or a failing lookup yields Nothing.
    ''' </summary>
    Public Function Get_ER_VERR(mERWwvnr As Long) As ER_VERR

        Try
            Get_ER_VERR = lstER_VERR(mERWwvnr)
        Catch
            Get_ER_VERR = Nothing
        End Try

    End Function
    ''' <summary>
    ''' The setter is empty, so assigning a value has no effect. The count reflects the last load.
    ''' </summary>
    Public Property Count_ER_VERR As Long
        Get
            Count_ER_VERR = lstER_VERR.Count
        End Get
        Set(value As Long)

        End Set
    End Property

    ''' <summary>
    ''' For CHF the value is scaled by 20, rounded with MathRound and divided back, giving a
    ''' multiple of 0.05. For example, 12.34 becomes 246.8, which rounds to 247 and gives 12.35.
    ''' Other currencies are returned unchanged.
    ''' </summary>
    Private Function Runden(ByVal nWert As Double) As Double
        If gPJwcd = "CHF" Then
            Runden = MathRound(nWert * 20, 0) / 20
        Else
            Return nWert
        End If
    End Function


End Class
