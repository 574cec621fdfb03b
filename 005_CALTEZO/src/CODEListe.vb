' Reads rows of the CODE table into an in-memory SortedList keyed by load order, then hands out
' single entries by that position and reports how many were loaded. Load_CODE_Liste must run
' first, because Get_CODE and Count_CODE only see the list it fills.
Imports GCON

Public Class CODEListe
    Private lstCODE As New SortedList

    ' *******************************************************************************************************************
    ' Funktionsname : Load_CODE_Liste
    ' Datum         : 17.03.2008
    ' *******************************************************************************************************************
    Public Sub Load_CODE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lfdNr As Long
        ' Clearing first lets each call replace the previous result. After a failed read the list
        ' keeps only the rows read before the error.
        lstCODE.Clear()
        On Error GoTo ErrorLoad_CODE_Liste
        ' gSQLlimit goes between SELECT and *, and gSQLwhere goes after the table name, so the
        ' caller writes the WHERE keyword. For example, "TOP 5" and "WHERE CTKloek=0" give "SELECT
        ' TOP 5 * FROM CODE WHERE CTKloek=0".
        Dim gSQL As String = "SELECT " & gSQLlimit & " * FROM CODE " & gSQLwhere
        ' Runs on the shared connection syKonstanten.gCnn, which must already be open.
        Dim gCmd As New OleDb.OleDbCommand(gSQL, syKonstanten.gCnn)
        Dim gDR As OleDb.OleDbDataReader = gCmd.ExecuteReader
        Do While gDR.Read = True
            ' The running number becomes the list key, so the first row gets key 1, the second key
            ' 2, and so on.
            lfdNr += 1
            Dim codeOBJ As New CODE()

            codeOBJ.CTKcodename = syFunktionen.CheckDBNull(gDR.Item("CTKcodename"))
            codeOBJ.CTKsort = syFunktionen.CheckDBNull(gDR.Item("CTKsort"))
            codeOBJ.CTKcodeart = syFunktionen.CheckDBNull(gDR.Item("CTKcodeart"))
            codeOBJ.CTKtxt1 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt1"))
            codeOBJ.CTKtxt2 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt2"))
            codeOBJ.CTKtxt3 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt3"))
            codeOBJ.CTKtxt4 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt4"))
            codeOBJ.CTKtxt5 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt5"))
            codeOBJ.CTKtxt6 = syFunktionen.CheckDBNull(gDR.Item("CTKtxt6"))
            codeOBJ.CTKmemo1 = syFunktionen.CheckDBNull(gDR.Item("CTKmemo1"))
            codeOBJ.CTKnum1 = syFunktionen.CheckDBNull(gDR.Item("CTKnum1"))
            codeOBJ.CTKnum2 = syFunktionen.CheckDBNull(gDR.Item("CTKnum2"))
            codeOBJ.CTKdat1 = syFunktionen.CheckDBNull(gDR.Item("CTKdat1"))
            codeOBJ.CTKdat2 = syFunktionen.CheckDBNull(gDR.Item("CTKdat2"))
            codeOBJ.CTKbemerkung = syFunktionen.CheckDBNull(gDR.Item("CTKbemerkung"))
            codeOBJ.CTKloek = syFunktionen.CheckDBNull(gDR.Item("CTKloek"))
            codeOBJ.CTKaeda = syFunktionen.CheckDBNull(gDR.Item("CTKaeda"), syKonstanten.enumObjectType.isDate)
            codeOBJ.CTKaeuser = syFunktionen.CheckDBNull(gDR.Item("CTKaeuser"))
            codeOBJ.CTKerda = syFunktionen.CheckDBNull(gDR.Item("CTKerda"), syKonstanten.enumObjectType.isDate)
            codeOBJ.CTKeruser = syFunktionen.CheckDBNull(gDR.Item("CTKeruser"))
            lstCODE.Add(lfdNr, codeOBJ)
        Loop
        gDR.Close()
        Exit Sub
ErrorLoad_CODE_Liste:
        ' gDR is still Nothing if the failure came before ExecuteReader. The error is only shown
        ' to the user and not passed on, so the caller carries on.
        If Not gDR Is Nothing AndAlso Not gDR.IsClosed Then gDR.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_CODE")
    End Sub

    Public Function Get_CODE(ByVal mCTKcodename As Long) As CODE
        Try
            ' The argument is matched against the load-order key (1 to Count_CODE). A key that is
            ' not present gives Nothing.
            Get_CODE = lstCODE.Item(mCTKcodename)
        Catch
            Get_CODE = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Assignments are ignored; the value always reflects the rows currently loaded.
    ''' </summary>
    Public Property Count_CODE() As Long
        Get
            Count_CODE = lstCODE.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
