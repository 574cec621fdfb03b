Option Explicit On

Imports GCON

''' <summary>
''' Keeps rows of the GEWERK_VORLAGE table in memory as GEWERK_VORLAGE objects.
''' Load_GEWERK_VORLAGE_Liste must run first: it empties the list and refills it over the shared
''' connection, and the lookup and count only see what that load stored.
''' </summary>
Public Class GEWERK_VORLAGEListe
  ''' <summary>
  ''' Keys are the Long counters 1, 2, 3 … given in read order.
  ''' </summary>
  Private lstGEWERK_VORLAGE As SortedList

  Sub New()
    lstGEWERK_VORLAGE = New SortedList()
  End Sub

  Sub Load_GEWERK_VORLAGE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
    Dim lCounter As Long
    Dim lGEWERK_VORLAGE As GEWERK_VORLAGE
    Dim lcmd As OleDb.OleDbCommand
    Dim lReader As OleDb.OleDbDataReader


    lstGEWERK_VORLAGE.Clear()

    On Error GoTo ErrorHandler

    ' Both arguments go into the SQL text unchanged: gSQLlimit sits between SELECT and *, and
    ' gSQLwhere follows the table name. Callers must pass complete fragments or empty strings.
    lcmd = New OleDb.OleDbCommand("SELECT " & gSQLlimit & " * " &
                                  "FROM GEWERK_VORLAGE " & gSQLwhere,
                                  syKonstanten.gCnn)
    lReader = lcmd.ExecuteReader

    '#########################################################
    'Do while no End of File
    While lReader.Read
      ' The counter starts at 0 and rises before each Add, so the first row gets key 1.
      lCounter = lCounter + 1
      lGEWERK_VORLAGE = New GEWERK_VORLAGE()

      lGEWERK_VORLAGE.GWKgwvorlage = syFunktionen.CheckDBNull(lReader.Item("GWKgwvorlage"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKbezeichnung = syFunktionen.CheckDBNull(lReader.Item("GWKbezeichnung"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKbemerkung   = syFunktionen.CheckDBNull(lReader.Item("GWKbemerkung"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKland        = syFunktionen.CheckDBNull(lReader.Item("GWKland"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKloek        = syFunktionen.CheckDBNull(lReader.Item("GWKloek"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKaeda        = syFunktionen.CheckDBNull(lReader.Item("GWKaeda"), syKonstanten.enumObjectType.cDate)
      lGEWERK_VORLAGE.GWKaeuser      = syFunktionen.CheckDBNull(lReader.Item("GWKaeuser"), syKonstanten.enumObjectType.cString)
      lGEWERK_VORLAGE.GWKerda        = syFunktionen.CheckDBNull(lReader.Item("GWKerda"), syKonstanten.enumObjectType.cDate)
      lGEWERK_VORLAGE.GWKeruser      = syFunktionen.CheckDBNull(lReader.Item("GWKeruser"), syKonstanten.enumObjectType.cString)

      lstGEWERK_VORLAGE.Add(lCounter, lGEWERK_VORLAGE)
    End While
    lReader.Close()

    Exit Sub
ErrorHandler:
    ' Rows added before the error stay in the list, so a failed load leaves a partial list.
    If lReader IsNot Nothing AndAlso Not lReader.IsClosed Then lReader.Close()
    MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GEWERK_VORLAGE")
  End Sub

  Function Get_GEWERK_VORLAGE(ByVal mGWKgwvorlage As Long) As GEWERK_VORLAGE
    Try
      ' The argument is matched against the counter keys, not the GWKgwvorlage field. For example,
      ' 3 returns the third row read.
      Get_GEWERK_VORLAGE = lstGEWERK_VORLAGE.Item(mGWKgwvorlage)
    Catch
      Get_GEWERK_VORLAGE = Nothing
    End Try
  End Function

  Property Count_GEWERK_VORLAGE As Long
    Get
      Return lstGEWERK_VORLAGE.Count()
    End Get
    Set(value As Long)

    End Set
  End Property

End Class
