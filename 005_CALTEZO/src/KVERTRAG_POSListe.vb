Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Reads rows of the KVERTRAG_POS table through the shared OleDb connection gCnn and holds them in
''' an in-memory sorted list of KVERTRAG_POS objects, which callers then read by position and count.
''' Each of the three loaders empties the list before filling it, so a load replaces the result of
''' any earlier one. A loader must run before Get_KVERTRAG_POS or Count_KVERTRAG_POS returns
''' anything. Keys are a running counter 1..n in read order, not database keys. Errors are shown in
''' a message box, and the list keeps whatever rows were added before the failure.
''' </summary>
Public Class KVERTRAG_POSListe
    ''' <summary>
    ''' Keys are Long counters starting at 1, and SortedList orders them numerically, so enumeration
    ''' order matches the order in which rows were read.
    ''' </summary>
    Dim lstKVERTRAG_POS As SortedList
    Public Sub New()
        lstKVERTRAG_POS = New SortedList
    End Sub

    ''' <summary>
    ''' Both arguments are pasted into the SQL verbatim. gSQLlimit goes between SELECT and *, and
    ''' gSQLwhere goes after the table name. For example, "TOP 10" and "WHERE KVPvertragsnr = 5"
    ''' give "SELECT TOP 10 * FROM KVERTRAG_POS  WHERE KVPvertragsnr = 5". Two empty strings read
    ''' the whole table. An ORDER BY placed in gSQLwhere decides the key order.
    ''' </summary>
    Public Sub Load_KVERTRAG_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lngCount As Long
        Dim oKVERTRAG_POS As KVERTRAG_POS
        Dim gSQLString As String
        Dim objCmd As OleDbCommand
        Dim gSQLReader As OleDbDataReader

        ' Clearing first means a failed load leaves only the rows read before the error, never
        ' rows from an earlier load.
        lstKVERTRAG_POS.Clear()
        On Error GoTo Err_

        gSQLString = "SELECT " & gSQLlimit & " * FROM KVERTRAG_POS  " & gSQLwhere
        objCmd = New OleDbCommand(gSQLString, gCnn)
        gSQLReader = objCmd.ExecuteReader()

        While gSQLReader.Read()
            ' lngCount starts at the Long default of 0, so the first row gets key 1 and the keys
            ' stay unique for the Add below.
            lngCount = lngCount + 1
            oKVERTRAG_POS = New KVERTRAG_POS
            ' Columns are read by name, so a column missing from the result set raises an error
            ' that jumps to Err_. Each value is converted by CheckDBNull according to the type tag
            ' passed with it.
            oKVERTRAG_POS.KVPvertragsnr = CheckDBNull(gSQLReader("KVPvertragsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPposnr = CheckDBNull(gSQLReader("KVPposnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPpositionsart = CheckDBNull(gSQLReader("KVPpositionsart"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPtext = CheckDBNull(gSQLReader("KVPtext"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPzahlung = CheckDBNull(gSQLReader("KVPzahlung"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPanteilproz = CheckDBNull(gSQLReader("KVPanteilproz"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmwstkz = CheckDBNull(gSQLReader("KVPmwstkz"), enumObjectType.TYPEint)
            oKVERTRAG_POS.KVPmwstproz = CheckDBNull(gSQLReader("KVPmwstproz"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPnetto = CheckDBNull(gSQLReader("KVPnetto"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmwst = CheckDBNull(gSQLReader("KVPmwst"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPbrutto = CheckDBNull(gSQLReader("KVPbrutto"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPangefordert = CheckDBNull(gSQLReader("KVPangefordert"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVParechnungsnr = CheckDBNull(gSQLReader("KVParechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVParechnungspos = CheckDBNull(gSQLReader("KVParechnungspos"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPfaellig = CheckDBNull(gSQLReader("KVPfaellig"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPzahlungerwartet = CheckDBNull(gSQLReader("KVPzahlungerwartet"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPdatbezahlt = CheckDBNull(gSQLReader("KVPdatbezahlt"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPirechnungsnr = CheckDBNull(gSQLReader("KVPirechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPirechnungspos = CheckDBNull(gSQLReader("KVPirechnungspos"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPmenge = CheckDBNull(gSQLReader("KVPmenge"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmeh = CheckDBNull(gSQLReader("KVPmeh"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPpreis = CheckDBNull(gSQLReader("KVPpreis"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmrechnungsnr = CheckDBNull(gSQLReader("KVPmrechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPaufZA = CheckDBNull(gSQLReader("KVPaufZA"), enumObjectType.TYPEint)
            oKVERTRAG_POS.KVPeinbehalt = CheckDBNull(gSQLReader("KVPeinbehalt"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmmxls = CheckDBNull(gSQLReader("KVPmmxls"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPjahr = CheckDBNull(gSQLReader("KVPjahr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPthz = CheckDBNull(gSQLReader("KVPthz"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPloek = CheckDBNull(gSQLReader("KVPloek"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPaeda = CheckDBNull(gSQLReader("KVPaeda"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPaeuser = CheckDBNull(gSQLReader("KVPaeuser"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPerda = CheckDBNull(gSQLReader("KVPerda"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPeruser = CheckDBNull(gSQLReader("KVPeruser"), enumObjectType.TYPEstr)

            lstKVERTRAG_POS.Add(lngCount, oKVERTRAG_POS)
        End While
        gSQLReader.Close()
        Exit Sub
Err_:
        ' The reader may still be Nothing if the error happened before ExecuteReader returned, so
        ' it is checked before closing to avoid a second error inside the handler.
        If Not gSQLReader Is Nothing AndAlso Not gSQLReader.IsClosed Then gSQLReader.Close()
        ' The sub then returns normally, so a caller sees a failure only through the message box
        ' and a short or empty list.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_POS")
    End Sub

    ''' <summary>
    ''' Loads the distinct payment codes used by the positions of one contract, each joined to its
    ''' CODE_POS text and sort value. For nLand other than "A", the code set "ZAHLUNGSTERMIN_" &amp;
    ''' nLand is tried first. For example, "D" tries ZAHLUNGSTERMIN_D and falls back to the plain
    ''' ZAHLUNGSTERMIN set if that returns no rows. Only KVPzahlung and the _CTP fields are filled;
    ''' all other fields of each object keep their defaults.
    ''' </summary>
    Public Sub Load_KVERTRAG_POS_Zahlungstermine_Liste(ByVal nVertragsnr As Long, ByVal nLand As String)
        Dim lngCount As Long
        Dim oKVERTRAG_POS As KVERTRAG_POS
        Dim gSQLString As String
        Dim objCmd As OleDbCommand
        Dim gSQLReader As OleDbDataReader
        Dim blnLandParameter As Boolean

        lstKVERTRAG_POS.Clear()
        On Error GoTo Err_

        If nLand <> "A" Then
            ' The CTPcodename test sits in the WHERE clause, so positions without a matching code
            ' row drop out despite the LEFT JOIN. GROUP BY collapses positions sharing one payment
            ' code into a single row, ordered by CTPsort. nVertragsnr is concatenated in as a
            ' number.
            gSQLString = "SELECT KVERTRAG_POS.KVPzahlung, CODE_POS.CTPsort, CODE_POS.CTPtxt1, CODE_POS.CTPtxt2, CODE_POS.CTPtxt3 FROM KVERTRAG_POS LEFT JOIN CODE_POS ON KVERTRAG_POS.KVPzahlung = CODE_POS.CTPindex WHERE KVPvertragsnr = " & nVertragsnr & " AND CODE_POS.CTPcodename = ? GROUP BY KVPzahlung, CTPtxt1, CTPtxt2, CTPtxt3, CTPsort ORDER BY CODE_POS.CTPsort"
            objCmd = New OleDbCommand(gSQLString, gCnn)
            ' OleDb binds ? placeholders by position, so the parameter name is not matched against
            ' the SQL; only the order of added parameters counts.
            objCmd.Parameters.AddWithValue("@CTPcodename", "ZAHLUNGSTERMIN_" & nLand)
            blnLandParameter = True
            ' This reader serves only as a probe for rows; its data is discarded, and the chosen
            ' query is run again below.
            gSQLReader = objCmd.ExecuteReader()
            If Not gSQLReader.HasRows() Then
                gSQLString = "SELECT KVERTRAG_POS.KVPzahlung, CODE_POS.CTPsort, CODE_POS.CTPtxt1, CODE_POS.CTPtxt2, CODE_POS.CTPtxt3 FROM KVERTRAG_POS LEFT JOIN CODE_POS ON KVERTRAG_POS.KVPzahlung = CODE_POS.CTPindex WHERE KVPvertragsnr = " & nVertragsnr & " AND CODE_POS.CTPcodename = 'ZAHLUNGSTERMIN' GROUP BY KVPzahlung, CTPtxt1, CTPtxt2, CTPtxt3, CTPsort ORDER BY CODE_POS.CTPsort"
                ' The flag records whether the query that finally runs contains the ? placeholder.
                blnLandParameter = False
            End If
            gSQLReader.Close()
        Else
            gSQLString = "SELECT KVERTRAG_POS.KVPzahlung, CODE_POS.CTPsort, CODE_POS.CTPtxt1, CODE_POS.CTPtxt2, CODE_POS.CTPtxt3 FROM KVERTRAG_POS LEFT JOIN CODE_POS ON KVERTRAG_POS.KVPzahlung = CODE_POS.CTPindex WHERE KVPvertragsnr = " & nVertragsnr & " AND CODE_POS.CTPcodename = 'ZAHLUNGSTERMIN' GROUP BY KVPzahlung, CTPtxt1, CTPtxt2, CTPtxt3, CTPsort ORDER BY CODE_POS.CTPsort"
        End If

        ' A new command is built for whichever SQL was chosen. A parameter is added only for the
        ' country-specific query, because the fallback and the "A" query name the code set
        ' literally.
        objCmd = New OleDbCommand(gSQLString, gCnn)
        If blnLandParameter Then
            objCmd.Parameters.AddWithValue("@CTPcodename", "ZAHLUNGSTERMIN_" & nLand)
        End If
        gSQLReader = objCmd.ExecuteReader()

        While gSQLReader.Read()
            lngCount = lngCount + 1
            oKVERTRAG_POS = New KVERTRAG_POS
            oKVERTRAG_POS.KVPzahlung = CheckDBNull(gSQLReader("KVPzahlung"), enumObjectType.TYPEstr)
            ' The CODE_POS values go into the underscore-prefixed fields of KVERTRAG_POS, separate
            ' from the fields mapped from table columns.
            oKVERTRAG_POS._CTPsort = CheckDBNull(gSQLReader("CTPsort"), enumObjectType.TYPElng)
            oKVERTRAG_POS._CTPtxt1 = CheckDBNull(gSQLReader("CTPtxt1"), enumObjectType.TYPEstr)
            oKVERTRAG_POS._CTPtxt2 = CheckDBNull(gSQLReader("CTPtxt2"), enumObjectType.TYPEstr)
            oKVERTRAG_POS._CTPtxt3 = CheckDBNull(gSQLReader("CTPtxt3"), enumObjectType.TYPEstr)
            lstKVERTRAG_POS.Add(lngCount, oKVERTRAG_POS)
        End While
        gSQLReader.Close()
        Exit Sub
Err_:
        If Not gSQLReader Is Nothing AndAlso Not gSQLReader.IsClosed Then gSQLReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_POS")
    End Sub

    ''' <summary>
    ''' Loads every position of the project's contracts whose KVKvertragsart is '2'. The conditions
    ''' on KVERTRAG columns in WHERE drop positions that have no matching contract. The field
    ''' mapping repeats Load_KVERTRAG_POS_Liste, so a new column must be added in both places.
    ''' Without an ORDER BY, key order follows the row order returned by the database.
    ''' </summary>
    Public Sub Load_KVERTRAG_POS_Liste_GU(nProjektnr As Long)
        Dim lngCount As Long
        Dim oKVERTRAG_POS As KVERTRAG_POS
        Dim gSQLString As String
        Dim objCmd As OleDbCommand
        Dim gSQLReader As OleDbDataReader

        lstKVERTRAG_POS.Clear()
        On Error GoTo Err_

        gSQLString = "SELECT KVERTRAG_POS.* from KVERTRAG_POS LEFT JOIN KVERTRAG on KVPvertragsnr = KVKvertragsnr WHERE KVERTRAG.KVKprojektnr = " & nProjektnr & " AND KVERTRAG.KVKvertragsart = '2'"
        objCmd = New OleDbCommand(gSQLString, gCnn)
        gSQLReader = objCmd.ExecuteReader()

        While gSQLReader.Read()
            lngCount = lngCount + 1
            oKVERTRAG_POS = New KVERTRAG_POS
            oKVERTRAG_POS.KVPvertragsnr = CheckDBNull(gSQLReader("KVPvertragsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPposnr = CheckDBNull(gSQLReader("KVPposnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPpositionsart = CheckDBNull(gSQLReader("KVPpositionsart"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPtext = CheckDBNull(gSQLReader("KVPtext"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPzahlung = CheckDBNull(gSQLReader("KVPzahlung"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPanteilproz = CheckDBNull(gSQLReader("KVPanteilproz"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmwstkz = CheckDBNull(gSQLReader("KVPmwstkz"), enumObjectType.TYPEint)
            oKVERTRAG_POS.KVPmwstproz = CheckDBNull(gSQLReader("KVPmwstproz"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPnetto = CheckDBNull(gSQLReader("KVPnetto"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmwst = CheckDBNull(gSQLReader("KVPmwst"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPbrutto = CheckDBNull(gSQLReader("KVPbrutto"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPangefordert = CheckDBNull(gSQLReader("KVPangefordert"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVParechnungsnr = CheckDBNull(gSQLReader("KVParechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVParechnungspos = CheckDBNull(gSQLReader("KVParechnungspos"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPfaellig = CheckDBNull(gSQLReader("KVPfaellig"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPzahlungerwartet = CheckDBNull(gSQLReader("KVPzahlungerwartet"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPdatbezahlt = CheckDBNull(gSQLReader("KVPdatbezahlt"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPirechnungsnr = CheckDBNull(gSQLReader("KVPirechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPirechnungspos = CheckDBNull(gSQLReader("KVPirechnungspos"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPmenge = CheckDBNull(gSQLReader("KVPmenge"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmeh = CheckDBNull(gSQLReader("KVPmeh"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPpreis = CheckDBNull(gSQLReader("KVPpreis"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmrechnungsnr = CheckDBNull(gSQLReader("KVPmrechnungsnr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPaufZA = CheckDBNull(gSQLReader("KVPaufZA"), enumObjectType.TYPEint)
            oKVERTRAG_POS.KVPeinbehalt = CheckDBNull(gSQLReader("KVPeinbehalt"), enumObjectType.TYPEdec)
            oKVERTRAG_POS.KVPmmxls = CheckDBNull(gSQLReader("KVPmmxls"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPjahr = CheckDBNull(gSQLReader("KVPjahr"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPthz = CheckDBNull(gSQLReader("KVPthz"), enumObjectType.TYPElng)
            oKVERTRAG_POS.KVPloek = CheckDBNull(gSQLReader("KVPloek"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPaeda = CheckDBNull(gSQLReader("KVPaeda"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPaeuser = CheckDBNull(gSQLReader("KVPaeuser"), enumObjectType.TYPEstr)
            oKVERTRAG_POS.KVPerda = CheckDBNull(gSQLReader("KVPerda"), enumObjectType.TYPEdate)
            oKVERTRAG_POS.KVPeruser = CheckDBNull(gSQLReader("KVPeruser"), enumObjectType.TYPEstr)

            lstKVERTRAG_POS.Add(lngCount, oKVERTRAG_POS)
        End While
        gSQLReader.Close()
        Exit Sub
Err_:
        If Not gSQLReader Is Nothing AndAlso Not gSQLReader.IsClosed Then gSQLReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_POS")
    End Sub

    ''' <summary>
    ''' Despite the parameter name, the key is the running counter assigned by the loaders, not a
    ''' contract number. For example, after three rows were loaded, only 1, 2 and 3 find an entry. A
    ''' key with no entry gives Nothing.
    ''' </summary>
    Public Function Get_KVERTRAG_POS(ByVal mKVPvertragsnr As Long) As KVERTRAG_POS
        Try
            Get_KVERTRAG_POS = lstKVERTRAG_POS.Item(mKVPvertragsnr)
        Catch
            Get_KVERTRAG_POS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports how many rows the last load added, including a partial count after an error; a value
    ''' assigned to the property is ignored.
    ''' </summary>
    Public Property Count_KVERTRAG_POS() As Long
        Get
            Count_KVERTRAG_POS = lstKVERTRAG_POS.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
