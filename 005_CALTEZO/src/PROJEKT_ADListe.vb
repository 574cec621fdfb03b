' Loads PROJEKT_AD rows, joined with two address records, the project, the contract, the trade and
' a code table, into a SortedList and then serves lookups and a count from it.
' Load_PROJEKT_AD_Liste must run first; Get_PROJEKT_AD and Count_PROJEKT_AD only read the list it
' filled. Each load empties the list before querying, so the list holds only the latest result.
Imports GCON

Public Class PROJEKT_ADListe
	'Diese Klasse sorgt dafür, dass alle PROJEKT_AD-Objekte einmal instanziert werden und in einer Liste
	'gehalten werden.
    Private lstPROJEKT_AD As New SortedList


	''' <summary>
	''' gSQLlimit is placed between SELECT and the column list, and gSQLwhere is appended after the
	''' joins, both as given. nConnection falls back to gCnn when omitted.
	''' </summary>
	Sub Load_PROJEKT_AD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nConnection As OleDb.OleDbConnection = Nothing, Optional ByVal nLand As String = "A")
		Dim I As Long
		Dim gPROJEKT_AD As PROJEKT_AD
		Dim Cmd As OleDb.OleDbCommand
		Dim Rds As OleDb.OleDbDataReader
		Dim gSQL As String

		'Alle alten PROJEKT_AD-Objekte entfernen
		lstPROJEKT_AD.Clear()

		' The list was already cleared above, so a failure from here on jumps to Fehler and leaves
		' only the rows added before the error.
		On Error GoTo Fehler

		' When PARSY8.x4 differs from nLand, CODE_POS is matched on 'ARBEITEN_' plus nLand with
		' single quotes doubled; for example, nLand "D" gives 'ARBEITEN_D'. Otherwise the plain
		' code name 'ARBEITEN' is used. The two queries differ only in that name.
		If Programmoptionen.PARSY8.x4 <> nLand Then
			gSQL = "SELECT " & gSQLlimit & " PROJEKT_AD.*, " &
				" AD1.ADsube as AD1sube, AD1.ADemail as AD1email, AD2.ADsube as AD2sube, AD2.ADemail as AD2email, " &
				" PJ.PJkurzzeichen, PJ.PJland, WV.WVgewgruppe, WV.WVarbeiten, GEW.GEWbezeichnung, CODE_POS.* " &
				" FROM (((((( PROJEKT_AD LEFT JOIN ADRESSE AS AD1 ON PROJEKT_AD.PJAadnr = AD1.ADadnr) " &
				" LEFT JOIN ADRESSE AS AD2 on PROJEKT_AD.PJAadnr2 = AD2.ADadnr) " &
				" LEFT JOIN PROJEKT AS PJ on PROJEKT_AD.PJAprojektnr = PJ.PJprojektnr) " &
				" LEFT JOIN WVERTRAG AS WV on PROJEKT_AD.PJAwvnr = WV.WVwvnr) " &
				" LEFT JOIN GEWERKE AS GEW on PROJEKT_AD.PJAprojektnr = GEW.GEWprojektnr and PROJEKT_AD.PJAgewgruppe = GEW.GEWgewgruppe and PROJEKT_AD.PJAgewerknr = GEW.GEWgewerknr) " &
				" LEFT JOIN CODE_POS ON (PROJEKT_AD.PJAarbeiten = CODE_POS.CTPindex AND CODE_POS.CTPcodename = 'ARBEITEN_" & Replace(nLand, "'", "''") & "')) " & gSQLwhere
		Else
			gSQL = "SELECT " & gSQLlimit & " PROJEKT_AD.*, " &
				" AD1.ADsube as AD1sube, AD1.ADemail as AD1email, AD2.ADsube as AD2sube, AD2.ADemail as AD2email, " &
				" PJ.PJkurzzeichen, PJ.PJland, WV.WVgewgruppe, WV.WVarbeiten, GEW.GEWbezeichnung, CODE_POS.* " &
				" FROM (((((( PROJEKT_AD LEFT JOIN ADRESSE AS AD1 ON PROJEKT_AD.PJAadnr = AD1.ADadnr) " &
				" LEFT JOIN ADRESSE AS AD2 on PROJEKT_AD.PJAadnr2 = AD2.ADadnr) " &
				" LEFT JOIN PROJEKT AS PJ on PROJEKT_AD.PJAprojektnr = PJ.PJprojektnr) " &
				" LEFT JOIN WVERTRAG AS WV on PROJEKT_AD.PJAwvnr = WV.WVwvnr) " &
				" LEFT JOIN GEWERKE AS GEW on PROJEKT_AD.PJAprojektnr = GEW.GEWprojektnr and PROJEKT_AD.PJAgewgruppe = GEW.GEWgewgruppe and PROJEKT_AD.PJAgewerknr = GEW.GEWgewerknr) " &
				" LEFT JOIN CODE_POS ON (PROJEKT_AD.PJAarbeiten = CODE_POS.CTPindex AND CODE_POS.CTPcodename = 'ARBEITEN')) " & gSQLwhere
		End If

		If nConnection Is Nothing Then
			Cmd = New OleDb.OleDbCommand(gSQL, gCnn)
		Else
			Cmd = New OleDb.OleDbCommand(gSQL, nConnection)
		End If

		Rds = Cmd.ExecuteReader

		Do While Rds.Read

			I = I + 1

			gPROJEKT_AD = New PROJEKT_AD

			gPROJEKT_AD.PJAprojektnr = CheckDBNull(Rds.Item("PJAprojektnr"), enumObjectType.TYPElng)
			gPROJEKT_AD.PJAadnr = CheckDBNull(Rds.Item("PJAadnr"), enumObjectType.TYPElng)
			gPROJEKT_AD.PJAadnr2 = CheckDBNull(Rds.Item("PJAadnr2"), enumObjectType.TYPElng)
			gPROJEKT_AD.PJAarbeiten = CheckDBNull(Rds.Item("PJAarbeiten"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAarbeitenText = CheckDBNull(Rds.Item("PJAarbeitenText"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAkzdruck = CheckDBNull(Rds.Item("PJAkzdruck"))
			gPROJEKT_AD.PJAkzmail = CheckDBNull(Rds.Item("PJAkzmail"))
			gPROJEKT_AD.PJAkzvtl2 = CheckDBNull(Rds.Item("PJAkzvtl2"))
			gPROJEKT_AD.PJAkzvtl3 = CheckDBNull(Rds.Item("PJAkzvtl3"))
			gPROJEKT_AD.PJAkzqrc = CheckDBNull(Rds.Item("PJAkzqrc"))
			gPROJEKT_AD.PJAbemerkungen = CheckDBNull(Rds.Item("PJAbemerkungen"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAzusatz = CheckDBNull(Rds.Item("PJAzusatz"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAwvnr = CheckDBNull(Rds.Item("PJAwvnr"), enumObjectType.TYPElng)
			gPROJEKT_AD.PJAgruppe = CheckDBNull(Rds.Item("PJAgruppe"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAsort = CheckDBNull(Rds.Item("PJAsort"), enumObjectType.TYPElng)
			gPROJEKT_AD.PJAgewgruppe = CheckDBNull(Rds.Item("PJAgewgruppe"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAgewerknr = CheckDBNull(Rds.Item("PJAgewerknr"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAloek = CheckDBNull(Rds.Item("PJAloek"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAaeda = CheckDBNull(Rds.Item("PJAaeda"), enumObjectType.TYPEdat)
			gPROJEKT_AD.PJAaeuser = CheckDBNull(Rds.Item("PJAaeuser"), enumObjectType.TYPEstr)
			gPROJEKT_AD.PJAerda = CheckDBNull(Rds.Item("PJAerda"), enumObjectType.TYPEdat)
			gPROJEKT_AD.PJAeruser = CheckDBNull(Rds.Item("PJAeruser"), enumObjectType.TYPEstr)
			' ADRESSE is joined twice, so its columns are read through the AD1/AD2 aliases from
			' the query. Because every join is a LEFT JOIN, these underscore fields receive DBNull
			' when no matching row exists, and CheckDBNull is given that value.
			gPROJEKT_AD._ADsube = CheckDBNull(Rds.Item("AD1sube"), enumObjectType.TYPEstr)
			gPROJEKT_AD._ADemail = CheckDBNull(Rds.Item("AD1email"), enumObjectType.TYPEstr)
			gPROJEKT_AD._ADsube2 = CheckDBNull(Rds.Item("AD2sube"), enumObjectType.TYPEstr)
			gPROJEKT_AD._ADemail2 = CheckDBNull(Rds.Item("AD2email"), enumObjectType.TYPEstr)
			gPROJEKT_AD._PJkurzzeichen = CheckDBNull(Rds.Item("PJkurzzeichen"), enumObjectType.TYPEstr)
			gPROJEKT_AD._PJland = CheckDBNull(Rds.Item("PJland"), enumObjectType.TYPEstr)
			gPROJEKT_AD._WVgewgruppe = CheckDBNull(Rds.Item("WVgewgruppe"), enumObjectType.TYPEstr)
			gPROJEKT_AD._WVarbeiten = CheckDBNull(Rds.Item("WVarbeiten"), enumObjectType.TYPEstr)
			gPROJEKT_AD._GEWbezeichnung = CheckDBNull(Rds.Item("GEWbezeichnung"), enumObjectType.TYPEstr)

			' The counter is unique per load, so SortedList.Add cannot hit a duplicate key here.
			lstPROJEKT_AD.Add(I, gPROJEKT_AD)

		Loop

		'Codes schließen
		Rds.Close()

		Exit Sub

Fehler:
		' The error is only shown to the user; the method then returns normally, closing the
		' reader if it is still open.
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT_AD")
		If Rds IsNot Nothing AndAlso Not Rds.IsClosed Then Rds.Close()

	End Sub

	Function Get_PROJEKT_AD(ByVal mPJAprojektnr As Long) As PROJEKT_AD
		'Die Funktion liefert ein PROJEKT_AD-Objekt zurück
		'anhand des Index

		Dim gOb As PROJEKT_AD

		Try
			' The argument is matched against the row-counter keys assigned during the load, so 1
			' returns the first row read. A key that is not present yields Nothing, and any
			' exception from the lookup also ends in Nothing.
			gOb = lstPROJEKT_AD.Item(mPJAprojektnr)
		Catch

			gOb = Nothing

		End Try

		Return gOb

	End Function

	Public Property Count_PROJEKT_AD() As Long
		Get
			' The count reflects the last load; the setter below ignores any value assigned.
			Count_PROJEKT_AD = lstPROJEKT_AD.Count()
		End Get

		Set(ByVal value As Long)
		End Set
	End Property


End Class
