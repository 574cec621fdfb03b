Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ORTListe
    ''' <summary>
    ''' Entries are keyed by their 1-based load position, not by land or plz.
    ''' </summary>
    Private lstORT As New SortedList
    Public Sub Load_ORT_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim syCount As Long
        Dim sySatz As OleDb.OleDbDataReader
        Dim syCmd As OleDb.OleDbCommand
        Dim syStmt As String
        Dim syORT As ORT
        ' Clearing before loading means each call replaces the previous contents. If an error
        ' occurs partway through, the rows read before it stay in the list.
        lstORT.Clear()
        On Error GoTo syErr
        ' Both arguments are pasted into the SQL as raw text. For example, "TOP 10" and "WHERE
        ' ORTland = 'D'" produce SELECT TOP 10 * FROM ORT WHERE ORTland = 'D'.
        syStmt = "SELECT " & gSQLlimit & " * FROM ORT " & gSQLwhere
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        sySatz = syCmd.ExecuteReader()
        While sySatz.Read()
            syCount += 1
            syORT = New ORT
            syORT.ORTland = CheckDBNull(sySatz("ORTland"), enumObjectType.objString)
            syORT.ORTplz = CheckDBNull(sySatz("ORTplz"), enumObjectType.objString)
            syORT.ORTort = CheckDBNull(sySatz("ORTort"), enumObjectType.objString)
            ' syCount gives keys 1, 2, 3 in reader order, so the SortedList keeps the query's row
            ' order.
            lstORT.Add(syCount, syORT)
        End While
        sySatz.Close()
        Exit Sub
syErr:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ORT")
    End Sub
    ''' <summary>
    ''' The argument is looked up as a load-position key. A missing key or a failed lookup yields
    ''' Nothing.
    ''' </summary>
    Public Function Get_ORT(ByVal mORTland As Long) As CALTEZO.ORT
        Dim syORT As CALTEZO.ORT
        Try
            syORT = lstORT.Item(mORTland)
        Catch
            syORT = Nothing
        End Try

        Return syORT
    End Function
    Public Property Count_ORT As Long
        Get
            Return lstORT.Count
        End Get
        Set(value As Long)

        End Set
    End Property
End Class
