' Loads FEHLER rows into a sorted list keyed by load position, using caller-supplied SQL
' fragments, and returns entries by that position or the count. Load_FEHLER_Liste must run first;
' it clears the list before reading.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class FEHLERListe
    Private lstFEHLER As New SortedList

    Public Sub Load_FEHLER_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim _FEHLER As FEHLER
        Dim rstLst As OleDb.OleDbCommand
        Dim rstREDA As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim z As Long

        lstFEHLER.Clear()

        On Error GoTo Fehler_FEHLER

        ' gSQLlimit goes right after SELECT and gSQLwhere after the table name, so they control
        ' row count, filter and order.
        strSQL = "SELECT " & gSQLlimit & " * FROM FEHLER " & gSQLwhere
        rstLst = New OleDb.OleDbCommand(strSQL, gCnn)
        rstREDA = rstLst.ExecuteReader

        'zaehle Datensätze 
        While rstREDA.Read
            z += 1
            _FEHLER = New FEHLER
            _FEHLER.ERRid = CheckDBNull(rstREDA.Item("ERRid"), enumObjectType.TypeLong)
            _FEHLER.ERRtext = CheckDBNull(rstREDA.Item("ERRtext"), enumObjectType.TypeString)
            lstFEHLER.Add(z, _FEHLER)
        End While

        rstREDA.Close()
        Exit Sub

Fehler_FEHLER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_FEHLER")
    End Sub

    ''' <summary>
    ''' Although the parameter is named mERRid, the lookup key is the 1-based load position stored
    ''' as z, so with ids 10 and 20 loaded, 1 returns id 10.
    ''' </summary>
    Public Function Get_FEHLER(ByVal mERRid As Long) As FEHLER
        Try
            Get_FEHLER = lstFEHLER(mERRid)
        Catch
            Get_FEHLER = Nothing
        End Try
    End Function

    Public Property Count_FEHLER() As Long
        Get
            Count_FEHLER = lstFEHLER.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
