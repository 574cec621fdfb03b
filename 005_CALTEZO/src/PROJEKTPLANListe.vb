''' <summary>
''' Loads rows of the PROJEKTPLAN table into an in-memory sorted list and hands them back by key or
''' as a count. Load_PROJEKTPLAN_Liste must run first: it clears the list, queries through the
''' shared connection GCON.syKonstanten.gCnn and stores one PROJEKTPLAN object per row.
''' Get_PROJEKTPLAN and Count_PROJEKTPLAN only read that list, so they reflect the most recent load.
''' </summary>
Public Class PROJEKTPLANListe

    ''' <summary>
    ''' Keys are the 1-based row positions assigned while loading, and values are PROJEKTPLAN
    ''' objects.
    ''' </summary>
    Private lstPROJEKTPLAN As New SortedList

    Public Sub Load_PROJEKTPLAN_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim iCount As Long
        Dim gSql As String
        ' Clearing happens before the error handler is armed, so each load replaces the earlier
        ' results instead of adding to them.
        lstPROJEKTPLAN.Clear()
        On Error GoTo Err_Handler

        Dim mPROJEKTPLAN As PROJEKTPLAN
        ' gSQLlimit goes between SELECT and the column list, and gSQLwhere goes after the table
        ' name; for example "TOP 5" and "WHERE PJPprojektnr = 7" give "SELECT TOP 5 * FROM
        ' PROJEKTPLAN WHERE PJPprojektnr = 7".
        gSql = "SELECT " & gSQLlimit & " * FROM PROJEKTPLAN " & gSQLwhere
        Dim cmd As New OleDb.OleDbCommand(gSql, GCON.syKonstanten.gCnn)
        Dim myReader As OleDb.OleDbDataReader = cmd.ExecuteReader()

        Do While myReader.Read()
            ' iCount starts at 0, so the first row read gets key 1, the second key 2, and so on in
            ' reader order.
            iCount = iCount + 1
            mPROJEKTPLAN = New PROJEKTPLAN
            ' Every column goes through CheckDBNull with a type tag matching its target field:
            ' long, string, currency or date.
            mPROJEKTPLAN.PJPprojektnr = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPprojektnr"), GCON.syKonstanten.enumObjectType.TYPElng)
            mPROJEKTPLAN.PJPprojplan = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPprojplan"), GCON.syKonstanten.enumObjectType.TYPEstr)
            mPROJEKTPLAN.PJPposnr = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPposnr"), GCON.syKonstanten.enumObjectType.TYPElng)
            mPROJEKTPLAN.PJPbezeichnung = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPbezeichnung"), GCON.syKonstanten.enumObjectType.TYPEstr)
            mPROJEKTPLAN.PJPplanwoche = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPplanwoche"), GCON.syKonstanten.enumObjectType.TYPElng)
            mPROJEKTPLAN.PJPwoche = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPwoche"), GCON.syKonstanten.enumObjectType.TYPElng)
            mPROJEKTPLAN.PJPgk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPgk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPek = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPek"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPbk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPbk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPnk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPnk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPvtk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPvtk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPvwk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPvwk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPfk = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPfk"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPso = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPso"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPverkauft = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPverkauft"), GCON.syKonstanten.enumObjectType.TYPEcur)
            mPROJEKTPLAN.PJPloek = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPloek"), GCON.syKonstanten.enumObjectType.TYPEstr)
            mPROJEKTPLAN.PJPaeda = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPaeda"), GCON.syKonstanten.enumObjectType.TYPEdat)
            mPROJEKTPLAN.PJPaeuser = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPaeuser"), GCON.syKonstanten.enumObjectType.TYPEstr)
            mPROJEKTPLAN.PJPerda = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPerda"), GCON.syKonstanten.enumObjectType.TYPEdat)
            mPROJEKTPLAN.PJPeruser = GCON.syFunktionen.CheckDBNull(myReader.Item("PJPeruser"), GCON.syKonstanten.enumObjectType.TYPEstr)
            lstPROJEKTPLAN.Add(iCount, mPROJEKTPLAN)
        Loop
        ' Closing the reader frees the shared connection for the next command.
        myReader.Close()
        Exit Sub
Err_Handler:
        ' myReader is still Nothing if the failure came before ExecuteReader returned, hence the
        ' check.
        If Not myReader Is Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        ' The error is only shown, not raised, so the caller carries on and the list keeps the
        ' rows added before the failure.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKTPLAN")
    End Sub

    Public Function Get_PROJEKTPLAN(ByVal mPJPprojektnr As Long) As PROJEKTPLAN
        Try
            ' The argument is matched against the row-position keys set during loading; a key that
            ' is absent gives Nothing, and any exception is also turned into Nothing.
            Get_PROJEKTPLAN = CType(lstPROJEKTPLAN.Item(mPJPprojektnr), PROJEKTPLAN)
        Catch
            Get_PROJEKTPLAN = Nothing
        End Try
    End Function

    Public Property Count_PROJEKTPLAN() As Long
        Get
            ' This is the number of rows stored by the last load.
            Count_PROJEKTPLAN = lstPROJEKTPLAN.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
