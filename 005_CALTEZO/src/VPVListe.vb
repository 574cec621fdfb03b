Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen


''' <summary>
''' Keeps VPV rows from the latest load in a SortedList keyed 1, 2, 3 and so on in read order.
''' </summary>
Public Class VPVListe

    ' Zur Verwaltung der VPV
    Private lstVPV As New SortedList
    Public Sub Load_VPV_Liste(ByVal gSQLlimit As String, gSQLwhere As String)
        Dim n As Long
        Dim cVPV As VPV

        ' Clearing first makes each load replace the list rather than extend it.
        lstVPV.Clear()

        On Error GoTo Fehler

        ' The limit text sits between SELECT and *, and the where text follows FROM VPV.
        Dim strSQL As String = "SELECT " & gSQLlimit & " * FROM VPV " & gSQLwhere

        Dim sqlc As New OleDbCommand(strSQL, gCnn)
        Dim dr As OleDbDataReader = sqlc.ExecuteReader

        Do While dr.Read()
            n = n + 1

            cVPV = New VPV
            cVPV.VPVguid = CheckDBNull(dr("VPVguid"), enumObjectType.StrType)
            cVPV.VPVdatum = CheckDBNull(dr("VPVdatum"), enumObjectType.DateType)
            cVPV.VPVwert = CheckDBNull(dr("VPVwert"), enumObjectType.CurType)

            lstVPV.Add(n, cVPV)
        Loop
        dr.Close()
        Exit Sub

' Rows read before the error remain in the list after the message is shown.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_VPV")
    End Sub
    ''' <summary>
    ''' The key is the row's load position, not VPVguid; a position that is not in the list gives
    ''' Nothing.
    ''' </summary>
    Public Function Get_VPV(ByVal mVPVguid As Long) As VPV
        Try
            Get_VPV = lstVPV.Item(mVPVguid)
        Catch
            Get_VPV = Nothing
        End Try
    End Function
    Public Property Count_VPV As Long
        Get
            Return lstVPV.Count
        End Get
        Set(value As Long)
        End Set
    End Property
End Class
