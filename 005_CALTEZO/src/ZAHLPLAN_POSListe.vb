Option Strict Off
Option Explicit On

''' <summary>
''' Holds the ZAHLPLAN_POS objects from one query, keyed by their one-based position in the result
''' set rather than by any column value.
''' </summary>
Public Class ZAHLPLAN_POSListe
	
	''' <summary>
	''' Keys are boxed Long counters 1..n, assigned in read order, so the sorted order of the list
	''' equals the order in which the query returned the rows.
	''' </summary>
	Private lstZAHLPLAN_POS As System.Collections.SortedList
	
	Public Sub New()
		lstZAHLPLAN_POS = New System.Collections.SortedList
	End Sub
	
	Public Sub Load_ZAHLPLAN_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
		Dim mobjZAHLPLAN_POS As ZAHLPLAN_POS
		Dim gSQLstring As String
		Dim mCmd As System.Data.OleDb.OleDbCommand
		Dim mDR As System.Data.OleDb.OleDbDataReader
		Dim lngAnzSaetze As Long
		
		' The list is cleared before the query runs, so after a failed load it holds only the rows
		' read before the error, or none.
		lstZAHLPLAN_POS.Clear()
		On Error GoTo SQLerror
		
        ' gSQLlimit is placed directly after SELECT and gSQLwhere after the join, so gSQLwhere
        ' must bring its own WHERE or ORDER BY keyword. The LEFT JOIN keeps positions that have no
        ' matching ZAHLPLAN row; for those, ZPKland and ZPKgrundlage arrive as DBNull and are
        ' mapped by CheckDBNull.
        gSQLstring = "SELECT " & gSQLlimit & " ZAHLPLAN_POS.*, ZAHLPLAN.ZPKland, ZAHLPLAN.ZPKgrundlage FROM ZAHLPLAN_POS LEFT JOIN ZAHLPLAN on ZAHLPLAN_POS.ZPPzpname = ZAHLPLAN.ZPKzpname " & gSQLwhere
		mCmd = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
		mDR = mCmd.ExecuteReader
		While mDR.Read
			lngAnzSaetze = lngAnzSaetze + 1
			
			mobjZAHLPLAN_POS = New ZAHLPLAN_POS
			
			mobjZAHLPLAN_POS.ZPPzpname = GCON.syFunktionen.CheckDBNull(mDR("ZPPzpname"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS.ZPPposnr = GCON.syFunktionen.CheckDBNull(mDR("ZPPposnr"), GCON.syKonstanten.enumObjectType.eLong)
			mobjZAHLPLAN_POS.ZPPbezeichnung = GCON.syFunktionen.CheckDBNull(mDR("ZPPbezeichnung"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS.ZPPzahlungstermin = GCON.syFunktionen.CheckDBNull(mDR("ZPPzahlungstermin"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS.ZPPanteil = GCON.syFunktionen.CheckDBNull(mDR("ZPPanteil"), GCON.syKonstanten.enumObjectType.cCurrency)
			mobjZAHLPLAN_POS.ZPPmwst = GCON.syFunktionen.CheckDBNull(mDR("ZPPmwst"), GCON.syKonstanten.enumObjectType.eInteger)
			mobjZAHLPLAN_POS.ZPPeinbehalt = GCON.syFunktionen.CheckDBNull(mDR("ZPPeinbehalt"), GCON.syKonstanten.enumObjectType.cCurrency)
			mobjZAHLPLAN_POS.ZPPloek = GCON.syFunktionen.CheckDBNull(mDR("ZPPloek"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS.ZPPaeda = GCON.syFunktionen.CheckDBNull(mDR("ZPPaeda"), GCON.syKonstanten.enumObjectType.DATE)
			mobjZAHLPLAN_POS.ZPPaeuser = GCON.syFunktionen.CheckDBNull(mDR("ZPPaeuser"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS.ZPPerda = GCON.syFunktionen.CheckDBNull(mDR("ZPPerda"), GCON.syKonstanten.enumObjectType.DATE)
			mobjZAHLPLAN_POS.ZPPeruser = GCON.syFunktionen.CheckDBNull(mDR("ZPPeruser"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS._ZPKland = GCON.syFunktionen.CheckDBNull(mDR("ZPKland"), GCON.syKonstanten.enumObjectType.CHARACTER)
			mobjZAHLPLAN_POS._ZPKgrundlage = GCON.syFunktionen.CheckDBNull(mDR("ZPKgrundlage"), GCON.syKonstanten.enumObjectType.CHARACTER)
			
			' The running counter is the key, not ZPPposnr; for example, the third row read gets
			' key 3 whatever its position number is.
			Call lstZAHLPLAN_POS.Add(lngAnzSaetze, mobjZAHLPLAN_POS)
		End While
		mDR.Close()
		Exit Sub
		
SQLerror: 
		' Failures are reported only through a message box, so the caller gets no exception and
		' can only see the result through Count_ZAHLPLAN_POS.
		If Not mDR Is Nothing AndAlso Not mDR.IsClosed Then mDR.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZAHLPLAN_POS")
	End Sub
	
	''' <summary>
	''' The argument is the running key from the last load (1 for the first row read), not a payment
	''' plan name. A key that is not in the list yields Nothing, and any lookup error is also turned
	''' into Nothing.
	''' </summary>
	Public Function Get_ZAHLPLAN_POS(ByVal mZPPzpname As Long) As ZAHLPLAN_POS
		On Error GoTo Err_Get_ZAHLPLAN_POS
		
		Get_ZAHLPLAN_POS = lstZAHLPLAN_POS.Item(mZPPzpname)
		
		Exit Function
		
Err_Get_ZAHLPLAN_POS: 
		Get_ZAHLPLAN_POS = Nothing
		
	End Function
	
	Public Property Count_ZAHLPLAN_POS As Long
		Get
			Count_ZAHLPLAN_POS = lstZAHLPLAN_POS.Count
		End Get
		Set(ByVal value As Long)
			
		End Set
	End Property
End Class
