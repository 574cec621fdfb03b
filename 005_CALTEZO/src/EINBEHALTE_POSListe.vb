Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb

''' <summary>
''' Holds the rows of one EINBEHALTE_POS query in memory, keyed by their position in the result, so
''' after a load the keys run from 1 to Count_EINBEHALTE_POS.
''' </summary>
Public Class EINBEHALTE_POSListe
    ''' <summary>
    ''' Each key is the Long counter from Load_EINBEHALTE_POS_Liste; the table's own columns are not
    ''' used as keys.
    ''' </summary>
    Private lstEINBEHALTE_POS As New SortedList

    ''' <summary>
    ''' Builds the statement by joining the two strings as given: gSQLlimit goes between SELECT and
    ''' *, and gSQLwhere follows the table name. With both empty, the text is "SELECT  * FROM
    ''' EINBEHALTE_POS ".
    ''' </summary>
    Public Sub Load_EINBEHALTE_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim maxCounter As Long

        ' The list is emptied before the error handler is active, so a failed query still leaves
        ' an empty list rather than the previous rows.
        lstEINBEHALTE_POS.Clear()
        On Error GoTo Fehlerbehandlung
        Dim neu As EINBEHALTE_POS
        Dim cmd1 As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader


        ' Runs on the shared connection gCnn, which must already be open.
        cmd1 = "SELECT " & gSQLlimit & " * FROM EINBEHALTE_POS " & gSQLwhere
        cmd = New OleDbCommand(cmd1, gCnn)
        rs = cmd.ExecuteReader
        While rs.Read
            maxCounter = maxCounter + 1

            neu = New EINBEHALTE_POS
            neu.EAPeavorlagenr = CheckDBNull(rs("EAPeavorlagenr"), enumObjectType.StrType)
            neu.EAPeanr = CheckDBNull(rs("EAPeanr"), enumObjectType.StrType)
            neu.EAPbezeichnung = CheckDBNull(rs("EAPbezeichnung"), enumObjectType.StrType)
            neu.EAPabzugsart = CheckDBNull(rs("EAPabzugsart"), enumObjectType.StrType)
            ' Percentage, amount and both day counts are read as currency values; the other fields
            ' are read as text or dates.
            neu.EAPprozent = CheckDBNull(rs("EAPprozent"), enumObjectType.CurrType)
            neu.EAPbetrag = CheckDBNull(rs("EAPbetrag"), enumObjectType.CurrType)
            neu.EAPtage = CheckDBNull(rs("EAPtage"), enumObjectType.CurrType)
            neu.EAPtageTR = CheckDBNull(rs("EAPtageTR"), enumObjectType.CurrType)
            neu.EAPbezugsgroesse = CheckDBNull(rs("EAPbezugsgroesse"), enumObjectType.StrType)
            neu.EAPberbastr = CheckDBNull(rs("EAPberbastr"), enumObjectType.StrType)
            neu.EAPberbassr = CheckDBNull(rs("EAPberbassr"), enumObjectType.StrType)
            neu.EAPloek = CheckDBNull(rs("EAPloek"), enumObjectType.StrType)
            neu.EAPaeda = CheckDBNull(rs("EAPaeda"), enumObjectType.DateType)
            neu.EAPaeuser = CheckDBNull(rs("EAPaeuser"), enumObjectType.StrType)
            neu.EAPerda = CheckDBNull(rs("EAPerda"), enumObjectType.DateType)
            neu.EAPeruser = CheckDBNull(rs("EAPeruser"), enumObjectType.StrType)

            ' The first row gets key 1, the second key 2, and so on.
            lstEINBEHALTE_POS.Add(maxCounter, neu)
            neu = Nothing
        End While

        rs.Close()
        rs = Nothing
        cmd = Nothing

        Exit Sub

Fehlerbehandlung:
        ' On an error, rows added before it stay in the list; the reader is closed only if it was
        ' opened.
        If Not rs Is Nothing AndAlso Not rs.IsClosed Then rs.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_EINBEHALTE_POS")
    End Sub

    ''' <summary>
    ''' The argument is matched against the load counter, so 3 returns the third row read, not a row
    ''' whose EAPeavorlagenr is 3. It returns Nothing when there is no such entry.
    ''' </summary>
    Function Get_EINBEHALTE_POS(ByVal mEAPeavorlagenr As Long) As EINBEHALTE_POS
        Try
            Get_EINBEHALTE_POS = lstEINBEHALTE_POS.Item(mEAPeavorlagenr)
        Catch
            Get_EINBEHALTE_POS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Read-only in effect, because the setter discards the value it is given.
    ''' </summary>
    Public Property Count_EINBEHALTE_POS As Long
        Get
            Count_EINBEHALTE_POS = lstEINBEHALTE_POS.Count
        End Get
        Set(value As Long)

        End Set
    End Property

End Class
