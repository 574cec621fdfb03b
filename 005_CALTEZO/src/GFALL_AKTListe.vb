Imports System.Collections
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class GFALL_AKTListe
  ''' <summary>
  ''' Rows are keyed by a running Long counter (1, 2, 3 …) in the order the reader returns them, so
  ''' the sort order matches the query order and not any column value.
  ''' </summary>
  Dim lstGFALL_AKT As New SortedList
  ''' <summary>
  ''' gSQLlimit is placed between SELECT and the column list, and gSQLwhere is appended after the
  ''' table name exactly as given, so either may be an empty string.
  ''' </summary>
  Sub Load_GFALL_AKT_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
    Dim gCom As OleDb.OleDbCommand
    Dim idr As OleDb.OleDbDataReader
    Dim gNewGFALL_AKT As GFALL_AKT
    Dim gsql As String
    Dim mlfdnr As Long
    ' The list is emptied before the error handler is armed. A failed load therefore leaves only
    ' the rows read before the failure.
    lstGFALL_AKT.Clear()
    On Error GoTo Err_Load_GFALL_AKT_Liste

    gsql = "SELECT " & gSQLlimit & " * FROM GFALL_AKT " & gSQLwhere
    gCom = New OleDb.OleDbCommand(gsql, GCON.syKonstanten.gCnn)
    idr = gCom.ExecuteReader()
    While idr.Read()
      ' mlfdnr starts at the Long default of 0, so the first row gets key 1.
      mlfdnr = mlfdnr + 1
      gNewGFALL_AKT = New GFALL_AKT
      ' Each column is read by name and passed through CheckDBNull with the target type, so
      ' database NULLs are converted there rather than assigned directly.
      gNewGFALL_AKT.GFAgfnummer = CheckDBNull(idr.Item("GFAgfnummer"), enumObjectType.LongType)
      gNewGFALL_AKT.GFApos = CheckDBNull(idr.Item("GFApos"), enumObjectType.LongType)
      gNewGFALL_AKT.GFAkvnummer = CheckDBNull(idr.Item("GFAkvnummer"), enumObjectType.LongType)
      gNewGFALL_AKT.GFAwvnummer = CheckDBNull(idr.Item("GFAwvnummer"), enumObjectType.LongType)
      gNewGFALL_AKT.GFAbezeichnung = CheckDBNull(idr.Item("GFAbezeichnung"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAart = CheckDBNull(idr.Item("GFAart"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAvorlage = CheckDBNull(idr.Item("GFAvorlage"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAstoreid = CheckDBNull(idr.Item("GFAstoreid"), enumObjectType.LongType)
      gNewGFALL_AKT.GFApgm = CheckDBNull(idr.Item("GFApgm"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAjournal = CheckDBNull(idr.Item("GFAjournal"), enumObjectType.IntType)
      gNewGFALL_AKT.GFAloek = CheckDBNull(idr.Item("GFAloek"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAaeda = CheckDBNull(idr.Item("GFAaeda"), enumObjectType.DatumType)
      gNewGFALL_AKT.GFAaeuser = CheckDBNull(idr.Item("GFAaeuser"), enumObjectType.StrType)
      gNewGFALL_AKT.GFAerda = CheckDBNull(idr.Item("GFAerda"), enumObjectType.DatumType)
      gNewGFALL_AKT.GFAeruser = CheckDBNull(idr.Item("GFAeruser"), enumObjectType.StrType)

      ' The key is the row counter, not GFAgfnummer, so duplicate GFAgfnummer values do not
      ' collide.
      lstGFALL_AKT.Add(mlfdnr, gNewGFALL_AKT)
    End While

    idr.Close()
    Exit Sub
Err_Load_GFALL_AKT_Liste:
    ' idr is still Nothing if ExecuteReader itself failed, hence the check before closing.
    If Not idr Is Nothing AndAlso Not idr.IsClosed Then idr.Close()
    MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_AKT")
  End Sub
  Public Function Get_GFALL_AKT(ByVal mGFAgfnummer As Long) As GFALL_AKT
    Try
      ' The argument is matched against the running row-number keys, so 1 returns the first row
      ' loaded. A non-generic SortedList returns Nothing for an absent key.
      Return lstGFALL_AKT.Item(mGFAgfnummer)
    Catch
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' The setter discards its value, so the count always reflects the rows held from the last load.
  ''' </summary>
  Public Property Count_GFALL_AKT() As Long
    Get
      Return lstGFALL_AKT.Count
    End Get
    Set(ByVal Value As Long)
    End Set
  End Property

End Class
