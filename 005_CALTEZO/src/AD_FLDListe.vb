Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GCON
Imports VI = Infragistics.Win.UltraWinEditors
Public Class AD_FLDListe

       ''' <summary>
       ''' Holds the loaded rows keyed by a 1-based Long counter in read order, not by any column
       ''' value. Load_AD_FLD_Liste fills it with AD_FLD objects, while Load_AD_FLD_ListeSuch fills
       ''' it with bare ADFadnr or TSTadnr values.
       ''' </summary>
       Private lstAD_FLD As SortedList

       Public Sub New()
           MyBase.New()
           lstAD_FLD = New SortedList
       End Sub

       ''' <summary>
       ''' gSQLlimit is spliced between SELECT and the column list, and gSQLwhere is appended after
       ''' the join, so the caller supplies the keywords. For example, "TOP 10" and "WHERE ADFadnr =
       ''' 5" give SELECT TOP 10 * FROM AD_FLD LEFT JOIN FLDREF ... WHERE ADFadnr = 5, and two empty
       ''' strings load every row.
       ''' </summary>
       Public Sub Load_AD_FLD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

           On Error GoTo Err_Handler

           Dim objAD_FLD As AD_FLD
           Dim gRecSet As OleDb.OleDbCommand
           Dim gRecReader As OleDb.OleDbDataReader
           Dim gSQLString As String
           Dim lCounter As Long

           ' Clearing first makes the list reflect only the latest load; if a later row fails, the
           ' rows read before it stay in the list.
           lstAD_FLD.Clear()

           gSQLString = "SELECT " & gSQLlimit & " * FROM AD_FLD LEFT JOIN FLDREF on AD_FLD.ADFnr = FLDREF.FLDnr " & gSQLwhere

           gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)

           gRecReader = gRecSet.ExecuteReader

           Do While gRecReader.Read
               lCounter = lCounter + 1
               objAD_FLD = New AD_FLD
               objAD_FLD.ADFadnr = syFunktionen.CheckDBNull(gRecReader.Item("ADFadnr"), enumObjectType.IntType)
               objAD_FLD.ADFnr = syFunktionen.CheckDBNull(gRecReader.Item("ADFnr"), enumObjectType.IntType)
               objAD_FLD.ADFpos = syFunktionen.CheckDBNull(gRecReader.Item("ADFpos"), enumObjectType.IntType)
               objAD_FLD.ADFwert = syFunktionen.CheckDBNull(gRecReader.Item("ADFwert"), enumObjectType.StrType)
               ' The underscore fields come from the left-joined FLDREF row; an AD_FLD row with no
               ' matching FLDnr yields nulls here, which pass through CheckDBNull like the other
               ' columns.
               objAD_FLD._FLDname = syFunktionen.CheckDBNull(gRecReader.Item("FLDname"), enumObjectType.StrType)
               objAD_FLD._FLDsort = syFunktionen.CheckDBNull(gRecReader.Item("FLDsort"), enumObjectType.IntType)
               objAD_FLD._FLDtyp = syFunktionen.CheckDBNull(gRecReader.Item("FLDtyp"), enumObjectType.StrType)
               objAD_FLD._FLDcodeart = syFunktionen.CheckDBNull(gRecReader.Item("FLDcodeart"), enumObjectType.StrType)
               objAD_FLD._FLDformat = syFunktionen.CheckDBNull(gRecReader.Item("FLDformat"), enumObjectType.StrType)
               objAD_FLD._FLDlaenge = syFunktionen.CheckDBNull(gRecReader.Item("FLDlaenge"), enumObjectType.IntType)
               objAD_FLD._FLDdez = syFunktionen.CheckDBNull(gRecReader.Item("FLDdez"), enumObjectType.IntType)

               lstAD_FLD.Add(lCounter, objAD_FLD)

           Loop

           gRecReader.Close()

           Exit Sub

Err_Handler:

           If Not gRecReader Is Nothing AndAlso Not gRecReader.IsClosed Then gRecReader.Close()

           ' The error is only shown to the user and the Sub returns normally, so callers get no
           ' error signal.
           MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_FLD")

       End Sub


       Public Sub Load_AD_FLD_ListeSuch(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal xSelect As String = "", Optional ByVal xComboContain As Boolean = False)

           On Error GoTo Err_Handler

           Dim gRecSet As OleDb.OleDbCommand
           Dim gRecReader As OleDb.OleDbDataReader
           Dim gSQLString As String
           Dim lCounter As Long
           Dim xSelFeld As String

           lstAD_FLD.Clear()

           ' Without xSelect the query reads ADFadnr straight from AD_FLD. xComboContain adds the
           ' FLDREF and CODE_POS joins, matched by code name and index, so gSQLwhere can also
           ' filter on code table columns.
           If xSelect = "" Then
               gSQLString = "SELECT " & gSQLlimit & " ADFadnr FROM AD_FLD " & gSQLwhere
               If xComboContain Then
                   gSQLString = "SELECT " & gSQLlimit & " ADFadnr FROM (AD_FLD left join FLDREF on AD_FLD.ADFnr = FLDREF.FLDnr) " & _
                       " left join CODE_POS on FLDREF.FLDcodeart = CODE_POS.CTPcodename and AD_FLD.ADFwert = CODE_POS.CTPindex " & gSQLwhere
               End If
               xSelFeld = "ADF"
           Else
               ' A non-empty xSelect becomes a subquery aliased TST that must return TSTadnr and
               ' is inner-joined to AD_FLD. When the trimmed gSQLwhere is exactly "GROUP BY
               ' ADFadnr", xSelect runs unchanged instead, gSQLlimit and xComboContain are
               ' ignored, and TSTadnr is read.
               If Trim(gSQLwhere) <> "GROUP BY ADFadnr" Then
                   gSQLString = "SELECT " & gSQLlimit & " ADFadnr FROM (" & xSelect & ") AS TST INNER JOIN AD_FLD on TST.TSTadnr = AD_FLD.ADFadnr " & gSQLwhere
                   If xComboContain Then
                       gSQLString = "SELECT " & gSQLlimit & " ADFadnr FROM (((" & xSelect & ") AS TST " & _
                                    "INNER JOIN AD_FLD on TST.TSTadnr = AD_FLD.ADFadnr) " & _
                                    "left join FLDREF on AD_FLD.ADFnr = FLDREF.FLDnr) " & _
                                    "left join CODE_POS on FLDREF.FLDcodeart = CODE_POS.CTPcodename and AD_FLD.ADFwert = CODE_POS.CTPindex " & _
                                    gSQLwhere
                   End If
                   xSelFeld = "ADF"
               Else
                   gSQLString = xSelect
                   xSelFeld = "TST"
               End If
           End If

           gRecSet = New OleDb.OleDbCommand(gSQLString, gCnn)

           gRecReader = gRecSet.ExecuteReader

           ' xSelFeld picks the column read per row; because entries are keyed by counter, the
           ' same ADFadnr appears once per returned row unless the query groups.
           Do While gRecReader.Read
               lCounter = lCounter + 1
               If xSelFeld = "ADF" Then
                   lstAD_FLD.Add(lCounter, syFunktionen.CheckDBNull(gRecReader.Item("ADFadnr"), enumObjectType.IntType))
               End If
               If xSelFeld = "TST" Then
                   lstAD_FLD.Add(lCounter, syFunktionen.CheckDBNull(gRecReader.Item("TSTadnr"), enumObjectType.IntType))
               End If
           Loop

           gRecReader.Close()

           Exit Sub

Err_Handler:

           If Not gRecReader Is Nothing AndAlso Not gRecReader.IsClosed Then gRecReader.Close()

           MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_FLD")

       End Sub

       ''' <summary>
       ''' The argument is the load position, not an ADFadnr value, and a position with no entry
       ''' gives Nothing. After Load_AD_FLD_ListeSuch the stored numbers fail the cast to AD_FLD and
       ''' the Catch returns Nothing.
       ''' </summary>
       Public Function Get_AD_FLD(ByVal mADFadnr As Long) As AD_FLD

           Try
               Get_AD_FLD = CType(lstAD_FLD.Item(mADFadnr), AD_FLD)
           Catch
               Get_AD_FLD = Nothing
           End Try

       End Function


       ''' <summary>
       ''' Counterpart for lists from Load_AD_FLD_ListeSuch: returns the number stored at that
       ''' position, 0 for a missing position, and 0 via the Catch when the entry is an AD_FLD
       ''' object.
       ''' </summary>
       Public Function Get_AD_FLD_such(ByVal mADFadnr As Long) As Long

           Try
               Get_AD_FLD_such = lstAD_FLD.Item(mADFadnr)
           Catch
               Get_AD_FLD_such = 0
           End Try


       End Function

       ''' <summary>
       ''' The setter discards its value; the count changes only through the load methods.
       ''' </summary>
       Public Property Count_AD_FLD() As Long
           Get
               Return lstAD_FLD.Count
           End Get
           Set(ByVal Value As Long)
           End Set
       End Property

End Class
