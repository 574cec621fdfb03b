Option Strict Off
Option Explicit On

Imports System.Data.OleDb

''' <summary>
''' Holds the contract-unit rows of one query in memory and hands them out by load position, so a
''' caller first runs Load_KVERTRAG_TOP_Liste and then reads rows with Get_KVERTRAG_TOP and
''' Count_KVERTRAG_TOP.
''' </summary>
Public Class KVERTRAG_TOPListe
	
	''' <summary>
	''' Keys are the Long row counters 1, 2, 3 … assigned during loading, so the list keeps the
	''' reader's row order and the values are CALTEZO.KVERTRAG_TOP objects.
	''' </summary>
	Private lstKVERTRAG_TOP As New SortedList
	
    ''' <summary>
    ''' gSQLlimit is placed right after SELECT, for example a TOP clause, and gSQLwhere is appended
    ''' after the FROM part, so it must carry its own WHERE or ORDER BY keyword. xCodePos picks
    ''' which of the two joins, and so which extra columns, is read.
    ''' </summary>
    Public Sub Load_KVERTRAG_TOP_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal xCodePos As Boolean = False)

        Dim lngIndex As Long
        Dim objKVERTRAG_TOP As CALTEZO.KVERTRAG_TOP
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim rdr As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String

        ' The list is emptied before the error handler is armed, so a failed load leaves only the
        ' rows read before the failure.
        lstKVERTRAG_TOP.Clear()

        On Error GoTo ErrExit

        ' Without xCodePos, the contract table is joined to get the three address numbers. With
        ' it, the unit-type code query is joined to get its text columns 3 to 5 instead. All joins
        ' are LEFT joins, so a contract unit with no matching unit, project or code row is still
        ' returned with empty joined fields.
        If xCodePos = False Then
            strSQL = "SELECT " & gSQLlimit & " KVERTRAG_TOP.*, KVERTRAG.KVKadnr, KVERTRAG.KVKadnr2, KVERTRAG.KVKadnr3, TOPS.TOPeinheitenart, TOPS.TOPparifizierung, TOPS.TOPbaulos, TOPS.TOPgeschoss, TOPS.TOPvkISTbrutto, TOPS.TOPvkISTnetto, TOPS.TOPvkPreisbrutto, TOPS.TOPvkPreisnetto, TOPS.TOPnutzflaeche, TOPS.TOPwohnflaeche, TOPS.TOPnutzwert, TOPS.TOPgrundbuchsanteil, TOPS.TOPuegabe, TOPvkbemnetto, TOPvkMODbrutto, TOPvkMODnetto, PROJEKT.PJname, PROJEKT.PJkurzzeichen FROM ((KVERTRAG_TOP LEFT JOIN KVERTRAG on KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr) LEFT JOIN TOPS on KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr AND KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr) LEFT JOIN PROJEKT on KVERTRAG_TOP.KVTprojektnr = PROJEKT.PJprojektnr " & gSQLwhere
        Else
            ' Here TOPS.TOPeinheitenart is matched against CTPindex of the code query, so each row
            ' receives the texts of its own unit type.
            strSQL = "SELECT " & gSQLlimit & " KVERTRAG_TOP.*, TOPS.TOPeinheitenart, TOPS.TOPparifizierung, TOPS.TOPbaulos, TOPS.TOPgeschoss, TOPS.TOPvkISTbrutto, TOPS.TOPvkISTnetto, TOPS.TOPvkPreisbrutto, TOPS.TOPvkPreisnetto, TOPS.TOPnutzflaeche, TOPS.TOPwohnflaeche, TOPS.TOPnutzwert, TOPS.TOPgrundbuchsanteil, TOPS.TOPuegabe, TOPvkbemnetto, TOPvkMODbrutto, TOPvkMODnetto, PROJEKT.PJname, PROJEKT.PJkurzzeichen, [Abfrage CODE_POS EINHEITENART].CTPtxt3, [Abfrage CODE_POS EINHEITENART].CTPtxt4, [Abfrage CODE_POS EINHEITENART].CTPtxt5 FROM ((KVERTRAG_TOP LEFT JOIN TOPS on KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr AND KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr) LEFT JOIN PROJEKT on KVERTRAG_TOP.KVTprojektnr = PROJEKT.PJprojektnr) LEFT JOIN [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex " & gSQLwhere
        End If
			
        ' The command runs on the shared connection GCON.syKonstanten.gCnn, which must already be
        ' open.
        cmd = New System.Data.OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        rdr = cmd.ExecuteReader()

        Do While rdr.Read()
            ' The counter starts at zero by default, so the first row gets key 1, the second key
            ' 2, and so on; these keys are what Get_KVERTRAG_TOP expects.
            lngIndex = lngIndex + 1
            objKVERTRAG_TOP = New CALTEZO.KVERTRAG_TOP
            ' Every column goes through CheckDBNull with its expected type before the cast, so
            ' fields left empty by the LEFT joins are passed through that helper rather than cast
            ' directly.
            objKVERTRAG_TOP.KVTvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTvertragsnr"), GCON.syKonstanten.enumObjectType.LongType))
            objKVERTRAG_TOP.KVTprojektnr = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTprojektnr"), GCON.syKonstanten.enumObjectType.LongType))
            objKVERTRAG_TOP.KVTeinheitennr = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTeinheitennr"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP.KVTmwstproz = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTmwstproz"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP.KVTnetto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTnetto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP.KVTmwst = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTmwst"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP.KVTbrutto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTbrutto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP.KVTloek = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTloek"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP.KVTaeda = CDate(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTaeda"), GCON.syKonstanten.enumObjectType.DateType))
            objKVERTRAG_TOP.KVTaeuser = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTaeuser"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP.KVTerda = CDate(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTerda"), GCON.syKonstanten.enumObjectType.DateType))
            objKVERTRAG_TOP.KVTeruser = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("KVTeruser"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._PJname = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("PJname"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._PJkurzzeichen = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("PJkurzzeichen"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._TOPeinheitenart = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPeinheitenart"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._TOPparifizierung = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPparifizierung"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._TOPbaulos = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPbaulos"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._TOPgeschoss = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPgeschoss"), GCON.syKonstanten.enumObjectType.StrType))
            objKVERTRAG_TOP._TOPvkISTbrutto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkISTbrutto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPvkISTnetto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkISTnetto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPvkPreisbrutto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkPreisbrutto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPvkPreisnetto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkPreisnetto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPvkMODbrutto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkMODbrutto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPvkMODnetto = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkMODnetto"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPnutzflaeche = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPnutzflaeche"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPwohnflaeche = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPwohnflaeche"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPnutzwert = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPnutzwert"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPgrundbuchsanteil = CDec(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPgrundbuchsanteil"), GCON.syKonstanten.enumObjectType.DecType))
            objKVERTRAG_TOP._TOPuegabe = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPuegabe"), GCON.syKonstanten.enumObjectType.LongType))
            objKVERTRAG_TOP._TOPvkbemnetto = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("TOPvkbemnetto"), GCON.syKonstanten.enumObjectType.StrType))
            ' The branch must match the query chosen above: CTPtxt3 to CTPtxt5 exist only in the
            ' xCodePos query, and KVKadnr to KVKadnr3 exist only in the other one. Reading a
            ' column the query lacks raises an error and ends the load in ErrExit.
            If xCodePos = True Then
                objKVERTRAG_TOP._TOPeinheitenart3 = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("CTPtxt3"), GCON.syKonstanten.enumObjectType.StrType))
                objKVERTRAG_TOP._TOPeinheitenart4 = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("CTPtxt4"), GCON.syKonstanten.enumObjectType.StrType))
                objKVERTRAG_TOP._TOPeinheitenart5 = CStr(GCON.syFunktionen.CheckDBNull(rdr.Item("CTPtxt5"), GCON.syKonstanten.enumObjectType.StrType))
            Else
                objKVERTRAG_TOP._KVKadnr = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("KVKadnr"), GCON.syKonstanten.enumObjectType.LongType))
                objKVERTRAG_TOP._KVKadnr2 = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("KVKadnr2"), GCON.syKonstanten.enumObjectType.LongType))
                objKVERTRAG_TOP._KVKadnr3 = CLng(GCON.syFunktionen.CheckDBNull(rdr.Item("KVKadnr3"), GCON.syKonstanten.enumObjectType.LongType))
            End If

            ' The added object is the one created for this row, so each key refers to its own
            ' instance.
            lstKVERTRAG_TOP.Add(lngIndex, objKVERTRAG_TOP)
        Loop
        rdr.Close()

        Exit Sub

ErrExit: 
        ' The reader is closed on the error path as well, so the shared connection is not left
        ' with an open reader.
        If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
        ' The error is only shown to the user, not raised again, so callers learn of a failure
        ' only from a smaller or empty list.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_TOP")

    End Sub
	
	''' <summary>
	''' The argument is used as the list key, meaning the 1-based load position, not a column value.
	''' For example, after loading three rows, passing 2 returns the second row read.
	''' </summary>
	Public Function Get_KVERTRAG_TOP(ByVal mKVTvertragsnr As Long) As CALTEZO.KVERTRAG_TOP
		
		On Error GoTo ErrExit
		
		' The key is a Long, like the stored keys, so the SortedList comparison matches. A
		' position that was not loaded yields Nothing.
		Get_KVERTRAG_TOP = CType(lstKVERTRAG_TOP.Item(mKVTvertragsnr), CALTEZO.KVERTRAG_TOP)
		
		Exit Function
		
ErrExit: 
		
		' Any lookup error is mapped to Nothing, so callers must check for Nothing rather than
		' catch an exception.
		Get_KVERTRAG_TOP = Nothing
		
	End Function
	
	Public Property Count_KVERTRAG_TOP() As Long
		Get
			' After a load, this equals the highest key, so valid positions run from 1 to this
			' count.
			Count_KVERTRAG_TOP = lstKVERTRAG_TOP.Count
		End Get
		Set(ByVal value As Long)
			
		End Set
	End Property
End Class
