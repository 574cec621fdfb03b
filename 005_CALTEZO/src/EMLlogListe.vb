Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb

''' <summary>
''' Holds one query's EMLlog rows, keyed by load order starting at 1.
''' </summary>
Public Class EMLlogListe
    Private lstEMLlog As New SortedList

    ''' <summary>
    ''' Uses the connection passed in, not gCnn, and selects only EMLlog's columns. For example,
    ''' "TOP 5" and "WHERE EMLfolder = 'x'" produce "SELECT TOP 5 EMLlog.* FROM EMLlog WHERE
    ''' EMLfolder = 'x'".
    ''' </summary>
    Public Sub Load_EMLlog_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnthread As OleDbConnection)
        Dim maxCounter As Long

        lstEMLlog.Clear()
        On Error GoTo Fehlerbehandlung
        Dim neu As EMLlog
        Dim cmd1 As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader


        cmd1 = "SELECT " & gSQLlimit & " EMLlog.* FROM EMLlog " & gSQLwhere
        cmd = New OleDbCommand(cmd1, nCnnthread)
        rs = cmd.ExecuteReader
        While rs.Read
            maxCounter = maxCounter + 1

            neu = New EMLlog

            neu.EMLid = CheckDBNull(rs("EMLid"), enumObjectType.StrType)
            ' The _USF properties are not filled here, so listed rows carry no folder-join data.
            neu.EMLprojektnr = CheckDBNull(rs("EMLprojektnr"), enumObjectType.StrType)
            neu.EMLfolder = CheckDBNull(rs("EMLfolder"), enumObjectType.StrType)
            neu.EMLgfnummer = CheckDBNull(rs("EMLgfnummer"), enumObjectType.StrType)

            lstEMLlog.Add(maxCounter, neu)
            neu = Nothing

        End While

        rs.Close()
        rs = Nothing
        cmd = Nothing

        Exit Sub

Fehlerbehandlung:
        ' Rows read before the error stay in the list.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_EMLlog")
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
    End Sub

    ''' <summary>
    ''' The key is the load position, so 1 returns the first row read, not a row whose EMLid is 1.
    ''' </summary>
    Function Get_EMLlog(ByVal mEMLid As Long) As EMLlog
        Try
            Get_EMLlog = lstEMLlog.Item(mEMLid)
        Catch
            Get_EMLlog = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter discards any assigned value.
    ''' </summary>
    Public Property Count_EMLlog As Long
        Get
            Count_EMLlog = lstEMLlog.Count
        End Get
        Set(value As Long)

        End Set
    End Property

End Class
