Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Loads joined CLOUD rows into a SortedList keyed by load position and hands them out by that
''' position.
''' </summary>
Public Class CLOUDListe

    Private lstCLOUD As SortedList

    Sub New()

        lstCLOUD = New SortedList

    End Sub

    Sub Load_CLOUD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim lngZLR As Long
        Dim mCLOUD As CLOUD

        ' Cleared before the query, so after a failure the list is empty or holds only the rows
        ' read before the error.
        lstCLOUD.Clear()

        On Error GoTo L0

        ' gSQLlimit goes right after SELECT and gSQLwhere after the joins, so each must be a
        ' complete SQL fragment or empty. The left joins keep CLOUD rows whose project or store is
        ' missing, and their join columns arrive as DBNull for CheckDBNull.
        Dim strSQL As String = "SELECT " & gSQLlimit & " CLOUD.*, " &
            " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJdircloud, " &
            "  SYSTORE.STklasse, SYSTORE.STtitel " &
            " FROM ((CLOUD " &
            " left join PROJEKT on CLOUD.CLDprojektnr = PROJEKT.PJprojektnr) " &
            " left join SYSTORE on CLOUD.CLDstoreid = SYSTORE.STstoreid) " & gSQLwhere

        Dim mCmd As New OleDb.OleDbCommand(strSQL, gCnn)
        Dim mDR As OleDb.OleDbDataReader = mCmd.ExecuteReader()

        While mDR.Read()

            ' The counter starts at 0, so keys run 1, 2, 3 in read order; because the keys are
            ' Long and sort numerically, the list keeps the query's row order.
            lngZLR = lngZLR + 1

            mCLOUD = New CLOUD

            mCLOUD.CLDid = CheckDBNull(mDR.Item("CLDid"), enumObjectType.TypeLong)
            mCLOUD.CLDprojektnr = CheckDBNull(mDR.Item("CLDprojektnr"), enumObjectType.TypeLong)
            mCLOUD.CLDstoreid = CheckDBNull(mDR.Item("CLDstoreid"), enumObjectType.TypeLong)
            mCLOUD.CLDtext = CheckDBNull(mDR.Item("CLDtext"), enumObjectType.TypeString)
            mCLOUD.CLDuser = CheckDBNull(mDR.Item("CLDuser"), enumObjectType.TypeString)
            mCLOUD.CLDdate = CheckDBNull(mDR.Item("CLDdate"), enumObjectType.TypeDate)
            mCLOUD.CLDstatus = CheckDBNull(mDR.Item("CLDstatus"), enumObjectType.TypeString)
            mCLOUD.CLDdone = CheckDBNull(mDR.Item("CLDdone"), enumObjectType.TypeString)

            ' Projekt
            mCLOUD._PJname = CheckDBNull(mDR.Item("PJname"), enumObjectType.TypeString)
            mCLOUD._PJkurzzeichen = CheckDBNull(mDR.Item("PJkurzzeichen"), enumObjectType.TypeString)
            mCLOUD._PJdircloud = CheckDBNull(mDR.Item("PJdircloud"), enumObjectType.TypeString)

            ' STORE
            mCLOUD._STklasse = CheckDBNull(mDR.Item("STklasse"), enumObjectType.TypeString)
            mCLOUD._STtitel = CheckDBNull(mDR.Item("STtitel"), enumObjectType.TypeString)

            lstCLOUD.Add(lngZLR, mCLOUD)

        End While

        mDR.Close()

        Exit Sub

L0:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_CLOUD")
        If mDR IsNot Nothing Then mDR.Close()

    End Sub

    ''' <summary>
    ''' Returns one row per distinct project number among entries whose CLDdone is empty, in a
    ''' single Long column named Projekt.
    ''' </summary>
    Function Load_CLOUD_Projekte() As DataTable

        Dim cmd As New OleDb.OleDbCommand

        On Error GoTo L0

        Dim dr As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim dataRow As DataRow
        Dim dTbl As New DataTable

        dTbl.Columns.Add("Projekt", GetType(Long))

        cmd.CommandText = "SELECT CLDprojektnr FROM CLOUD where CLDdone = '' GROUP BY CLDprojektnr"
        cmd.Connection = gCnn

        dr = cmd.ExecuteReader()
        While dr.Read()
            dataRow = dTbl.NewRow()
            ' The value is fetched as a string and converted when stored into the Long column.
            dataRow.Item("Projekt") = CheckDBNull(dr.Item("CLDprojektnr"), enumObjectType.TypeString)
            dTbl.Rows.Add(dataRow)
        End While
        dr.Close()

        Load_CLOUD_Projekte = dTbl

        Exit Function

L0:
        ' Errors 5 and 13 resume at the next statement, so a value that cannot be stored does not
        ' end the loop.
        If Err().Number = 5 Or Err().Number = 13 Then
            Resume Next
        End If
        ' Any other error shows the message, closes the reader and leaves the result as Nothing.
        strSQL = MsgBox(Err().Number & " - " & ErrorToString(), vbOKOnly, "Fehler in Load_CLOUD_Projekte")
        If dr IsNot Nothing Then dr.Close()
        Exit Function

    End Function

    ''' <summary>
    ''' The key is the 1-based load position from Load_CLOUD_Liste, not the CLDid column, so 3
    ''' returns the third row loaded. A key that is not found gives Nothing.
    ''' </summary>
    Function Get_CLOUD(ByVal mCLDid As Long) As CLOUD

        Try
            Get_CLOUD = CType(lstCLOUD(mCLDid), CLOUD)
        Catch
            Get_CLOUD = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The setter discards its value, so the count always reflects the list.
    ''' </summary>
    Public Property Count_CLOUD() As Long
        Get
            Return lstCLOUD.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
