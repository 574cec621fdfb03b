Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Keeps WCODE rows from the latest load in a SortedList keyed by 1-based read order.
''' </summary>
Public Class WCODEListe

    ' Zur Verwaltung der Währungen
    Private lstWCODE As New SortedList
    Public Sub Load_WCODE_Liste(ByVal gSQLlimit As String, gSQLwhere As String)
        Dim n As Long
        Dim cWCODE As WCODE

        ' Each load replaces the earlier contents.
        lstWCODE.Clear()

        On Error GoTo Fehler

        ' gSQLlimit is placed between SELECT and *, and gSQLwhere after the table name, both
        ' verbatim.
        Dim strSQL As String = "SELECT " & gSQLlimit & " * FROM WCODE " & gSQLwhere

        Dim sqlc As New OleDbCommand(strSQL, gCnn)
        Dim dr As OleDbDataReader = sqlc.ExecuteReader

        Do While dr.Read()
            n = n + 1

            cWCODE = New WCODE
            cWCODE.WCDwcode = CheckDBNull(dr("WCDwcode"), enumObjectType.StrType)
            ' WCDdatum is read with the string type tag, unlike WCDaeda and WCDerda, which use the
            ' date tag.
            cWCODE.WCDdatum = CheckDBNull(dr("WCDdatum"), enumObjectType.StrType)
            cWCODE.WCDwkurs = CheckDBNull(dr("WCDwkurs"), enumObjectType.CurType)
            cWCODE.WCDwkurs1 = CheckDBNull(dr("WCDwkurs1"), enumObjectType.CurType)
            cWCODE.WCDaeda = CheckDBNull(dr("WCDaeda"), enumObjectType.DateType)
            cWCODE.WCDaeuser = CheckDBNull(dr("WCDaeuser"), enumObjectType.StrType)
            cWCODE.WCDerda = CheckDBNull(dr("WCDerda"), enumObjectType.DateType)
            cWCODE.WCDeruser = CheckDBNull(dr("WCDeruser"), enumObjectType.StrType)

            ' Row n becomes key n, so with five rows the keys run from 1 to 5.
            lstWCODE.Add(n, cWCODE)
        Loop
        dr.Close()
        Exit Sub

' On failure the reader is closed if it is still open, and rows already added stay in the list.
Fehler:
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_WCODE")
    End Sub
    ''' <summary>
    ''' Looks up by load position, not by the WCDwcode value; a key that is not in the list gives
    ''' Nothing.
    ''' </summary>
    Public Function Get_WCODE(ByVal mWCDwcode As Long) As WCODE
        Try
            Get_WCODE = lstWCODE.Item(mWCDwcode)
        Catch
            Get_WCODE = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The setter does nothing; reads report the current count.
    ''' </summary>
    Public Property Count_WCODE As Long
        Get
            Return lstWCODE.Count
        End Get
        Set(value As Long)
        End Set
    End Property
End Class
