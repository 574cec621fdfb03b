' Builds the DataTables behind selection lists: document folders, payment plans, construction
' lots, trade templates, trades and retention templates. Each loader reads through the shared
' OleDb connection gCnn, which must already be open. Most loaders return a key column plus
' "Bezeichnung", so a caller can bind the table straight to a list control. Several loaders put a
' placeholder row first or append control rows, and some return Nothing instead of an empty table,
' so callers have to test for Nothing. The On Error loaders skip errors 5 and 13 with Resume Next;
' any other error shows a message box titled with the method name and returns Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports GCON.syFunktionen.syFehlermeldung
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data.Common

Partial Public Class A_BO
    ''' <summary>
    ''' Returns a project's folders below xParent as a flat list, indented five spaces per level.
    ''' With xChilds True it walks the tree depth first, so each folder is followed directly by all
    ''' of its subfolders. With xChilds False only direct children are listed, and an "(ALLE)" row
    ''' with FLRid -1 may be offered. At the top level an "(ohne)" row with FLRid 0 comes first, and
    ''' every row carries a DOKFLR object in column FLR.
    ''' </summary>
    Public Shared Function LadeOrdner(ByVal xLevel As Long, ByVal xProjektnr As Long, ByVal xParent As Long, Optional ByVal xChilds As Boolean = True) As DataTable
        Dim lCount As Integer
        Dim lText As String
        ' Forty spaces; the indentation for nested folders is cut from this string in the
        ' Substring step below.
        Dim lSpaces As String = "                                        "

        On Error GoTo ErrorHandler
        Dim myflr As New DOKFLR
        Dim lDataTable As New DataTable
        ' The recursive calls build the same columns, which their rows need because they are
        ' copied into this table with ImportRow.
        lDataTable.Columns.Add("FLRprojektnr", GetType(Long))
        lDataTable.Columns.Add("FLRid", GetType(Long))
        lDataTable.Columns.Add("FLRbezeichnung", GetType(String))
        lDataTable.Columns.Add("FLRparent", GetType(Long))
        lDataTable.Columns.Add("FLR", GetType(DOKFLR))

        Dim myFLRListe As New DOKFLRListe
        ' Only folders whose FLRparent equals xParent are loaded, so one call yields a single tree
        ' level, ordered by designation and then id. xParent 0 is treated as the top level below.
        myFLRListe.Load_DOKFLR_Liste("", "WHERE DOKFLR.FLRprojektnr = " & xProjektnr & " AND DOKFLR.FLRparent = " & xParent & " ORDER BY DOKFLR1.FLRbezeichnung, DOKFLR1.FLRid")

        'Keine Unterordner vorhanden
        If myFLRListe.Count_DOKFLR = 0 And xProjektnr <> 0 And xParent = 0 Then
            ' A project without top-level folders still needs its placeholder rows, because the
            ' loop that normally adds them does not run for an empty list.
            Dim xrow As DataRow
            ' "(ALLE)" is only offered in flat mode and comes before "(ohne)", the same order the
            ' loop uses when folders exist.
            If Not xChilds Then
                xrow = lDataTable.NewRow
                xrow("FLRprojektnr") = xProjektnr
                xrow("FLRid") = -1
                xrow("FLRparent") = 0
                xrow("FLRbezeichnung") = "(ALLE)"
                myflr = New DOKFLR
                myflr.FLRid = -1
                myflr.FLRbezeichnung = "(ALLE)"
                myflr.FLRprojektnr = xProjektnr
                myflr.FLRparent = 0
                xrow("FLR") = myflr
                lDataTable.Rows.Add(xrow)
            End If
            xrow = lDataTable.NewRow
            xrow("FLRprojektnr") = xProjektnr
            xrow("FLRid") = 0
            xrow("FLRparent") = 0
            xrow("FLRbezeichnung") = "(ohne)"
            myflr = New DOKFLR
            myflr.FLRid = 0
            myflr.FLRbezeichnung = "(ohne)"
            myflr.FLRprojektnr = xProjektnr
            myflr.FLRparent = 0
            xrow("FLR") = myflr
            lDataTable.Rows.Add(xrow)
        End If

        ' Same fallback without a project: only "(ohne)" with project number 0. A call with
        ' xParent other than 0 that finds no children adds no rows at all, which is what the
        ' recursion gets back for a leaf folder.
        If myFLRListe.Count_DOKFLR = 0 And xProjektnr = 0 And xParent = 0 Then
            Dim xrow As DataRow
            xrow = lDataTable.NewRow
            xrow("FLRprojektnr") = 0
            xrow("FLRid") = 0
            xrow("FLRparent") = 0
            xrow("FLRbezeichnung") = "(ohne)"
            myflr = New DOKFLR
            myflr.FLRid = 0
            myflr.FLRbezeichnung = "(ohne)"
            myflr.FLRprojektnr = xProjektnr
            myflr.FLRparent = 0
            xrow("FLR") = myflr
            lDataTable.Rows.Add(xrow)
        End If

        ' Get_DOKFLR is indexed from 1 to Count_DOKFLR; with an empty list the body never runs.
        For lCount = 1 To myFLRListe.Count_DOKFLR
            ' Placeholders are added once, before the first real folder and only at level 0, so
            ' recursive calls never repeat them inside the tree.
            If xLevel = 0 And lCount = 1 Then
                ' Project 0 gets no "(ALLE)" row, matching the empty-list case above.
                If Not xChilds And xProjektnr <> 0 Then
                    Dim xrow As DataRow
                    xrow = lDataTable.NewRow
                    xrow("FLRprojektnr") = xProjektnr
                    xrow("FLRid") = -1
                    xrow("FLRparent") = 0
                    xrow("FLRbezeichnung") = "(ALLE)"
                    myflr = New DOKFLR
                    myflr.FLRid = -1
                    myflr.FLRbezeichnung = "(ALLE)"
                    myflr.FLRprojektnr = xProjektnr
                    myflr.FLRparent = 0
                    xrow("FLR") = myflr
                    lDataTable.Rows.Add(xrow)
                End If

                Dim xrow2 As DataRow
                xrow2 = lDataTable.NewRow
                xrow2("FLRprojektnr") = xProjektnr
                xrow2("FLRid") = 0
                xrow2("FLRparent") = 0
                xrow2("FLRbezeichnung") = "(ohne)"
                myflr = New DOKFLR
                myflr.FLRid = 0
                myflr.FLRbezeichnung = "(ohne)"
                myflr.FLRprojektnr = xProjektnr
                myflr.FLRparent = 0
                xrow2("FLR") = myflr
                lDataTable.Rows.Add(xrow2)
            End If

            Dim xrow3 As DataRow
            xrow3 = lDataTable.NewRow
            xrow3("FLRprojektnr") = myFLRListe.Get_DOKFLR(lCount).FLRprojektnr
            xrow3("FLRid") = myFLRListe.Get_DOKFLR(lCount).FLRid
            xrow3("FLRparent") = myFLRListe.Get_DOKFLR(lCount).FLRparent
            ' The prefix is xLevel * 5 spaces taken from index 1 of lSpaces: level 0 adds nothing
            ' and level 2 adds 10 spaces before the name. Starting at index 1 leaves 39
            ' characters, so level 7 with 35 spaces is the deepest level that fits.
            xrow3("FLRbezeichnung") = lSpaces.Substring(1, xLevel * 5) & myFLRListe.Get_DOKFLR(lCount).FLRbezeichnung
            ' Real folders carry the DOKFLR taken from the loaded list; placeholder rows carry one
            ' built above.
            xrow3("FLR") = myFLRListe.Get_DOKFLR(lCount)
            lDataTable.Rows.Add(xrow3)

            ' FLRid 0 is skipped because a call with parent 0 would load the top level again and
            ' never end. The child call runs at xLevel + 1, so its rows come back indented one
            ' step further.
            If xChilds And myFLRListe.Get_DOKFLR(lCount).FLRid <> 0 Then
                Dim tempTable As DataTable
                tempTable = LadeOrdner(xLevel + 1, xProjektnr, myFLRListe.Get_DOKFLR(lCount).FLRid, xChilds)
                ' Each child row is inserted right after its parent, which gives a depth-first
                ' order, e.g. A, A1, A1a, A2, B.
                For Each lRow As DataRow In tempTable.Rows
                    lDataTable.ImportRow(lRow)
                Next
            End If
        Next lCount

        Return lDataTable

ErrorHandler:
        ' Error 5 (invalid procedure call or argument) and error 13 (type mismatch) resume at the
        ' statement after the one that failed, so the current cell stays unset and the row is
        ' still added. Any other error shows a message box and ends the call with Nothing.
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        lText = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeOrdner")
        Return Nothing

    End Function
    ''' <summary>
    ''' Lists the payment plans of a country. nBereich "**" drops the area filter; any other value
    ''' must match ZPKgrundlage. When nLeer is True, a blank row comes before all plans. Plans
    ''' flagged "*" in ZPKloek are skipped while reading, and the table is returned even when it is
    ''' empty.
    ''' </summary>
    Public Shared Function LadeZahlpläne(ByVal nBereich As String, ByVal nLand As String, Optional ByVal nLeer As Boolean = False) As DataTable
        Dim myCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        If nBereich <> "**" Then
            ' OleDb binds ? placeholders by position, not by name, so the land parameter has to be
            ' added before the area parameter. Nothing becomes an empty string so each parameter
            ' has a value.
            myCommand.CommandText = "SELECT * FROM ZAHLPLAN WHERE ZPKland = ? and ZPKgrundlage = ? ORDER BY ZPKsort, ZPKzpname"
            myCommand.Parameters.AddWithValue("@land", If(nLand, ""))
            myCommand.Parameters.AddWithValue("@bereich", If(nBereich, ""))
        Else
            myCommand.CommandText = "SELECT * FROM ZAHLPLAN WHERE ZPKland = ? ORDER BY ZPKsort, ZPKzpname"
            myCommand.Parameters.AddWithValue("@land", If(nLand, ""))
        End If
        ' gCnn is the shared connection and must be open before the reader is executed.
        myCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim lText As String
        Dim ZahlplanTable As New DataTable
        DataReaderObject = myCommand.ExecuteReader()

        ZahlplanTable.Columns.Add("Zahlplan", GetType(String))
        ZahlplanTable.Columns.Add("Bezeichnung", GetType(String))

        If nLeer Then
            Dim xrow As DataRow
            xrow = ZahlplanTable.NewRow
            ' The blank row holds a single space in both columns, not an empty string.
            xrow("Zahlplan") = " "
            xrow("Bezeichnung") = " "
            ZahlplanTable.Rows.Add(xrow)

        End If

        Do While DataReaderObject.Read()
            ' The "*" test runs here in code rather than in SQL, so only a ZPKloek equal to "*"
            ' after CheckDBNull removes a plan.
            If CheckDBNull(DataReaderObject("ZPKloek"), enumObjectType.StrType) <> "*" Then
                Dim xrow As DataRow
                xrow = ZahlplanTable.NewRow
                xrow("Zahlplan") = CheckDBNull(DataReaderObject("ZPKzpname"), enumObjectType.StrType)
                xrow("Bezeichnung") = CheckDBNull(DataReaderObject("ZPKbezeichnung"), enumObjectType.StrType)
                ZahlplanTable.Rows.Add(xrow)
            End If
        Loop
        DataReaderObject.Close()

        Return ZahlplanTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        lText = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeZahlpläne")

        Return Nothing

    End Function
    ''' <summary>
    ''' Lists only trades that occur in a project's MAENGEL records, with one row per distinct
    ''' group, number, designation and GEWnummer. The left join combined with the NOT NULL test on
    ''' GEWbezeichnung drops defects whose trade has no match in GEWERKE. An exception is shown with
    ''' its full text, and the function then ends without a Return, so the result is Nothing.
    ''' </summary>
    Public Shared Function LadeMängelGewerke(ByVal nProjektnr As Long) As DataTable
        Dim MyCommand As New OleDbCommand

        Try
            MyCommand.CommandText = "SELECT MNGgewgruppe, MNGgewerknr, GEWbezeichnung, GEWnummer from MAENGEL left join GEWERKE " &
                                "on (MAENGEL.MNGprojektnr = GEWERKE.GEWprojektnr and MAENGEL.MNGgewgruppe = GEWERKE.GEWgewgruppe and MAENGEL.MNGgewerknr = GEWERKE.GEWgewerknr) " &
                                "where MNGprojektnr = " & nProjektnr & " AND not GEWbezeichnung is NULL " &
                                "group by MNGgewgruppe, MNGgewerknr, GEWbezeichnung, GEWnummer " &
                                "ORDER BY MNGgewgruppe, MNGgewerknr"

            MyCommand.Connection = gCnn

            Dim DataReaderObject As OleDbDataReader
            DataReaderObject = MyCommand.ExecuteReader()

            Dim MyDataTable As New DataTable()
            MyDataTable.Columns.Add("Gewerk", GetType(String))
            MyDataTable.Columns.Add("Bezeichnung", GetType(String))

            Dim MyNewRow As DataRow
            ' A leading row with key "0" and a single space comes before all trades;
            ' LadeGewerkeMängel starts its list the same way.
            MyNewRow = MyDataTable.NewRow()
            MyNewRow("Gewerk") = "0"
            MyNewRow("Bezeichnung") = " "
            MyDataTable.Rows.Add(MyNewRow)

            Do While DataReaderObject.Read()
                MyNewRow = MyDataTable.NewRow()
                ' The key is GEWnummer, while the text is built from group and trade number. For
                ' example, group "A", number "3" and designation "Dach" give "A.3 - Dach".
                MyNewRow("Gewerk") = CheckDBNull(DataReaderObject("GEWnummer"), enumObjectType.StrType)
                MyNewRow("Bezeichnung") = CheckDBNull(DataReaderObject("MNGgewgruppe"), enumObjectType.StrType) & "." & CheckDBNull(DataReaderObject("MNGgewerknr"), enumObjectType.StrType) & " - " & CheckDBNull(DataReaderObject("GEWbezeichnung"), enumObjectType.StrType)
                MyDataTable.Rows.Add(MyNewRow)
            Loop
            DataReaderObject.Close()

            Return MyDataTable

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Fehler in LadeMängelGewerke")
        End Try

    End Function
    ''' <summary>
    ''' Lists every construction lot of a project, with the lot name in both columns. Unless
    ''' lNichtAlle is True, an empty row comes first. That row already counts, so Nothing is only
    ''' returned when lNichtAlle is True and the project has no lots.
    ''' </summary>
    Public Shared Function LadeBaulose_alle(ByVal lProjektnr As Long, Optional ByVal lNichtAlle As Boolean = False) As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        ' The numeric project number is written directly into the SQL text, with no parameter.
        MyCommand.CommandText = "SELECT * FROM BAULOS WHERE BLprojektnr = " & lProjektnr & " ORDER BY BLbaulos"
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim BaulosTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        BaulosTable.Columns.Add("Baulos", GetType(String))
        BaulosTable.Columns.Add("Bezeichnung", GetType(String))

        If Not lNichtAlle Then
            Dim xrow As DataRow
            xrow = BaulosTable.NewRow
            xrow("Baulos") = ""
            xrow("Bezeichnung") = ""
            BaulosTable.Rows.Add(xrow)
        End If

        Do While DataReaderObject.Read()
            Dim xrow As DataRow
            xrow = BaulosTable.NewRow
            xrow("Baulos") = CheckDBNull(DataReaderObject("BLbaulos"), enumObjectType.StrType)
            xrow("Bezeichnung") = CheckDBNull(DataReaderObject("BLbaulos"), enumObjectType.StrType)
            BaulosTable.Rows.Add(xrow)
        Loop
        DataReaderObject.Close()

        If BaulosTable.Rows.Count = 0 Then
            Return Nothing
        End If

        Return BaulosTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeBaulose")

        Return Nothing

    End Function
    ''' <summary>
    ''' Takes the lots from the trades instead of the BAULOS table: distinct, non-empty GEWbaulos
    ''' values of trades with GEWart '2'. There is no leading row, so a project without such trades
    ''' gives Nothing rather than an empty table.
    ''' </summary>
    Public Shared Function LadeBaulose(ByVal lProjektnr As Long) As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        MyCommand.CommandText = "SELECT GEWbaulos FROM GEWERKE WHERE GEWprojektnr = " & lProjektnr & " AND GEWart = '2' AND GEWbaulos <> ''  GROUP BY GEWbaulos ORDER BY GEWbaulos"
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim BaulosTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        BaulosTable.Columns.Add("Baulos", GetType(String))
        BaulosTable.Columns.Add("Bezeichnung", GetType(String))

        Do While DataReaderObject.Read()
            Dim xrow As DataRow
            xrow = BaulosTable.NewRow
            xrow("Baulos") = CheckDBNull(DataReaderObject("GEWbaulos"), enumObjectType.StrType)
            xrow("Bezeichnung") = CheckDBNull(DataReaderObject("GEWbaulos"), enumObjectType.StrType)
            BaulosTable.Rows.Add(xrow)
        Loop
        DataReaderObject.Close()

        If BaulosTable.Rows.Count = 0 Then
            Return Nothing
        End If

        Return BaulosTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeBaulos_aktive")

        Return Nothing

    End Function
    ''' <summary>
    ''' Lists the trade templates of a country and skips those whose GWKloek is "*". nCtl is only
    ''' compared with "KALK", which appends three control rows. nLand defaults to "A", and an
    ''' explicit Nothing is sent as an empty string.
    ''' </summary>
    Public Shared Function LadeGewerkvorlagen(ByVal nCtl As String, Optional ByVal nLand As String = "A") As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        MyCommand.CommandText = "SELECT * FROM GEWERK_VORLAGE WHERE GWKland = ? ORDER BY GWKgwvorlage"
        MyCommand.Parameters.AddWithValue("@land", If(nLand, ""))
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim VorlagenTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        VorlagenTable.Columns.Add("Vorlage", GetType(String))
        VorlagenTable.Columns.Add("Bezeichnung", GetType(String))

        Do While DataReaderObject.Read()
            If CheckDBNull(DataReaderObject("GWKloek"), enumObjectType.StrType) <> "*" Then
                Dim xrow As DataRow
                xrow = VorlagenTable.NewRow
                xrow("Vorlage") = CheckDBNull(DataReaderObject("GWKgwvorlage"), enumObjectType.StrType)
                xrow("Bezeichnung") = CheckDBNull(DataReaderObject("GWKbezeichnung"), enumObjectType.StrType)
                VorlagenTable.Rows.Add(xrow)
            End If
        Loop
        DataReaderObject.Close()

        ' The keys "-", "*" and "§" are added after the templates, so they appear last. A caller
        ' reading the Vorlage column receives these literal keys, and "-" shows as a label made of
        ' spaces.
        If nCtl = "KALK" Then
            Dim xrow As DataRow

            xrow = VorlagenTable.NewRow
            xrow("Vorlage") = "-"
            xrow("Bezeichnung") = "          "
            VorlagenTable.Rows.Add(xrow)

            xrow = VorlagenTable.NewRow
            xrow("Vorlage") = "*"
            xrow("Bezeichnung") = "--- nur neu berechnen"
            VorlagenTable.Rows.Add(xrow)

            xrow = VorlagenTable.NewRow
            xrow("Vorlage") = "§"
            xrow("Bezeichnung") = "--- Gewerkeplan löschen"
            VorlagenTable.Rows.Add(xrow)
        End If

        Return VorlagenTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeGewerkvorlagen")

        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the type '2' trades of one lot and trade group, keyed by GEWgewerknr and shown as
    ''' number and name. For example, number "03" with designation "Dach" gives "03 Dach". Returns
    ''' Nothing when no trade matches.
    ''' </summary>
    Public Shared Function LadeGewerke(ByVal lProjektnr As Long, ByVal lBaulos As String, ByVal lGewgruppe As String) As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        ' The project number is concatenated into the text, while lot and group are ? parameters.
        ' Because binding is by position, the lot parameter has to be added before the group
        ' parameter.
        MyCommand.CommandText = "SELECT * FROM GEWERKE WHERE GEWprojektnr = " & lProjektnr & " AND GEWbaulos = ? AND GEWgewgruppe = ? AND GEWart = '2'  ORDER BY GEWgewerknr"
        MyCommand.Parameters.AddWithValue("@baulos", If(lBaulos, ""))
        MyCommand.Parameters.AddWithValue("@gewgruppe", If(lGewgruppe, ""))
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim GewerkeTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        GewerkeTable.Columns.Add("Gewerk", GetType(String))
        GewerkeTable.Columns.Add("Bezeichnung", GetType(String))

        Do While DataReaderObject.Read()
            Dim xrow As DataRow
            xrow = GewerkeTable.NewRow
            xrow("Gewerk") = CheckDBNull(DataReaderObject("GEWgewerknr"), enumObjectType.StrType)
            xrow("Bezeichnung") = CheckDBNull(DataReaderObject("GEWgewerknr"), enumObjectType.StrType) & " " & CheckDBNull(DataReaderObject("GEWbezeichnung"), enumObjectType.StrType)
            GewerkeTable.Rows.Add(xrow)
        Loop
        DataReaderObject.Close()

        If GewerkeTable.Rows.Count = 0 Then
            Return Nothing
        End If

        Return GewerkeTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeGewerke")

        Return Nothing
    End Function
    ''' <summary>
    ''' Lists all type '2' trades of a project except groups VVK and XBE, in the same shape as
    ''' LadeMängelGewerke: key GEWnummer, text "group.number - designation", and a leading "0" row.
    ''' Because that row is always there, Nothing only comes from an error.
    ''' </summary>
    Public Shared Function LadeGewerkeMängel(ByVal lProjektnr As Long) As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        ' DISTINCT over all four columns keeps one row per trade even if GEWERKE holds it more
        ' than once with identical values.
        MyCommand.CommandText = "SELECT DISTINCT GEWgewgruppe, GEWgewerknr, GEWnummer, GEWbezeichnung FROM GEWERKE WHERE GEWprojektnr = " & lProjektnr & " AND GEWart = '2' AND GEWgewgruppe <> 'VVK' AND GEWgewgruppe <> 'XBE'  ORDER BY GEWnummer"
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim GewerkeTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        GewerkeTable.Columns.Add("Gewerk", GetType(String))
        GewerkeTable.Columns.Add("Bezeichnung", GetType(String))

        Dim xrow As DataRow

        xrow = GewerkeTable.NewRow
        xrow("Gewerk") = "0"
        xrow("Bezeichnung") = " "
        GewerkeTable.Rows.Add(xrow)

        Do While DataReaderObject.Read()
            xrow = GewerkeTable.NewRow
            xrow("Gewerk") = CheckDBNull(DataReaderObject("GEWnummer"), enumObjectType.StrType)
            xrow("Bezeichnung") = CheckDBNull(DataReaderObject("GEWgewgruppe"), enumObjectType.StrType) & "." & CheckDBNull(DataReaderObject("GEWgewerknr"), enumObjectType.StrType) & " - " & CheckDBNull(DataReaderObject("GEWbezeichnung"), enumObjectType.StrType)
            GewerkeTable.Rows.Add(xrow)
        Loop
        DataReaderObject.Close()

        Return GewerkeTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeGewerkeMängel")

        Return Nothing
    End Function
    ''' <summary>
    ''' Lists retention templates. With nAlle True, those flagged "*" in EAKloek are included as
    ''' well. Returns Nothing when no row is found.
    ''' </summary>
    Public Shared Function LadeEinbehalte(ByVal nAlle As Boolean) As DataTable
        Dim Text As String
        Dim MyCommand As New OleDb.OleDbCommand

        On Error GoTo ErrorHandler

        ' The two separate If blocks cover True and False, so CommandText is always set before
        ' ExecuteReader.
        If nAlle Then
            MyCommand.CommandText = "SELECT * FROM EINBEHALTE ORDER BY EAKsort, EAKeavorlagenr"
        End If
        If Not nAlle Then
            ' In SQL, NULL <> '*' is not true, so templates with an empty EAKloek are tested
            ' separately and kept.
            MyCommand.CommandText = "SELECT * FROM EINBEHALTE WHERE (EAKloek IS NULL OR EAKloek <> '*') ORDER BY EAKsort, EAKeavorlagenr"
        End If
        MyCommand.Connection = gCnn

        Dim DataReaderObject As OleDb.OleDbDataReader
        Dim EinbehalteTable As New DataTable
        DataReaderObject = MyCommand.ExecuteReader()

        EinbehalteTable.Columns.Add("Vorlage", GetType(String))
        EinbehalteTable.Columns.Add("Bezeichnung", GetType(String))

        Do While DataReaderObject.Read()
            Dim xrow As DataRow
            xrow = EinbehalteTable.NewRow
            xrow("Vorlage") = CheckDBNull(DataReaderObject("EAKeavorlagenr"), enumObjectType.StrType)
            xrow("Bezeichnung") = CheckDBNull(DataReaderObject("EAKbezeichnung"), enumObjectType.StrType)
            EinbehalteTable.Rows.Add(xrow)
        Loop
        DataReaderObject.Close()

        If EinbehalteTable.Rows.Count = 0 Then
            Return Nothing
        End If

        Return EinbehalteTable

ErrorHandler:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        Text = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeEinbehalte")

        Return Nothing
    End Function

End Class
