Imports GCON.syKonstanten
Imports GCON.syFunktionen


Public Class DOKFLRListe

    Private lstDOKFLR As New SortedList


    Public Sub Load_DOKFLR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim mDOKFLR As DOKFLR
        Dim Cmd As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        Dim zCount As Long
        'Liste löschen

        lstDOKFLR.Clear()

        On Error GoTo ErrHandler

        Dim strSQL As String

        ' Both aliases have the same column names, so gSQLwhere must qualify a column with DOKFLR
        ' or DOKFLR1 where it would be ambiguous. The join matches the parent by FLRid within the same project, and
        ' a folder without a parent still appears.
        strSQL = "SELECT " & gSQLlimit & " DOKFLR.*, DOKFLR1.FLRid as FLR1id, DOKFLR1.FLRbezeichnung as FLR1bezeichnung" & "  " &
                  "FROM DOKFLR " &
                  "LEFT JOIN DOKFLR as DOKFLR1 on (DOKFLR.FLRparent = DOKFLR1.FLRid AND DOKFLR.FLRprojektnr = DOKFLR1.FLRprojektnr) " & gSQLwhere

        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        Reader = Cmd.ExecuteReader()

        While Reader.Read()
            zCount = zCount + 1
            mDOKFLR = New DOKFLR
            mDOKFLR.FLRprojektnr = CheckDBNull(Reader!FLRprojektnr, enumObjectType.LngType)
            mDOKFLR.FLRid = CheckDBNull(Reader!FLRid, enumObjectType.LngType)
            mDOKFLR.FLRbezeichnung = CheckDBNull(Reader!FLRbezeichnung, enumObjectType.StrType)
            mDOKFLR.FLRparent = CheckDBNull(Reader!FLRparent, enumObjectType.LngType)
            mDOKFLR._FLRid = CheckDBNull(Reader!FLR1id, enumObjectType.LngType)
            mDOKFLR._FLRbezeichnung = CheckDBNull(Reader!FLR1bezeichnung, enumObjectType.StrType)
            ' The key is the read position, not a folder id.
            lstDOKFLR.Add(zCount, mDOKFLR)
        End While

        Reader.Close()
        Exit Sub
ErrHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOKFLR")
    End Sub

    ''' <summary>
    ''' Despite the parameter name, the key is the list position from the load.
    ''' </summary>
    Public Function Get_DOKFLR(ByVal mFLRprojektnr As Long) As DOKFLR
        Try
            Get_DOKFLR = lstDOKFLR.Item(mFLRprojektnr)
        Catch
            Get_DOKFLR = Nothing
        End Try

    End Function

    Public Property Count_DOKFLR() As Long
        Get
            Return lstDOKFLR.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

End Class
