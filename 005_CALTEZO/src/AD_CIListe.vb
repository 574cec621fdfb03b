Imports GCON.syFunktionen
Imports GCON.syKonstanten


Public Class AD_CIListe

    ''' <summary>
    ''' Rows from the last load, keyed by their 1-based position in the result (Long 1, 2, 3 …), not
    ''' by ACIadnr; each load clears it first.
    ''' </summary>
    Dim lstAD_CI As New SortedList

    'eigene Collection-Funktionen
    Public Sub Load_AD_CI_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim Count As Long

        ' Cleared before the error handler is set, so a failed load leaves only the rows read
        ' before the error, or none.
        lstAD_CI.Clear()
        On Error GoTo errLoad_AD_CI

        ' gSQLlimit sits between SELECT and *, and gSQLwhere is appended as is; for example "TOP
        ' 10" and "WHERE ACIadnr = 5" give SELECT TOP 10 * FROM AD_CI WHERE ACIadnr = 5, and two
        ' empty strings load the whole table.
        Dim strSQL As String = "SELECT " & gSQLlimit & " * FROM AD_CI " & gSQLwhere
        Dim myRead As AD_CI
        Dim myCMD As OleDb.OleDbCommand

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        While myDR.Read
            Count = Count + 1
            myRead = New AD_CI
            myRead.ACIadnr = CLng(CheckDBNull(myDR.Item("ACIadnr"), enumObjectType.LngType))
            myRead.ACIart = CStr(CheckDBNull(myDR.Item("ACIart"), enumObjectType.StrType))
            myRead.ACIkontakt = CStr(CheckDBNull(myDR.Item("ACIkontakt"), enumObjectType.StrType))
            myRead.ACIcti = CStr(CheckDBNull(myDR.Item("ACIcti"), enumObjectType.StrType))

            lstAD_CI.Add(Count, myRead)

        End While
        myDR.Close()
        Exit Sub
errLoad_AD_CI:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_CI")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the overload above, but the query runs on the connection passed in instead of gCnn.
    ''' </summary>
    Public Sub Load_AD_CI_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnThread As OleDb.OleDbConnection)
        Dim Count As Long

        lstAD_CI.Clear()
        On Error GoTo errLoad_AD_CI

        Dim strSQL As String = "SELECT " & gSQLlimit & " * FROM AD_CI " & gSQLwhere
        Dim myRead As AD_CI
        Dim myCMD As OleDb.OleDbCommand

        myCMD = New OleDb.OleDbCommand(strSQL, nCnnThread)
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        While myDR.Read
            Count = Count + 1
            myRead = New AD_CI
            myRead.ACIadnr = CLng(CheckDBNull(myDR.Item("ACIadnr"), enumObjectType.LngType))
            myRead.ACIart = CStr(CheckDBNull(myDR.Item("ACIart"), enumObjectType.StrType))
            myRead.ACIkontakt = CStr(CheckDBNull(myDR.Item("ACIkontakt"), enumObjectType.StrType))
            myRead.ACIcti = CStr(CheckDBNull(myDR.Item("ACIcti"), enumObjectType.StrType))

            lstAD_CI.Add(Count, myRead)

        End While
        myDR.Close()
        Exit Sub
errLoad_AD_CI:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_CI")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads only ACIadnr, with gSQLwhere appended as in the loaders above; the other properties of
    ''' each listed object stay Nothing.
    ''' </summary>
    Public Sub Load_AD_CI_ListeTapi(ByVal gSQLwhere As String)
        Dim Count As Long

        lstAD_CI.Clear()
        On Error GoTo errLoad_AD_CI_LIsteTapi

        Dim strSQL As String = "SELECT ACIadnr FROM AD_CI " & gSQLwhere
        Dim myRead As AD_CI
        Dim myCMD As OleDb.OleDbCommand

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        While myDR.Read
            Count = Count + 1
            myRead = New AD_CI
            myRead.ACIadnr = CLng(CheckDBNull(myDR.Item("ACIadnr"), enumObjectType.LngType))

            lstAD_CI.Add(Count, myRead)

        End While
        myDR.Close()
        Exit Sub
errLoad_AD_CI_LIsteTapi:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_CI_LIsteTapi")
        Exit Sub
    End Sub

    ''' <summary>
    ''' The argument is looked up as a position key set by the loaders, so 1 returns the first
    ''' loaded row; a key not in the list, or any exception, gives Nothing.
    ''' </summary>
    Public Function Get_AD_CI(ByVal mACIadnr As Long) As AD_CI
        Try
            Get_AD_CI = CType(lstAD_CI(mACIadnr), AD_CI)
        Catch
            Get_AD_CI = Nothing
        End Try
    End Function

    Public Property Count_AD_CI() As Long
        Get
            ' Number of objects held from the last load.
            Return lstAD_CI.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
