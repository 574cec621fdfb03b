Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZVPV
    Public Property Guid As String
    Public Property Value As Double
    Public Property Priceindex As String
    Public Property Datex As Date
End Class
''' <summary>
''' Holds ZVPV rows from the latest load in a SortedList keyed by their 1-based read order.
''' </summary>
Public Class ZVPVListe

    ' Zur Verwaltung der ZVPV
    Private lstZVPV As New SortedList
    Public Sub Load_ZVPV_Liste(ByVal gSQLlimit As String, gSQLwhere As String)
        Dim n As Long
        Dim cZVPV As ZVPV

        ' Each load replaces the earlier contents instead of adding to them.
        lstZVPV.Clear()

        On Error GoTo Fehler

        ' gSQLlimit goes between SELECT and *, and gSQLwhere goes after the table name, both
        ' inserted verbatim.
        Dim strSQL As String = "SELECT " & gSQLlimit & " * FROM ZVPV " & gSQLwhere

        Dim sqlc As New OleDbCommand(strSQL, gCnn)
        Dim dr As OleDbDataReader = sqlc.ExecuteReader

        ' The n-th row read gets key n, so three rows give keys 1, 2 and 3.
        Do While dr.Read()
            n = n + 1

            cZVPV = New ZVPV
            cZVPV.Guid = CheckDBNull(dr("Guid"), enumObjectType.StrType)         ' StrType
            cZVPV.Value = CheckDBNull(dr("Value"), enumObjectType.DblType)        ' DblType
            cZVPV.Priceindex = CheckDBNull(dr("Priceindex"), enumObjectType.StrType)        ' StrType
            cZVPV.Datex = CheckDBNull(dr("Date"), enumObjectType.DateType)       ' DateType

            lstZVPV.Add(n, cZVPV)
        Loop
        dr.Close()
        Exit Sub

' Rows added before a failure stay in the list.
Fehler:
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_ZVPV")
    End Sub
    ''' <summary>
    ''' Looks up by load position, not by the Guid column; a position that is not in the list yields
    ''' Nothing.
    ''' </summary>
    Public Function Get_ZVPV(ByVal mGuid As Long) As ZVPV
        Try
            Get_ZVPV = lstZVPV.Item(mGuid)
        Catch
            Get_ZVPV = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Assignments are ignored; reads return the current list count.
    ''' </summary>
    Public Property Count_ZVPV As Long
        Get
            Return lstZVPV.Count
        End Get
        Set(value As Long)
        End Set
    End Property
End Class
