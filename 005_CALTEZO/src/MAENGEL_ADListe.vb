' Loads MAENGEL_AD rows joined with ADRESSE into an in-memory SortedList and serves them from it.
' Load_MAENGEL_AD_Liste clears the list and refills it, so Get_MAENGEL_AD and Count_MAENGEL_AD
' reflect only the most recent load.
Imports GCON

Public Class MAENGEL_ADListe

    Private lstMAENGEL_AD As SortedList = New SortedList

    Public Sub Load_MAENGEL_AD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim objMAENGEL_AD As MAENGEL_AD
        Dim OleDbCom As OleDb.OleDbCommand
        Dim OleDbDR As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim lngFakey As Long
        lstMAENGEL_AD.Clear()
        On Error GoTo Errlabel
        ' The caller supplies gSQLlimit right after SELECT and gSQLwhere at the end as raw SQL
        ' text; the LEFT JOIN keeps rows without a matching address, whose AD1sube is then passed
        ' through CheckDBNull.
        strSQL = "SELECT " & gSQLlimit & " MAENGEL_AD.*, ADRESSE.ADsube as AD1sube " & " FROM MAENGEL_AD " & "LEFT JOIN ADRESSE ON MAENGEL_AD.MNAadnr = ADRESSE.ADadnr " & gSQLwhere
        OleDbCom = New OleDb.OleDbCommand(strSQL, gCnn)
        OleDbDR = OleDbCom.ExecuteReader
        While OleDbDR.Read = True
            ' Keys run 1, 2, 3 in read order, so duplicate rows never collide.
            lngFakey += 1
            objMAENGEL_AD = New MAENGEL_AD
            objMAENGEL_AD.MNAid = CLng(CheckDBNull(OleDbDR.Item("MNAid"), enumObjectType.TypeLong))
            objMAENGEL_AD.MNAadnr = CLng(CheckDBNull(OleDbDR.Item("MNAadnr"), enumObjectType.TypeLong))
            objMAENGEL_AD._ADsubeU = CStr(CheckDBNull(OleDbDR.Item("AD1sube"), enumObjectType.StrType))
            lstMAENGEL_AD.Add(lngFakey, objMAENGEL_AD)
        End While
        OleDbDR.Close()
        Exit Sub
' On error the list keeps whatever rows were added before the failure.
Errlabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MAENGEL_AD")
    End Sub

    Public Function Get_MAENGEL_AD(ByVal mMNAid As Long) As MAENGEL_AD
        Try
            ' The argument is looked up as the load counter key, not the MNAid column; an absent
            ' key yields Nothing.
            Get_MAENGEL_AD = CType(lstMAENGEL_AD.Item(mMNAid), MAENGEL_AD)
        Catch
            Get_MAENGEL_AD = Nothing
        End Try
    End Function

    Public Property Count_MAENGEL_AD() As Long
        Get
            Return lstMAENGEL_AD.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
