''' <summary>
''' Reads rows of the AR_POSXML table into an in-memory sorted list, then hands them out by key and
''' reports how many there are. Load_AR_POSXML_Liste must run before Get_AR_POSXML or
''' Count_AR_POSXML return anything, and each load first clears the rows held so far. If loading
''' fails, a message box shows the error and the rows read before the failure stay in the list.
''' </summary>
Public Class AR_POSXMLListe
    Private lstAR_POSXML As SortedList

    Public Sub New()

        lstAR_POSXML = New SortedList

    End Sub

    Public Sub Load_AR_POSXML_Liste(ByVal gSQLlimit As String, gSQLwhere As String)

        Dim cmdADO As System.Data.OleDb.OleDbCommand
        Dim rstADO As System.Data.OleDb.OleDbDataReader = Nothing
        Dim mSQLstring As String
        Dim cAR_POSXML As AR_POSXML
        Dim mKey As Long

        lstAR_POSXML.Clear()

        On Error GoTo Err_

        ' Both arguments are pasted into the SQL unchanged: gSQLlimit between SELECT and *,
        ' gSQLwhere after the table name.
        mSQLstring = "SELECT " & gSQLlimit & " * FROM AR_POSXML " & gSQLwhere

        cmdADO = New System.Data.OleDb.OleDbCommand(mSQLstring, GCON.syKonstanten.gCnn)

        rstADO = cmdADO.ExecuteReader

        While rstADO.Read

            ' Keys are a running counter starting at 1, so the third row read gets key 3, whatever
            ' its ARXarechnungsnr.
            mKey = mKey + 1

            cAR_POSXML = New AR_POSXML

            cAR_POSXML.ARXarechnungsnr = GCON.syFunktionen.CheckDBNull(rstADO.Item("ARXarechnungsnr"), GCON.syKonstanten.enumObjectType.CLng)
            cAR_POSXML.ARXarechnungspos = GCON.syFunktionen.CheckDBNull(rstADO.Item("ARXarechnungspos"), GCON.syKonstanten.enumObjectType.CLng)
            cAR_POSXML.ARXtext = GCON.syFunktionen.CheckDBNull(rstADO.Item("ARXtext"), GCON.syKonstanten.enumObjectType.CStr)
            cAR_POSXML.ARXnetto = GCON.syFunktionen.CheckDBNull(rstADO.Item("ARXnetto"), GCON.syKonstanten.enumObjectType.CCur)
            cAR_POSXML.ARXmwstp = GCON.syFunktionen.CheckDBNull(rstADO.Item("ARXmwstp"), GCON.syKonstanten.enumObjectType.CCur)
            lstAR_POSXML.Add(mKey, cAR_POSXML)

        End While

        rstADO.Close()


Exit_Sub:

        Exit Sub
Err_:

        ' The reader is still Nothing if the error came before ExecuteReader returned.
        If Not rstADO Is Nothing Then rstADO.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AR_POSXML")
        GoTo Exit_Sub

    End Sub

    Public Function Get_AR_POSXML(mARXarechnungsnr As Long) As AR_POSXML

        On Error GoTo Err_

        ' The argument is matched against the counter keys from loading, not the ARXarechnungsnr
        ' field; a key that is not present yields Nothing.
        Get_AR_POSXML = lstAR_POSXML.Item(mARXarechnungsnr)

Exit_Err:

        Exit Function
Err_:

        Get_AR_POSXML = Nothing
        GoTo Exit_Err

    End Function

    Public Property Count_AR_POSXML As Long
        Get
            Count_AR_POSXML = lstAR_POSXML.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

End Class
