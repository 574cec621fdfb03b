' Computes figures for a project or one of its units, each class doing all its work in the
' constructor. Einheiten_Summen_2 runs three aggregate queries over the shared connection
' syKonstanten.gCnn and exposes the results in public fields; if a query throws, its field is set
' to 0. Sondernutzung_aufbereiten builds a text of the special-use entries assigned to one unit.
' WBF_berechnen computes TOPwbfauto for each unit with a nonzero TOPwbf and writes it back through
' Update_TOPS_Wbf.
Imports GCON

Public Class Einheiten_Summen_2
	Public xxTops As Long
	Public xxFLges As Double
	Public xxBaukostenNetto As Double

	Sub New(ByVal nPROJEKTNR As Long, ByVal nLAND As String)

		Dim mySQL As String
		Dim mycmd As OleDb.OleDbCommand
		Dim myReader As OleDb.OleDbDataReader

		' Counts the project's units whose unit type code has CTPtxt3 = '1'.
		mySQL = "SELECT count(*) AS Anzahl" &
				" FROM TOPS LEFT JOIN CODE_POS on CTPcodename='EINHEITENART' and CTPindex = TOPS.TOPeinheitenart" &
				" WHERE TOPprojektnr = " & nPROJEKTNR &
				" and CTPtxt3 = '1'"
		mycmd = New OleDb.OleDbCommand(mySQL, syKonstanten.gCnn)
		Try
			myReader = mycmd.ExecuteReader
			myReader.Read()
			' If no row comes back, the field keeps its default of 0.
			If myReader.HasRows Then
				xxTops = syFunktionen.CheckDBNull(myReader("Anzahl"), syKonstanten.enumObjectType.Numerisch)
			End If
			myReader.Close()
		Catch ex As Exception
			xxTops = 0
		End Try

		' Sums usable area over all units except type 'GST'.
		mySQL = "SELECT SUM(TOPnutzflaeche) AS Flaeche FROM TOPS WHERE TOPprojektnr = " & nPROJEKTNR & " and TOPeinheitenart <> 'GST'"
		mycmd = New OleDb.OleDbCommand(mySQL, syKonstanten.gCnn)
		Try
			myReader = mycmd.ExecuteReader
			myReader.Read()
			If myReader.HasRows Then
				xxFLges = syFunktionen.CheckDBNull(myReader("Flaeche"), syKonstanten.enumObjectType.Numerisch)
			End If
			myReader.Close()
		Catch ex As Exception
			xxFLges = 0
		End Try

		'Summe Baukosten netto 
		If nLAND = "A" Then
			mySQL = "SELECT Sum(GEWERKE.GEWza_brutto) AS SumZAbrutto, Sum(GEWERKE.GEWfb_brutto) AS SumFBbrutto, Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, " &
					"Sum(GEWERKE.GEWza_netto) AS SumZAnetto, Sum(GEWERKE.GEWfb_netto) AS SumFBnetto, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto " &
					" FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename='GEWGRUPPE' and CTPindex = GEWERKE.GEWgewgruppe" &
					" WHERE GEWprojektnr = " & nPROJEKTNR &
					" and CTPtxt3 = 'B'"

		Else
			mySQL = "SELECT Sum(GEWERKE.GEWza_brutto) AS SumZAbrutto, Sum(GEWERKE.GEWfb_brutto) AS SumFBbrutto, Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, " &
					"Sum(GEWERKE.GEWza_netto) AS SumZAnetto, Sum(GEWERKE.GEWfb_netto) AS SumFBnetto, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto " &
					" FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename=? and CTPindex = GEWERKE.GEWgewgruppe" &
					" WHERE GEWprojektnr = " & nPROJEKTNR &
					" and CTPtxt3 = 'B'"
		End If

		mycmd = New OleDb.OleDbCommand(mySQL, syKonstanten.gCnn)
		If nLAND <> "A" Then
			mycmd.Parameters.AddWithValue("@codename", "GEWGRUPPE_" & nLAND)
		End If
		Try
			myReader = mycmd.ExecuteReader
			myReader.Read()
			If myReader.HasRows Then
				' Of the six sums the query returns, only SumPRnetto is kept.
				xxBaukostenNetto = syFunktionen.CheckDBNull(myReader("SumPRnetto"), syKonstanten.enumObjectType.Numerisch)
			End If
			myReader.Close()
		Catch ex As Exception
			xxBaukostenNetto = 0
		End Try

	End Sub

End Class

Public Class Sondernutzung_aufbereiten
	Public Sondernutzung As String
	Public Sondernutzung1z As String

	Sub New(ByVal nProjektnr As Long, ByVal nEinheitennr As String)

		Dim i As Long
		Dim rTS As New TOPS
		Dim rN As New TOPSNU
		Dim rNL As New TOPSNUListe

		Sondernutzung = ""
		Sondernutzung1z = ""

		' Single quotes are doubled so the unit number stays inside its SQL string literal.
		rNL.Load_TOPSNU_Liste("", "WHERE TSNprojektnr = " & nProjektnr & " AND TSNzugeordnet = '" & Replace(nEinheitennr, "'", "''") & "'")
		For i = 1 To rNL.Count_TOPSNU
			rN = rNL.Get_TOPSNU(i)
			' Entries are joined with line breaks, each written as the type's description, a colon
			' and TOPparifizierung.
			If Len(Sondernutzung) = 0 Then
				Sondernutzung = A_BO.LadeCodebezeichnung("EINHEITENART", rN._TOPeinheitenart, "A") & ": " & rN._TOPparifizierung
			Else
				Sondernutzung = Sondernutzung & vbCrLf & A_BO.LadeCodebezeichnung("EINHEITENART", rN._TOPeinheitenart, "A") & ": " & rN._TOPparifizierung
			End If
		Next i
		' The comma-separated variant is built only when there are entries; otherwise both fields
		' stay empty.
		If rNL.Count_TOPSNU > 0 Then
            Sondernutzung1z = Sondernutzung.Replace(vbCrLf, ", ")
        End If

	End Sub
End Class

Public Class WBF_berechnen
	Sub New(ByVal rPJ As PROJEKT, ByVal rBL As BAULOS)

		Dim i As Long
		Dim rTL As New TOPSListe
		Dim rT As New TOPS

		If rBL Is Nothing Then
			rTL.Load_TOPS_Liste("", "WHERE TOPprojektnr = " & rPJ.PJprojektnr & " AND TOPwbf <> 0", False)
		Else
			rTL.Load_TOPS_Liste("", "WHERE TOPprojektnr = " & rPJ.PJprojektnr & " AND TOPbaulos = '" & Replace(rBL.BLbaulos, "'", "''") & "' AND TOPwbf <> 0", False)
		End If

		For i = 1 To rTL.Count_TOPS

			rT = rTL.Get_TOPS(i)
			' An instance is created so that Read_BAULOS can be called on it.
			If rBL Is Nothing Then rBL = New BAULOS
			' rBL is replaced by each unit's own lot, so the lot passed in only filters the list.
			rBL = rBL.Read_BAULOS(rPJ.PJprojektnr, rT.TOPbaulos)
			If rBL Is Nothing Then rBL = New BAULOS
			' The lot's rate or fixed amount wins when either is positive; otherwise the project's
			' values are used.
			If rBL.BLwbf > 0 Or rBL.BLwbffix > 0 Then
				If rBL.BLwbffix = 0 Then
					' The area is capped at PJwbfmax when that is nonzero: with max 90 and area
					' 100, 90 is used.
					If rPJ.PJwbfmax = 0 Or rPJ.PJwbfmax > rT.TOPwohnflaeche Then
						' The amount is rounded to hundreds after subtracting 49, for example rate
						' 10 and area 75 gives 701/100 = 7.01, so 700, and area 80 gives 7.51, so
						' 800.
						rT.TOPwbfauto = syFunktionen.MathRound((rBL.BLwbf * rT.TOPwohnflaeche - 49) / 100, 0) * 100
					Else
						rT.TOPwbfauto = syFunktionen.MathRound((rBL.BLwbf * rPJ.PJwbfmax - 49) / 100, 0) * 100
					End If
				Else
					rT.TOPwbfauto = rBL.BLwbffix
				End If
			Else
				If rPJ.PJwbffix = 0 Then
					If rPJ.PJwbfmax = 0 Or rPJ.PJwbfmax > rT.TOPwohnflaeche Then
						rT.TOPwbfauto = syFunktionen.MathRound((rPJ.PJwbf * rT.TOPwohnflaeche - 49) / 100, 0) * 100
					Else
						rT.TOPwbfauto = syFunktionen.MathRound((rPJ.PJwbf * rPJ.PJwbfmax - 49) / 100, 0) * 100
					End If
				Else
					rT.TOPwbfauto = rPJ.PJwbffix
				End If
			End If
			rT.Update_TOPS_Wbf(rT)
		Next i

	End Sub
End Class
