Imports GCON.syKonstanten
Imports GCON.syFunktionen
Public Class GEWERK_VORLAGE_POSListe
#Region "Declaration"
   ''' <summary>
   ''' Rows are stored under a running counter (1, 2, 3…) in read order, not under any column value,
   ''' so keys always run from 1 to Count after a successful load.
   ''' </summary>
   Private lstGEWERK_VORLAGE_POS As New SortedList
#End Region
#Region "Public Sub"
   Public Sub Load_GEWERK_VORLAGE_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
      Dim intZ As Long

      ' Clearing first means each load replaces the previous contents rather than appending; if
      ' the query fails, the list stays empty or holds only the rows read before the error.
      lstGEWERK_VORLAGE_POS.Clear()

      On Error GoTo Err_load_GEWERK_VORLAGE_POS_Liste

      Dim c As GEWERK_VORLAGE_POS

      ' The limit text goes between SELECT and *, e.g. "TOP 10" gives "SELECT TOP 10 * FROM
      ' GEWERK_VORLAGE_POS …"; gSQLwhere must carry its own WHERE or ORDER BY keyword, and empty
      ' strings for both load every row.
      Dim gSQLString As String = "SELECT " & gSQLlimit & " * FROM GEWERK_VORLAGE_POS " & gSQLwhere

      ' Runs on the shared connection gCnn, which must already be open or ExecuteReader fails into
      ' the error handler.
      Dim gCmd As New OleDb.OleDbCommand(gSQLString, gCnn)
      Dim gReader As OleDb.OleDbDataReader = gCmd.ExecuteReader
      Do While gReader.Read
         intZ += 1
         c = New GEWERK_VORLAGE_POS
         c.GWPgwvorlage = CheckDBNull(gReader.Item("GWPgwvorlage"), enumObjectType.StrType)
         c.GWPgewgruppe = CheckDBNull(gReader.Item("GWPgewgruppe"), enumObjectType.StrType)
         c.GWPgewerknr = CheckDBNull(gReader.Item("GWPgewerknr"), enumObjectType.StrType)
         c.GWPbezeichnung = CheckDBNull(gReader.Item("GWPbezeichnung"), enumObjectType.StrType)
         c.GWPgewgruppeU = CheckDBNull(gReader.Item("GWPgewgruppeU"), enumObjectType.StrType)
         c.GWPart = CheckDBNull(gReader.Item("GWPart"), enumObjectType.StrType)
         c.GWPwert = CheckDBNull(gReader.Item("GWPwert"), enumObjectType.DecType)
         c.GWPberechnung = CheckDBNull(gReader.Item("GWPberechnung"), enumObjectType.StrType)
         c.GWPustproz = CheckDBNull(gReader.Item("GWPustproz"), enumObjectType.DecType)
         c.GWPkostenart = CheckDBNull(gReader.Item("GWPkostenart"), enumObjectType.StrType)
         c.GWPkonto = CheckDBNull(gReader.Item("GWPkonto"), enumObjectType.StrType)
         c.GWPkostSt = CheckDBNull(gReader.Item("GWPkostSt"), enumObjectType.StrType)
         c.GWPkostTr = CheckDBNull(gReader.Item("GWPkostTr"), enumObjectType.StrType)
         c.GWPloek = CheckDBNull(gReader.Item("GWPloek"), enumObjectType.StrType)
         c.GWPaeda = CheckDBNull(gReader.Item("GWPaeda"), enumObjectType.DatType)
         c.GWPaeuser = CheckDBNull(gReader.Item("GWPaeuser"), enumObjectType.StrType)
         c.GWPerda = CheckDBNull(gReader.Item("GWPerda"), enumObjectType.DatType)
         c.GWPeruser = CheckDBNull(gReader.Item("GWPeruser"), enumObjectType.StrType)
         ' An empty cost-unit value is stored as "0", so callers never see an empty GWPkostTr
         ' after loading.
         If c.GWPkostTr = "" Then c.GWPkostTr = "0"

         lstGEWERK_VORLAGE_POS.Add(intZ, c)
      Loop
      gReader.Close()

      Exit Sub

' Closes the reader only if it was opened and is still open, then reports the error in a message
' box instead of passing it to the caller.
Err_load_GEWERK_VORLAGE_POS_Liste:
      If Not gReader Is Nothing AndAlso Not gReader.IsClosed Then gReader.Close()
      MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GEWERK_VORLAGE_POS")
   End Sub
   ''' <summary>
   ''' The lookup uses the load counter key, not the GWPgwvorlage column, so pass 1 to Count; an
   ''' unknown key gives Nothing, and any lookup exception also yields Nothing.
   ''' </summary>
   Public Function Get_GEWERK_VORLAGE_POS(ByVal mGWPgwvorlage As Long) As GEWERK_VORLAGE_POS
      Try
         Get_GEWERK_VORLAGE_POS = lstGEWERK_VORLAGE_POS(mGWPgwvorlage)
      Catch
         Get_GEWERK_VORLAGE_POS = Nothing
      End Try
   End Function
   ''' <summary>
   ''' The setter discards its value, so Count only reflects the rows loaded.
   ''' </summary>
   Public Property Count_GEWERK_VORLAGE_POS() As Long
      Get
         Return lstGEWERK_VORLAGE_POS.Count
      End Get
      Set(ByVal Value As Long)
      End Set
   End Property

#End Region
End Class
Public Class GEWFSTListe
#Region "Declaration"
   Private lstGEWFST As New SortedList
#End Region
#Region "Public Sub"
   ''' <summary>
   ''' Follows the same load pattern as the template-position list, with the same counter keys,
   ''' clearing and error reporting, but leaves empty fields unchanged.
   ''' </summary>
   Public Sub Load_GEWFST_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
      Dim intZ As Long

      lstGEWFST.Clear()

      On Error GoTo Err_load_GEWFST_Liste

      Dim c As GEWFST

      Dim gSQLString As String = "SELECT " & gSQLlimit & " * FROM GEWFST " & gSQLwhere

      Dim gCmd As New OleDb.OleDbCommand(gSQLString, gCnn)
      Dim gReader As OleDb.OleDbDataReader = gCmd.ExecuteReader
      Do While gReader.Read
         intZ += 1
         c = New GEWFST
         ' The project number is converted as a Long, while the other key-like fields stay
         ' strings.
         c.GFSprojektnr = CheckDBNull(gReader.Item("GFSprojektnr"), enumObjectType.LngType)
         c.GFSbaulos = CheckDBNull(gReader.Item("GFSbaulos"), enumObjectType.StrType)
         c.GFSgewgruppe = CheckDBNull(gReader.Item("GFSgewgruppe"), enumObjectType.StrType)
         c.GFSgewerknr = CheckDBNull(gReader.Item("GFSgewerknr"), enumObjectType.StrType)
         c.GFSdat = CheckDBNull(gReader.Item("GFSdat"), enumObjectType.DatType)
         c.GFSfstproz = CheckDBNull(gReader.Item("GFSfstproz"), enumObjectType.DecType)

         lstGEWFST.Add(intZ, c)
      Loop
      gReader.Close()

      Exit Sub

Err_load_GEWFST_Liste:
      If Not gReader Is Nothing AndAlso Not gReader.IsClosed Then gReader.Close()
      MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GEWFST")
   End Sub
   ''' <summary>
   ''' As with the other getter, the argument is the 1-based load position, not a project number,
   ''' and a missing key returns Nothing.
   ''' </summary>
   Public Function Get_GEWFST(ByVal mGFSprojektnr As Long) As GEWFST
      Try
         Get_GEWFST = lstGEWFST(mGFSprojektnr)
      Catch
         Get_GEWFST = Nothing
      End Try
   End Function
   Public Property Count_GEWFST() As Long
      Get
         Return lstGEWFST.Count
      End Get
      Set(ByVal Value As Long)
      End Set
   End Property

#End Region
End Class
