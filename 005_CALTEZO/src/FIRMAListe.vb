Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class FIRMAListe
    ''' <summary>
    ''' Holds the rows from the last load, keyed by their 1-based read position (Int64), so entries
    ''' stay in read order.
    ''' </summary>
    Private lstFIRMA As New SortedList
	Public Sub Load_FIRMA_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim mCountU As Int64
		Dim aFIRMA As FIRMA
		Dim CMD As OleDb.OleDbCommand
		Dim DR As OleDb.OleDbDataReader
		Dim qry As String

		' Clears before the query runs, so a failed load leaves only the rows read before the
		' error.
		lstFIRMA.Clear()

		On Error GoTo L0

		' With gSQLlimit "TOP 5" and gSQLwhere "ORDER BY FIRname1", this yields "SELECT TOP 5 *
		' FROM FIRMA ORDER BY FIRname1".
		qry = "SELECT " & gSQLlimit & " * FROM FIRMA " & gSQLwhere

		CMD = New OleDb.OleDbCommand(qry, gCnnM)
		DR = CMD.ExecuteReader
		
		Do While DR.Read
			' Starts at zero, so the first row gets key 1 and the last gets the row count.
			mCountU += 1
			aFIRMA = New FIRMA
			aFIRMA.FIRRid = CheckDBNull(DR.Item("FIRRid"), enumObjectType.cInt64)
			aFIRMA.FIRname1 = CheckDBNull(DR.Item("FIRname1"), enumObjectType.cStr)
			aFIRMA.FIRname2 = CheckDBNull(DR.Item("FIRname2"), enumObjectType.cStr)
			aFIRMA.FIRland = CheckDBNull(DR.Item("FIRland"), enumObjectType.cStr)
			aFIRMA.FIRplz = CheckDBNull(DR.Item("FIRplz"), enumObjectType.cStr)
			aFIRMA.FIRort = CheckDBNull(DR.Item("FIRort"), enumObjectType.cStr)
			aFIRMA.FIRuidnr = CheckDBNull(DR.Item("FIRuidnr"), enumObjectType.cStr)
			aFIRMA.FIRdir_db = CheckDBNull(DR.Item("FIRdir_db"), enumObjectType.cStr)
			aFIRMA.FIRdir_dokvl = CheckDBNull(DR.Item("FIRdir_dokvl"), enumObjectType.cStr)
			aFIRMA.FIRdir_dokabl = CheckDBNull(DR.Item("FIRdir_dokabl"), enumObjectType.cStr)
			aFIRMA.FIRloek = CheckDBNull(DR.Item("FIRloek"), enumObjectType.cStr)
			aFIRMA.FIRaeda = CheckDBNull(DR.Item("FIRaeda"), enumObjectType.cDate)
			aFIRMA.FIRaeuser = CheckDBNull(DR.Item("FIRaeuser"), enumObjectType.cStr)
			aFIRMA.FIRerda = CheckDBNull(DR.Item("FIRerda"), enumObjectType.cDate)
			aFIRMA.FIReruser = CheckDBNull(DR.Item("FIReruser"), enumObjectType.cStr)
			aFIRMA.FIRsql = CheckDBNull(DR.Item("FIRsql"), enumObjectType.cStr)
			aFIRMA.FIRsqlsvr = CheckDBNull(DR.Item("FIRsqlsvr"), enumObjectType.cStr)

			lstFIRMA.Add(mCountU, aFIRMA)
		Loop
		DR.Close()

		Exit Sub
L0:
        ' DR is still Nothing if the command failed before executing, hence the check. The error
        ' is shown and not rethrown.
        If Not DR Is Nothing AndAlso Not DR.IsClosed Then DR.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_FIRMA")
    End Sub
    Public Function Get_FIRMA(ByVal mFIRRid As Int64) As FIRMA
		Try
			' Looks up by key, which is a read position from Load_FIRMA_Liste; a missing key
			' yields Nothing.
			Get_FIRMA = CType(lstFIRMA(mFIRRid), FIRMA)
		Catch
			Get_FIRMA = Nothing
		End Try
	End Function
    ''' <summary>
    ''' The setter ignores its value; the count always reflects the loaded rows.
    ''' </summary>
    Public Property Count_FIRMA() As Int64
        Get
            Count_FIRMA = lstFIRMA.Count
        End Get
        Set(ByVal Value As Int64)
        End Set
    End Property
End Class
