Imports System.Collections
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class GFALL_PJListe
  ''' <summary>
  ''' Rows are keyed by a running counter starting at 1, not by GFPgfnummer.
  ''' </summary>
  Dim lstGFALL_PJ As New SortedList
  Sub Load_GFALL_PJ_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
    Dim gCom As OleDb.OleDbCommand
    Dim idr As OleDb.OleDbDataReader
    Dim gNewGFALL_PJ As GFALL_PJ
    Dim gsql As String
    Dim mlfdnr As Long
    ' The list is cleared before the query, so callers never see rows from an earlier load.
    lstGFALL_PJ.Clear()
    On Error GoTo Err_Load_GFALL_PJ_Liste

    gsql = "SELECT " & gSQLlimit & " * FROM GFALL_PJ " & gSQLwhere
    gCom = New OleDb.OleDbCommand(gsql, GCON.syKonstanten.gCnn)
    idr = gCom.ExecuteReader()
    While idr.Read()
      mlfdnr = mlfdnr + 1
      gNewGFALL_PJ = New GFALL_PJ
      gNewGFALL_PJ.GFPgfnummer = CheckDBNull(idr.Item("GFPgfnummer"), enumObjectType.LongType)
      gNewGFALL_PJ.GFPprojektnr = CheckDBNull(idr.Item("GFPprojektnr"), enumObjectType.LongType)

      lstGFALL_PJ.Add(mlfdnr, gNewGFALL_PJ)
    End While

    idr.Close()
    Exit Sub
Err_Load_GFALL_PJ_Liste:
    Dim Msg As String
    Msg = CStr(Err.Number) & " " & Err.Description
    ' idr is Nothing when ExecuteReader failed, so the reader is closed only if it exists and is
    ' still open.
    If Not idr Is Nothing AndAlso Not idr.IsClosed Then idr.Close()
    MsgBox(Msg, MsgBoxStyle.Critical, "Fehler in Load_GFALL_PJ")
  End Sub
  Public Function Get_GFALL_PJ(ByVal mGFPgfnummer As Long) As GFALL_PJ
    Try
      ' The lookup compares against row-number keys; a number not present as a key yields Nothing.
      Return lstGFALL_PJ.Item(mGFPgfnummer)
    Catch
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' Assigning to this property has no effect.
  ''' </summary>
  Public Property Count_GFALL_PJ() As Long
    Get
      Return lstGFALL_PJ.Count
    End Get
    Set(ByVal Value As Long)
    End Set
  End Property

End Class
