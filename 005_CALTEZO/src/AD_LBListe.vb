Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GCON
Public Class AD_LBListe
	
	''' <summary>
	''' Rows are keyed by a 1-based Long counter in read order, so positions 1 to Count_AD_LB are
	''' filled after a load.
	''' </summary>
	Private lstAD_LB As SortedList
	
	Public Sub New()
		
		MyBase.New()
		lstAD_LB = New SortedList
		
	End Sub
	
	''' <summary>
	''' gSQLlimit goes between SELECT and *, and gSQLwhere goes after the table name. The list is
	''' cleared first, so it holds only the latest load; for example, "TOP 5" and "WHERE ALBadnr =
	''' 3" load at most five records with ALBadnr 3.
	''' </summary>
	Public Sub Load_AD_LB_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
		
		On Error GoTo Err_Load_AD_LB
		
		Dim objAD_LB As AD_LB
		Dim gRecSet As OleDb.OleDbCommand
		Dim gRecReader As OleDb.OleDbDataReader
		Dim gSQLString As String
		Dim lCounter As Long
		
		lstAD_LB.Clear()
		
		gSQLString = "SELECT " & gSQLlimit & " * FROM AD_LB " & gSQLwhere
		
		gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)
		
		gRecReader = gRecSet.ExecuteReader
		
		Do While gRecReader.Read
			lCounter = lCounter + 1
			objAD_LB = New AD_LB
			objAD_LB.ALBadnr = syFunktionen.CheckDBNull(gRecReader.Item("ALBadnr"), enumObjectType.IntType)
			objAD_LB.ALBjahr = syFunktionen.CheckDBNull(gRecReader.Item("ALBjahr"), enumObjectType.StrType)
			objAD_LB.ALBuser = syFunktionen.CheckDBNull(gRecReader.Item("ALBuser"), enumObjectType.StrType)
			' ALBdatum is read as StrType and converted to Date on assignment, which Option Strict
			' Off permits.
			objAD_LB.ALBdatum = syFunktionen.CheckDBNull(gRecReader.Item("ALBdatum"), enumObjectType.StrType)
			objAD_LB.ALBpreis = syFunktionen.CheckDBNull(gRecReader.Item("ALBpreis"), enumObjectType.IntType)
			objAD_LB.ALBtermin = syFunktionen.CheckDBNull(gRecReader.Item("ALBtermin"), enumObjectType.IntType)
			objAD_LB.ALBqualität = syFunktionen.CheckDBNull(gRecReader.Item("ALBqualität"), enumObjectType.IntType)
			objAD_LB.ALBumwelt = syFunktionen.CheckDBNull(gRecReader.Item("ALBumwelt"), enumObjectType.IntType)
			objAD_LB.ALBsicherheit = syFunktionen.CheckDBNull(gRecReader.Item("ALBsicherheit"), enumObjectType.IntType)
			objAD_LB.ALBreklamation = syFunktionen.CheckDBNull(gRecReader.Item("ALBreklamation"), enumObjectType.IntType)
			objAD_LB.ALBrechnung = syFunktionen.CheckDBNull(gRecReader.Item("ALBrechnung"), enumObjectType.IntType)
			objAD_LB.ALBgesamt = syFunktionen.CheckDBNull(gRecReader.Item("ALBgesamt"), enumObjectType.IntType)
			
			lstAD_LB.Add(lCounter, objAD_LB)
			
		Loop 
		
		gRecReader.Close()
		gRecSet.Dispose()
		
		Exit Sub
		
		Err_Load_AD_LB: 
		
		' On error the message is shown first, then the reader and command are released; rows read
		' before the failure remain in the list.
		MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_LB")
		If Not gRecReader Is Nothing Then gRecReader.Close()
		If Not gRecSet Is Nothing Then gRecSet.Dispose()
		
	End Sub
	
	''' <summary>
	''' The argument is the load position, not an ALBadnr value, and a missing position returns
	''' Nothing.
	''' </summary>
	Public Function Get_AD_LB(ByVal mALBadnr As Long) As AD_LB
		
		Try
			Get_AD_LB = CType(lstAD_LB.Item(mALBadnr), AD_LB)
		Catch 
			Get_AD_LB = Nothing
		End Try
		
	End Function
	
	''' <summary>
	''' The setter ignores its value.
	''' </summary>
	Public Property Count_AD_LB() As Long
		Get
			Return lstAD_LB.Count
		End Get
		Set(ByVal Value As Long)
		End Set
	End Property
End Class
