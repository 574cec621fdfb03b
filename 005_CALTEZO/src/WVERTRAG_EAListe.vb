Option Explicit On
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class WVERTRAG_EAListe
  ''' <summary>
  ''' Holds the rows of the last Load, keyed by their 1-based load position. It is created in New
  ''' and must exist before Load clears it.
  ''' </summary>
  Private lstWVERTRAG_EA As SortedList


  ''' <summary>
  ''' Replaces the list contents with rows of WVERTRAG_EA. gSQLlimit goes between SELECT and *, and
  ''' gSQLwhere is appended after the table name as given, so it has to bring its own WHERE keyword.
  ''' With two empty strings, every row is loaded. On an error, the rows added so far stay in the
  ''' list.
  ''' </summary>
  Public Sub Load_WVERTRAG_EA_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
    On Error GoTo Err_Load_WVERTRAG_EA

    Dim oWVERTRAG As WVERTRAG_EA
    Dim xHeader As Long
    Dim mSQL As String
    Dim oCmd As OleDb.OleDbCommand
    Dim oReader As OleDb.OleDbDataReader

    lstWVERTRAG_EA.Clear()

    mSQL = "SELECT " & gSQLlimit & " * FROM WVERTRAG_EA " & gSQLwhere

    oCmd = New OleDb.OleDbCommand(mSQL, gCnn)
    oReader = oCmd.ExecuteReader()
    While oReader.Read()
      ' xHeader starts at 0, so the keys run 1, 2, 3 in reader order, and the sorted list keeps
      ' the order of the query.
      xHeader = xHeader + 1
      oWVERTRAG = New WVERTRAG_EA

      oWVERTRAG.WVEwvnr = CheckDBNull(oReader("WVEwvnr"), enumObjectType.[Long])
      oWVERTRAG.WVEeanr = CheckDBNull(oReader("WVEeanr"), enumObjectType.[Long])
      oWVERTRAG.WVEbezeichnung = CheckDBNull(oReader("WVEbezeichnung"), enumObjectType.[String])
      oWVERTRAG.WVEabzugsart = CheckDBNull(oReader("WVEabzugsart"), enumObjectType.[String])
      oWVERTRAG.WVEprozent = CheckDBNull(oReader("WVEprozent"), enumObjectType.[Decimal])
      oWVERTRAG.WVEtage = CheckDBNull(oReader("WVEtage"), enumObjectType.[Long])
      oWVERTRAG.WVEtageTR = CheckDBNull(oReader("WVEtageTR"), enumObjectType.[Long])
      oWVERTRAG.WVEbetrag = CheckDBNull(oReader("WVEbetrag"), enumObjectType.[Decimal])
      oWVERTRAG.WVEbezugsgroesse = CheckDBNull(oReader("WVEbezugsgroesse"), enumObjectType.[String])
      oWVERTRAG.WVEberbastr = CheckDBNull(oReader("WVEberbastr"), enumObjectType.[String])
      oWVERTRAG.WVEberbassr = CheckDBNull(oReader("WVEberbassr"), enumObjectType.[String])
      oWVERTRAG.WVEeinmal = CheckDBNull(oReader("WVEeinmal"), enumObjectType.[String])
      oWVERTRAG.WVEaeda = CheckDBNull(oReader("WVEaeda"), enumObjectType.[Date])
      oWVERTRAG.WVEaeuser = CheckDBNull(oReader("WVEaeuser"), enumObjectType.[String])
      oWVERTRAG.WVEerda = CheckDBNull(oReader("WVEerda"), enumObjectType.[Date])
      oWVERTRAG.WVEeruser = CheckDBNull(oReader("WVEeruser"), enumObjectType.[String])

      lstWVERTRAG_EA.Add(xHeader, oWVERTRAG)
    End While

    oReader.Close()

    Exit Sub

Err_Load_WVERTRAG_EA:
    If Not oReader Is Nothing AndAlso Not oReader.IsClosed Then oReader.Close()
    MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Load_WVERTRAG_EA")
    Exit Sub

  End Sub

  ''' <summary>
  ''' Looks up by the load position key from Load, not by a column value. A key outside 1 to Count
  ''' gives Nothing, and any exception also yields Nothing.
  ''' </summary>
  Public Function Get_WVERTRAG_EA(ByVal mWVEwvnr As Long) As WVERTRAG_EA

    Try
      Get_WVERTRAG_EA = lstWVERTRAG_EA.Item(mWVEwvnr)
    Catch
      Get_WVERTRAG_EA = Nothing
    End Try

  End Function


  ''' <summary>
  ''' The setter ignores its value, so the count changes only through Load.
  ''' </summary>
  Public Property Count_WVERTRAG_EA() As Long
    Get
      Count_WVERTRAG_EA = lstWVERTRAG_EA.Count
    End Get
    Set(ByVal Value As Long)
    End Set
  End Property

  Public Sub New()
    lstWVERTRAG_EA = New SortedList
  End Sub

End Class
