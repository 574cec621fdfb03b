''' <summary>
''' Holds rows of the table PROJEKTPLAN_VORLAGE_POS in a SortedList that all members share.
''' Load_PROJEKTPLAN_VORLAGE_POS_Liste must run first: it empties the list and refills it through a
''' SELECT on the connection GCON.syKonstanten.gCnn. Get_PROJEKTPLAN_VORLAGE_POS and
''' Count_PROJEKTPLAN_VORLAGE_POS then only read that list. Entries are keyed by their position in
''' read order, starting at 1.
''' </summary>
Public Class PROJEKTPLAN_VORLAGE_POSListe
  ''' <summary>
  ''' Keys are Long row counters from the load loop, values are PROJEKTPLAN_VORLAGE_POS objects;
  ''' only the load method writes it.
  ''' </summary>
  Private lstPROJEKTPLAN_VORLAGE_POS As SortedList


  Sub New()
    lstPROJEKTPLAN_VORLAGE_POS = New SortedList
  End Sub

  ''' <summary>
  ''' Lädt Daten aus SQL-DB zur Tabelle PROJEKTPLAN_VORLAGE_POS
  ''' </summary>
  ''' <param name="gSQLlimit">SQL limit Statement</param>
  ''' <param name="gSQLwhere">SQL where Statement</param>
  Public Sub Load_PROJEKTPLAN_VORLAGE_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
    Dim oPROJEKTPLAN_VORLAGE_POS As PROJEKTPLAN_VORLAGE_POS
    Dim cmd As OleDb.OleDbCommand
    Dim rdr As OleDb.OleDbDataReader
    Dim strSQL As String
    Dim cnt As Long

    ' The list is cleared before the error handler is armed, so after a failed load it holds only
    ' the rows read before the failure.
    lstPROJEKTPLAN_VORLAGE_POS.Clear()

    On Error GoTo Fehler

    ' The limit text goes between SELECT and *, e.g. "TOP 5" gives "SELECT TOP 5 * FROM
    ' PROJEKTPLAN_VORLAGE_POS ...", and the where text must bring its own WHERE keyword.
    strSQL = "SELECT " & gSQLlimit & " * " &
            "FROM PROJEKTPLAN_VORLAGE_POS " &
             gSQLwhere
    cmd = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)

    rdr = cmd.ExecuteReader
    Do While rdr.Read

      ' cnt is the key, so the first row gets 1, the second 2, and keys never collide even when
      ' column values repeat.
      cnt += 1
      oPROJEKTPLAN_VORLAGE_POS = New PROJEKTPLAN_VORLAGE_POS
      ' Columns are read by name, so a missing column raises an error that jumps to Fehler.
      oPROJEKTPLAN_VORLAGE_POS.PPPprojplan = GCON.syFunktionen.CheckDBNull(rdr("PPPprojplan"), GCON.syKonstanten.enumObjectType.VTstring)
      oPROJEKTPLAN_VORLAGE_POS.PPPposnr = GCON.syFunktionen.CheckDBNull(rdr("PPPposnr"), GCON.syKonstanten.enumObjectType.VTlong)
      oPROJEKTPLAN_VORLAGE_POS.PPPbezeichnung = GCON.syFunktionen.CheckDBNull(rdr("PPPbezeichnung"), GCON.syKonstanten.enumObjectType.VTstring)
      oPROJEKTPLAN_VORLAGE_POS.PPPwoche = GCON.syFunktionen.CheckDBNull(rdr("PPPwoche"), GCON.syKonstanten.enumObjectType.VTlong)
      oPROJEKTPLAN_VORLAGE_POS.PPPgkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPgkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPekproz = GCON.syFunktionen.CheckDBNull(rdr("PPPekproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPbkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPbkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPnkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPnkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPvtkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPvtkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPvwkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPvwkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPfkproz = GCON.syFunktionen.CheckDBNull(rdr("PPPfkproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPsoproz = GCON.syFunktionen.CheckDBNull(rdr("PPPsoproz"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPverkauft = GCON.syFunktionen.CheckDBNull(rdr("PPPverkauft"), GCON.syKonstanten.enumObjectType.VTdouble)
      oPROJEKTPLAN_VORLAGE_POS.PPPloek = GCON.syFunktionen.CheckDBNull(rdr("PPPloek"), GCON.syKonstanten.enumObjectType.VTstring)
      oPROJEKTPLAN_VORLAGE_POS.PPPaeda = GCON.syFunktionen.CheckDBNull(rdr("PPPaeda"), GCON.syKonstanten.enumObjectType.VTdate)
      oPROJEKTPLAN_VORLAGE_POS.PPPaeuser = GCON.syFunktionen.CheckDBNull(rdr("PPPaeuser"), GCON.syKonstanten.enumObjectType.VTstring)
      oPROJEKTPLAN_VORLAGE_POS.PPPerda = GCON.syFunktionen.CheckDBNull(rdr("PPPerda"), GCON.syKonstanten.enumObjectType.VTdate)
      oPROJEKTPLAN_VORLAGE_POS.PPPeruser = GCON.syFunktionen.CheckDBNull(rdr("PPPeruser"), GCON.syKonstanten.enumObjectType.VTstring)
      lstPROJEKTPLAN_VORLAGE_POS.Add(cnt, oPROJEKTPLAN_VORLAGE_POS)

    Loop
    rdr.Close()

    Exit Sub
Fehler:
    ' The error is shown in a message box and not raised again, so the caller can only notice it
    ' through the count.
    If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
    MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKTPLAN_VORLAGE_POS")
  End Sub

  ''' <summary>
  ''' The argument is matched against the row counter keys, so 1 returns the first row loaded; an
  ''' exception during lookup yields Nothing.
  ''' </summary>
  Public Function Get_PROJEKTPLAN_VORLAGE_POS(ByVal mPPPprojplan As Long) As PROJEKTPLAN_VORLAGE_POS
    Dim oPROJEKTPLAN_VORLAGE_POS As PROJEKTPLAN_VORLAGE_POS
    Try
      oPROJEKTPLAN_VORLAGE_POS = lstPROJEKTPLAN_VORLAGE_POS(mPPPprojplan)
    Catch
      oPROJEKTPLAN_VORLAGE_POS = Nothing
    End Try
    Return oPROJEKTPLAN_VORLAGE_POS
  End Function

  Public Property Count_PROJEKTPLAN_VORLAGE_POS() As Long
    Get
      ' Number of rows from the last load.
      Return lstPROJEKTPLAN_VORLAGE_POS.Count
    End Get
    Set

    End Set
  End Property
End Class
