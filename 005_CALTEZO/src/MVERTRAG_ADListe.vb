' Loads MVERTRAG_AD rows, each joined with its ADRESSE entry, into an in-memory SortedList of
' MVERTRAG_AD objects keyed by load order, and offers lookup and count over that list. Load must
' run before Get or Count return anything, and each load clears what the previous one held.
Imports GCON
Imports GCON.syKonstanten

Public Class MVERTRAG_ADListe

    Private lstMVERTRAG_AD As New SortedList

    ''' <summary>
    ''' gSQLlimit is inserted between SELECT and the column list, and gSQLwhere is appended after
    ''' the join, so callers pass filtering and ordering as raw SQL. The LEFT JOIN keeps contract
    ''' rows that have no matching address.
    ''' </summary>
    Sub Load_MVERTRAG_AD_Liste(ByVal gSQLlimit As String,
                             ByVal gSQLwhere As String)
        Dim lnCount As Long
        lstMVERTRAG_AD.Clear()
        On Error GoTo Err_LoadList
        Dim mMVERTRAG_AD As MVERTRAG_AD
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader = Nothing
        Dim sSql = "SELECT " & gSQLlimit & " MVERTRAG_AD.*, ADRESSE.ADsube as AD1sube " &
                    " FROM MVERTRAG_AD LEFT JOIN ADRESSE ON " &
                    "MVERTRAG_AD.MVAadnr = ADRESSE.ADadnr " & gSQLwhere
        command = New OleDb.OleDbCommand(sSql, gCnn)
        reader = command.ExecuteReader()
        While (reader.Read())
            ' Keys run 1, 2, 3 in read order, so three rows are stored under keys 1 to 3 whatever
            ' their contract numbers are.
            lnCount = lnCount + 1
            mMVERTRAG_AD = New MVERTRAG_AD
            mMVERTRAG_AD.MVAvertragsnr = CLng(syFunktionen.CheckDBNull(reader("MVAvertragsnr"), enumObjectType.TypeLong))
            mMVERTRAG_AD.MVAadnr = CLng(syFunktionen.CheckDBNull(reader("MVAadnr"), enumObjectType.TypeLong))
            mMVERTRAG_AD._ADsubeU = CStr(syFunktionen.CheckDBNull(reader("AD1sube"), enumObjectType.TypeString))
            lstMVERTRAG_AD.Add(lnCount, mMVERTRAG_AD)
        End While
        reader.Close()
        Exit Sub
Err_LoadList:
        ' Rows read before the error stay in the list. Closing a reader that is still open frees
        ' gCnn for later commands.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Load_MVERTRAG_AD")
    End Sub

    ''' <summary>
    ''' The argument is compared with the load-order keys, so 2 returns the second row read. A
    ''' missing key or any exception during lookup yields Nothing.
    ''' </summary>
    Function Get_MVERTRAG_AD(ByVal mMVAvertragsnr As Long) As MVERTRAG_AD
        Try
            Get_MVERTRAG_AD = CType(lstMVERTRAG_AD.Item(mMVAvertragsnr), MVERTRAG_AD)
        Catch
            Get_MVERTRAG_AD = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter is empty, so assignments are ignored and the value always equals the list size.
    ''' </summary>
    Public Property Count_MVERTRAG_AD As Long
        Get
            Return lstMVERTRAG_AD.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class
