' Loads NLTlog rows, each joined with its address's ADemail, into a SortedList keyed by load
' order, and offers lookup and count over that list. Each load clears the list first, so Get and
' Count reflect only the latest load.
Imports GCON
Imports GCON.syKonstanten

Public Class NLTlogListe

    Private lstNLTlog As New SortedList

    Sub Load_NLTlog_Liste(ByVal gSQLlimit As String,
                             ByVal gSQLwhere As String)
        Dim lnCount As Long
        lstNLTlog.Clear()
        On Error GoTo Err_LoadList
        Dim mNLTlog As NLTlog
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        ' gSQLlimit goes between SELECT and the columns, and gSQLwhere goes after the join, both
        ' as raw SQL. The LEFT JOIN keeps log rows whose NLTadnr has no address, and their ADemail
        ' comes back NULL.
        Dim sSql = "SELECT " & gSQLlimit & " NLTLOG.*, ADRESSE.ADemail " &
            "FROM NLTlog left join ADRESSE on NLTlog.NLTadnr = ADRESSE.ADadnr " & gSQLwhere
        command = New OleDb.OleDbCommand(sSql, gCnn)
        reader = command.ExecuteReader()
        While (reader.Read())
            lnCount = lnCount + 1
            mNLTlog = New NLTlog
            mNLTlog.NLTauto = CStr(syFunktionen.CheckDBNull(reader("NLTauto"), enumObjectType.TypeString))
            mNLTlog.NLTadnr = CLng(syFunktionen.CheckDBNull(reader("NLTadnr"), enumObjectType.TypeLong))
            mNLTlog.NLTaction = CStr(syFunktionen.CheckDBNull(reader("NLTaction"), enumObjectType.TypeString))
            ' Each column passes through CheckDBNull with its expected type before conversion;
            ' NLTtime uses TypeDate, then CDate.
            mNLTlog.NLTtime = CDate(syFunktionen.CheckDBNull(reader("NLTtime"), enumObjectType.TypeDate))
            mNLTlog.NLTdone = CStr(syFunktionen.CheckDBNull(reader("NLTdone"), enumObjectType.TypeString))
            mNLTlog._ADemail = CStr(syFunktionen.CheckDBNull(reader("ADemail"), enumObjectType.TypeString))

            ' Keys are 1, 2, 3 in read order, not address numbers.
            lstNLTlog.Add(lnCount, mNLTlog)
        End While
        reader.Close()
        Exit Sub
' Rows read before the error stay in the list, and the message shows the error number and text.
Err_LoadList:
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Load_NLTlog")
    End Sub

    ''' <summary>
    ''' Although the argument is named after the address number, it is compared with the load-order
    ''' keys, so 2 returns the second row read. A missing key or any exception yields Nothing.
    ''' </summary>
    Function Get_NLTlog(ByVal mNLTadnr As Long) As NLTlog
        Try
            Get_NLTlog = CType(lstNLTlog.Item(mNLTadnr), NLTlog)
        Catch
            Get_NLTlog = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter is empty, so assignments are ignored and the value always equals the list size.
    ''' </summary>
    Public Property Count_NLTlog As Long
        Get
            Return lstNLTlog.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class
