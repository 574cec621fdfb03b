' Loads WWW_LOG rows chosen by caller-supplied SQL fragments into an in-memory SortedList and
' hands them out one at a time. Load_WWW_LOG_Liste has to run first, because Get_WWW_LOG and
' Count_WWW_LOG only look at what the last load put into the list.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WWW_LOGListe

    ''' <summary>
    ''' Keys are the zero-based positions in which rows were read, and values are WWW_LOG objects.
    ''' </summary>
    Private lstWWW_LOG As New SortedList

    Public Sub New()
    End Sub

    Public Sub Load_WWW_LOG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        'Selektierte Datensätze aus Tabelle lesen

        lstWWW_LOG.Clear()

        Dim mWWW_LOG As WWW_LOG
        Dim cmd As OleDbCommand
        Dim DataRead As OleDbDataReader
        Dim nZaehler As Long

        Try
            Dim stSql As String
            ' gSQLlimit goes between SELECT and *, and gSQLwhere is appended unchanged after the
            ' table name, so it must carry its own WHERE or ORDER BY keywords. With both empty,
            ' the statement reads SELECT  * FROM WWW_LOG and returns the whole table.
            stSql = "SELECT " & gSQLlimit & " * FROM WWW_LOG " & gSQLwhere

            cmd = New OleDbCommand(stSql, gCnn)
            DataRead = cmd.ExecuteReader()

            Do While DataRead.Read()
                mWWW_LOG = New WWW_LOG()
                mWWW_LOG.WLprojektnr = CheckDBNull(DataRead!WLprojektnr, enumObjectType.LongType)
                mWWW_LOG.WLeinheitennr = CheckDBNull(DataRead!WLeinheitennr, enumObjectType.StringType)
                mWWW_LOG.WLportal = CheckDBNull(DataRead!WLportal, enumObjectType.StringType)
                mWWW_LOG.WLaktion = CheckDBNull(DataRead!WLaktion, enumObjectType.StringType)
                ' nZaehler starts at 0 on every call, so the first row gets key 0, the second key
                ' 1, and so on.
                lstWWW_LOG.Add(nZaehler, mWWW_LOG)
                nZaehler = nZaehler + 1
            Loop
            DataRead.Close()

        Catch ex As Exception
            ' After an error the list keeps the rows added before the failure.
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Fehler in Load_WWW_LOG")
        End Try
    End Sub

    Public Function Get_WWW_LOG(ByVal mWLprojektnr As Long) As WWW_LOG
        'Einen Satz mit Suchschlüssel aus der Liste lesen
        Try
            ' Looks the argument up among the load-position keys (0, 1, 2, ...), so passing 2
            ' returns the third row read. A key that isn't in the list, or any lookup error, gives
            ' Nothing.
            Get_WWW_LOG = CType(lstWWW_LOG.Item(mWLprojektnr), WWW_LOG)
        Catch
            Get_WWW_LOG = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter ignores its value; the count changes only through loading.
    ''' </summary>
    Public Property Count_WWW_LOG() As Long
        'Anzahl Objekte in der Liste
        Get
            Count_WWW_LOG = lstWWW_LOG.Count()
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
