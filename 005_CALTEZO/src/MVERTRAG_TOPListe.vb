Imports GCON.syKonstanten

Public Class MVERTRAG_TOPListe
  ''' <summary>
  ''' Holds the rows of the last load, keyed by a running row number (1, 2, 3, …) in reader order
  ''' rather than by contract number, so keys are unique even when the query returns duplicate
  ''' contracts.
  ''' </summary>
  Dim lstMVERTRAG_TOP As New SortedList

  ''' <summary>
  ''' Both arguments are pasted verbatim into the SQL: gSQLlimit goes right after SELECT and
  ''' gSQLwhere after the FROM clause, so each must be a complete SQL fragment or empty, e.g. "TOP
  ''' 50" and "WHERE MVERTRAG_TOP.MVTprojektnr = 3".
  ''' </summary>
  Sub Load_MVERTRAG_TOP_Liste(gSQLlimit As String, gSQLwhere As String)
    Dim mNr As Long

    ' The list is emptied first, so a failed load leaves only the rows read before the error.
    lstMVERTRAG_TOP.Clear()
    ' Any runtime error jumps to Fehler, which shows a message box and returns normally, so
    ' callers get no exception and must inspect the list themselves.
    On Error GoTo Fehler

    '///Load_MVERTRAG_TOP_Liste
    Dim myset As String
    ' LEFT JOINs keep every contract row even when no unit, project or unit-type code row matches;
    ' those joined columns then arrive as DBNull and are converted by CheckDBNull below.
    myset = "SELECT " & gSQLlimit & " MVERTRAG_TOP.*, TOPS.TOPeinheitenart, TOPS.TOPparifizierung, TOPS.TOPgeschoss, TOPS.TOPvkadnr, TOPS.TOPvkadnr2, PROJEKT.PJname, PROJEKT.PJkurzzeichen, [Abfrage CODE_POS EINHEITENART].CTPtxt3, [Abfrage CODE_POS EINHEITENART].CTPtxt4, [Abfrage CODE_POS EINHEITENART].CTPtxt5 FROM (((MVERTRAG_TOP LEFT JOIN TOPS on MVERTRAG_TOP.MVTeinheitennr = TOPS.TOPeinheitennr AND MVERTRAG_TOP.MVTprojektnr = TOPS.TOPprojektnr) LEFT JOIN PROJEKT on MVERTRAG_TOP.MVTprojektnr = PROJEKT.PJprojektnr) LEFT JOIN [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex) " & gSQLwhere

    Dim cmd As New OleDb.OleDbCommand(myset, GCON.syKonstanten.gCnn)
    Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader
    Dim item As MVERTRAG_TOP

    Do While reader.Read()
      ' mNr starts at 0 and is incremented before use, so the first row gets key 1 and the last
      ' gets key Count.
      mNr = mNr + 1
      item = New MVERTRAG_TOP

      ' Each column is passed through CheckDBNull with a type code chosen per field (numeric,
      ' text, date, currency), so a DBNull value never reaches the item's properties directly.
      item.MVTvertragsnr = GCON.syFunktionen.CheckDBNull(reader("MVTvertragsnr"), enumObjectType.clsNumD)
      item.MVTprojektnr = GCON.syFunktionen.CheckDBNull(reader("MVTprojektnr"), enumObjectType.clsNumD)
      item.MVTeinheitennr = GCON.syFunktionen.CheckDBNull(reader("MVTeinheitennr"), enumObjectType.clsTxtD)
      item.MVTbezeichnung = GCON.syFunktionen.CheckDBNull(reader("MVTbezeichnung"), enumObjectType.clsTxtD)
      item.MVTdatum = GCON.syFunktionen.CheckDBNull(reader("MVTdatum"), enumObjectType.clsDateD)
      item.MVTnetto = GCON.syFunktionen.CheckDBNull(reader("MVTnetto"), enumObjectType.clsCurD)
      item.MVTnettoA = GCON.syFunktionen.CheckDBNull(reader("MVTnettoA"), enumObjectType.clsCurD)
      item.MVTmwstproz = GCON.syFunktionen.CheckDBNull(reader("MVTmwstproz"), enumObjectType.clsCurD)
      item.MVTmwst = GCON.syFunktionen.CheckDBNull(reader("MVTmwst"), enumObjectType.clsCurD)
      item.MVTmwstA = GCON.syFunktionen.CheckDBNull(reader("MVTmwstA"), enumObjectType.clsCurD)
      item.MVTbrutto = GCON.syFunktionen.CheckDBNull(reader("MVTbrutto"), enumObjectType.clsCurD)
      item.MVTbruttoA = GCON.syFunktionen.CheckDBNull(reader("MVTbruttoA"), enumObjectType.clsCurD)

      item.MVTdatum2 = GCON.syFunktionen.CheckDBNull(reader("MVTdatum2"), enumObjectType.clsDateD)
      item.MVTnetto2 = GCON.syFunktionen.CheckDBNull(reader("MVTnetto2"), enumObjectType.clsCurD)
      item.MVTmwstproz2 = GCON.syFunktionen.CheckDBNull(reader("MVTmwstproz2"), enumObjectType.clsCurD)
      item.MVTmwst2 = GCON.syFunktionen.CheckDBNull(reader("MVTmwst2"), enumObjectType.clsCurD)
      item.MVTbrutto2 = GCON.syFunktionen.CheckDBNull(reader("MVTbrutto2"), enumObjectType.clsCurD)
      item.MVTnetto2A = GCON.syFunktionen.CheckDBNull(reader("MVTnetto2A"), enumObjectType.clsCurD)
      item.MVTmwst2A = GCON.syFunktionen.CheckDBNull(reader("MVTmwst2A"), enumObjectType.clsCurD)
      item.MVTbrutto2A = GCON.syFunktionen.CheckDBNull(reader("MVTbrutto2A"), enumObjectType.clsCurD)

      item.MVTstatus = GCON.syFunktionen.CheckDBNull(reader("MVTstatus"), enumObjectType.clsTxtD)
      item.MVTbkindex = GCON.syFunktionen.CheckDBNull(reader("MVTbkindex"), enumObjectType.clsTxtD)
      item.MVTloek = GCON.syFunktionen.CheckDBNull(reader("MVTloek"), enumObjectType.clsTxtD)
      item.MVTaeda = GCON.syFunktionen.CheckDBNull(reader("MVTaeda"), enumObjectType.clsDateD)
      item.MVTaeuser = GCON.syFunktionen.CheckDBNull(reader("MVTaeuser"), enumObjectType.clsTxtD)
      item.MVTerda = GCON.syFunktionen.CheckDBNull(reader("MVTerda"), enumObjectType.clsDateD)
      item.MVTeruser = GCON.syFunktionen.CheckDBNull(reader("MVTeruser"), enumObjectType.clsTxtD)
      item._PJname = GCON.syFunktionen.CheckDBNull(reader("PJname"), enumObjectType.clsTxtD)
      item._PJkurzzeichen = GCON.syFunktionen.CheckDBNull(reader("PJkurzzeichen"), enumObjectType.clsTxtD)
      item._TOPeinheitenart = GCON.syFunktionen.CheckDBNull(reader("TOPeinheitenart"), enumObjectType.clsTxtD)
      item._TOPparifizierung = GCON.syFunktionen.CheckDBNull(reader("TOPparifizierung"), enumObjectType.clsTxtD)
      item._TOPgeschoss = GCON.syFunktionen.CheckDBNull(reader("TOPgeschoss"), enumObjectType.clsTxtD)
      item._TOPvkadnr = GCON.syFunktionen.CheckDBNull(reader("TOPvkadnr"), enumObjectType.clsNumD)
      item._TOPvkadnr2 = GCON.syFunktionen.CheckDBNull(reader("TOPvkadnr2"), enumObjectType.clsNumD)
      item._TOPeinheitenart3 = GCON.syFunktionen.CheckDBNull(reader("CTPtxt3"), enumObjectType.clsTxtD)
      item._TOPeinheitenart4 = GCON.syFunktionen.CheckDBNull(reader("CTPtxt4"), enumObjectType.clsTxtD)
      item._TOPeinheitenart5 = GCON.syFunktionen.CheckDBNull(reader("CTPtxt5"), enumObjectType.clsTxtD)

      ' When the code table's fourth text is empty, the raw unit-type code is used instead, so
      ' _TOPeinheitenart4 always carries a displayable value if TOPeinheitenart has one.
      If (item._TOPeinheitenart4 = "") Then
        item._TOPeinheitenart4 = item._TOPeinheitenart
      End If

      lstMVERTRAG_TOP.Add(mNr, item)
    Loop

    reader.Close() 'Datenbank
    Exit Sub
Fehler:
    ' reader is still Nothing when the failure happens before ExecuteReader returns, for example
    ' on a malformed gSQLwhere.
    If reader IsNot Nothing Then reader.Close() 'Datenbank
    MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_TOP")
  End Sub

  ''' <summary>
  ''' The key is looked up among the running row numbers from the last load, so the argument is a
  ''' position from 1 to Count and not a contract number; a missing key yields Nothing, and any
  ''' exception during lookup is also turned into Nothing.
  ''' </summary>
  Function Get_MVERTRAG_TOP(mMVTvertragsnr As Long) As MVERTRAG_TOP
    Try
      Get_MVERTRAG_TOP = lstMVERTRAG_TOP.Item(mMVTvertragsnr)

    Catch ex As Exception
      Get_MVERTRAG_TOP = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Reports the number of rows from the last load; the setter discards any value assigned to it.
  ''' </summary>
  Public Property Count_MVERTRAG_TOP() As Long
    Get
      Return lstMVERTRAG_TOP.Count()
    End Get
    Set(ByVal value As Long)

    End Set
  End Property
End Class
