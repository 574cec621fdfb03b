Option Strict Off
Option Explicit On

''' <summary>
''' Loads rows of the PROJEKTPLAN_VORLAGE table into an in-memory sorted list and serves them by key
''' and by count. The constructor creates the list that every other member shares.
''' Load_PROJEKTPLAN_VORLAGE_Liste must run before Get_PROJEKTPLAN_VORLAGE or
''' Count_PROJEKTPLAN_VORLAGE return any rows, and each call replaces what an earlier load stored.
''' </summary>
Public Class PROJEKTPLAN_VORLAGEListe
	
	Private lstPROJEKTPLAN_VORLAGE As SortedList
    Public Sub Load_PROJEKTPLAN_VORLAGE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim myPROJEKTPLAN_VORLAGE As PROJEKTPLAN_VORLAGE
        Dim cmdDBRead As System.Data.OleDb.OleDbCommand
        Dim drDBRead As System.Data.OleDb.OleDbDataReader
        Dim strSQL_DBRead As String
        Dim lngCount As Long

        ' Earlier results are dropped before the query runs, so a load that fails keeps only the
        ' rows read before the error.
        lstPROJEKTPLAN_VORLAGE.Clear()

        On Error GoTo ErrorHandler

        ' gSQLlimit goes between SELECT and the asterisk, so "TOP 10" gives SELECT TOP 10 * FROM
        ' PROJEKTPLAN_VORLAGE followed by gSQLwhere, both inserted as plain text.
        strSQL_DBRead = "SELECT " & gSQLlimit & " * FROM PROJEKTPLAN_VORLAGE " & gSQLwhere
        cmdDBRead = New System.Data.OleDb.OleDbCommand(strSQL_DBRead, GCON.syKonstanten.gCnn)
        drDBRead = cmdDBRead.ExecuteReader

        Do While drDBRead.Read = True
            ' Keys are a running count from 1 in read order, so the third row read is stored under
            ' 3 whatever its PPKprojplan.
            lngCount = lngCount + 1

            myPROJEKTPLAN_VORLAGE = New PROJEKTPLAN_VORLAGE

            myPROJEKTPLAN_VORLAGE.PPKprojplan = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKprojplan"), GCON.syKonstanten.enumObjectType.cot_String))
            myPROJEKTPLAN_VORLAGE.PPKbezeichnung = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKbezeichnung"), GCON.syKonstanten.enumObjectType.cot_String))
            myPROJEKTPLAN_VORLAGE.PPKbemerkung = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKbemerkung"), GCON.syKonstanten.enumObjectType.cot_String))
            myPROJEKTPLAN_VORLAGE.PPKloek = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKloek"), GCON.syKonstanten.enumObjectType.cot_String))

            myPROJEKTPLAN_VORLAGE.PPKaeda = CDate(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKaeda"), GCON.syKonstanten.enumObjectType.cot_Date))
            myPROJEKTPLAN_VORLAGE.PPKaeuser = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKaeuser"), GCON.syKonstanten.enumObjectType.cot_String))
            myPROJEKTPLAN_VORLAGE.PPKerda = CDate(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKerda"), GCON.syKonstanten.enumObjectType.cot_Date))
            myPROJEKTPLAN_VORLAGE.PPKeruser = CStr(GCON.syFunktionen.CheckDBNull(drDBRead.Item("PPKeruser"), GCON.syKonstanten.enumObjectType.cot_String))

            lstPROJEKTPLAN_VORLAGE.Add(lngCount, myPROJEKTPLAN_VORLAGE)
        Loop
        drDBRead.Close()

        Exit Sub

ErrorHandler:
        ' The reader is closed only if it exists and is still open, because the error may come
        ' before ExecuteReader returns.
        If Not drDBRead Is Nothing AndAlso Not drDBRead.IsClosed Then drDBRead.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKTPLAN_VORLAGE")

    End Sub
    Public Function Get_PROJEKTPLAN_VORLAGE(ByVal mPPKprojplan As Long) As PROJEKTPLAN_VORLAGE
        Try
            ' mPPKprojplan is matched against the load counter, so 1 returns the first row loaded,
            ' and any failure yields Nothing.
            Get_PROJEKTPLAN_VORLAGE = lstPROJEKTPLAN_VORLAGE.Item(mPPKprojplan)
        Catch
            Get_PROJEKTPLAN_VORLAGE = Nothing
        End Try
    End Function
    Public Property Count_PROJEKTPLAN_VORLAGE() As Long
        Get
            Count_PROJEKTPLAN_VORLAGE = lstPROJEKTPLAN_VORLAGE.Count
        End Get
        Set(value As Long)

        End Set
    End Property

    Public Sub New()
        lstPROJEKTPLAN_VORLAGE = New SortedList
    End Sub
End Class
