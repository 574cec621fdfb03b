''' <summary>
''' Loads template rows from the database into an in-memory sorted list and hands them out by
''' position. Load_GFALL_VORLAGE_Liste must run first: it empties the list, runs one joined query
''' and stores one GFALL_VORLAGE object per row under a running counter. Get_GFALL_VORLAGE and
''' Count_GFALL_VORLAGE then read that shared list, so their results reflect only the most recent
''' load.
''' </summary>
Public Class GFALL_VORLAGEListe
	''' <summary>
	''' Keys are Long counters 1..n in query row order, not template numbers.
	''' </summary>
	Private lstGFALL_VORLAGE As New SortedList()

    ''' <summary>
    ''' gSQLlimit is inserted right after SELECT, for example "TOP 10", and gSQLwhere is appended
    ''' after the last join, so it can carry WHERE and ORDER BY text; both are used verbatim.
    ''' </summary>
    Public Sub Load_GFALL_VORLAGE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lCounter As Long
		' Clearing first means a load that fails partway leaves only the rows read before the
		' error.
		lstGFALL_VORLAGE.Clear()
        Dim gCmd As OleDb.OleDbCommand
		Dim aGFALL_VORLAGE As GFALL_VORLAGE
		Dim gDataReader As OleDb.OleDbDataReader
		Dim SQL As String

		On Error GoTo ErrorHandler
		SQL = String.Format("SELECT {0} GFALL_VORLAGE.*, GFALL_VORLAGE_AKT.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen ", gSQLlimit)
        ' Left joins keep templates that have no matching AKT or project row; the joined columns
        ' then arrive as DBNull.
        SQL &= "FROM GFALL_VORLAGE LEFT JOIN GFALL_VORLAGE_AKT on GFALL_VORLAGE.GVLgfvorlagenr = GFALL_VORLAGE_AKT.GVAgfvorlagenr "
        SQL &= String.Format("LEFT JOIN PROJEKT on GFALL_VORLAGE.GVLprojektnr = PROJEKT.PJprojektnr {0}", gSQLwhere)

		gCmd = New OleDb.OleDbCommand(SQL, GCON.syKonstanten.gCnn)
		gDataReader = gCmd.ExecuteReader()
        While gDataReader.Read()
			lCounter += 1
			aGFALL_VORLAGE = New GFALL_VORLAGE()

			' Each column is converted by CheckDBNull according to the type code matching the
			' target field.
			aGFALL_VORLAGE.GVLgfvorlagenr = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLgfvorlagenr"), GCON.syKonstanten.enumObjectType.cTypeLong)
			aGFALL_VORLAGE.GVLsort = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLsort"), GCON.syKonstanten.enumObjectType.cTypeString)
			aGFALL_VORLAGE.GVLbezeichnung = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLbezeichnung"), GCON.syKonstanten.enumObjectType.cTypeString)
			aGFALL_VORLAGE.GVLbemerkung = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLbemerkung"), GCON.syKonstanten.enumObjectType.cTypeString)
			aGFALL_VORLAGE.GVLjournal = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLjournal"), GCON.syKonstanten.enumObjectType.cTypeBoolean)
			aGFALL_VORLAGE.GVLwvtage = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLwvtage"), GCON.syKonstanten.enumObjectType.cTypeLong)
			aGFALL_VORLAGE.GVLkzprog = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLkzprog"), GCON.syKonstanten.enumObjectType.cTypeBoolean)
			aGFALL_VORLAGE.GVLkategorie = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLkategorie"), GCON.syKonstanten.enumObjectType.cTypeString)
            aGFALL_VORLAGE.GVLbereich = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLbereich"), GCON.syKonstanten.enumObjectType.cTypeString)
            aGFALL_VORLAGE.GVLprojektnr = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLprojektnr"), GCON.syKonstanten.enumObjectType.cTypeLong)
			aGFALL_VORLAGE.GVLloek = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLloek"), GCON.syKonstanten.enumObjectType.cTypeString)
			aGFALL_VORLAGE.GVLaeda = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLaeda"), GCON.syKonstanten.enumObjectType.cTypeDate)
			aGFALL_VORLAGE.GVLaeuser = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLaeuser"), GCON.syKonstanten.enumObjectType.cTypeString)
			aGFALL_VORLAGE.GVLerda = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLerda"), GCON.syKonstanten.enumObjectType.cTypeDate)
			aGFALL_VORLAGE.GVLeruser = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVLeruser"), GCON.syKonstanten.enumObjectType.cTypeString)
            ' Columns from the joined tables are written to the underscore-prefixed fields.
            aGFALL_VORLAGE._GVAart = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVAart"), GCON.syKonstanten.enumObjectType.cTypeString)
            aGFALL_VORLAGE._GVAvorlagedok = GCON.syFunktionen.CheckDBNull(gDataReader.Item("GVAvorlagedok"), GCON.syKonstanten.enumObjectType.cTypeString)
            aGFALL_VORLAGE._PJname = GCON.syFunktionen.CheckDBNull(gDataReader.Item("PJname"), GCON.syKonstanten.enumObjectType.cTypeString)
            aGFALL_VORLAGE._PJkurzzeichen = GCON.syFunktionen.CheckDBNull(gDataReader.Item("PJkurzzeichen"), GCON.syKonstanten.enumObjectType.cTypeString)
            ' The first row gets key 1 and the second key 2, so the order of the query rows
            ' decides each key.
            lstGFALL_VORLAGE.Add(lCounter, aGFALL_VORLAGE)
        End While
		gDataReader.Close()
		Exit Sub

ErrorHandler:
		' The reader is still Nothing if the error came before ExecuteReader returned, hence the
		' check before closing.
		If Not gDataReader Is Nothing AndAlso Not gDataReader.IsClosed Then gDataReader.Close()
		MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_VORLAGE")
	End Sub

	''' <summary>
	''' Looks up by the counter key assigned during loading; a missing key yields Nothing, and a
	''' lookup that throws also returns Nothing.
	''' </summary>
	Public Function Get_GFALL_VORLAGE(ByVal mGVLgfvorlagenr As Long) As GFALL_VORLAGE
		Try
			Return lstGFALL_VORLAGE.Item(mGVLgfvorlagenr)
		Catch
			Return Nothing
		End Try
	End Function

	Public Property Count_GFALL_VORLAGE() As Long
		Get
			' Number of rows stored by the last load.
			Return lstGFALL_VORLAGE.Count
		End Get
		Set(ByVal value As Long)
		End Set
	End Property
End Class
