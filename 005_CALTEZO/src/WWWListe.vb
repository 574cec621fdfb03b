' Reads records of the WWW table into an in-memory SortedList, and separately totals, over the
' rows flagged for the web, how often each of the first 20 character positions of WWportale is
' set. Load_WWW_Liste builds its query from caller-supplied fragments and runs it on the shared
' connection gCnn. Each row is mapped column by column into a WWW object and stored under a
' running counter. Get_WWW and Count_WWW only see what the most recent load left in the list, so a
' load must come first. WWW_Summen runs a single aggregate query and keeps the totals in nAnz.
Imports GCON

Public Class WWWListe


    '-----------------------------------------------------------------------------------------------
    '   Die Sorted-Liste für alle Web-Einheiten
    '-----------------------------------------------------------------------------------------------
    Private lstWWW As SortedList

    '-----------------------------------------------------------------------------------------------
    '   Konstruktor
    '-----------------------------------------------------------------------------------------------
    Public Sub New()
        ' The list starts empty, so Get_WWW returns Nothing and Count_WWW is 0 until
        ' Load_WWW_Liste has run.
        lstWWW = New SortedList()
    End Sub

    '-----------------------------------------------------------------------------------------------
    '   Liste laden
    '-----------------------------------------------------------------------------------------------
    Public Sub Load_WWW_Liste(gSQLlimit As String, gSQLwhere As String)
        ' A local that starts at 0 on every call, so keys restart at 1 on each load and follow
        ' read order rather than any column value.
        Dim lngKey As Long

        'die Liste 'heranziehen und füllen - für alle Perioden

        '----------------------------------------------------------------------------------
        'eerst mal die Liste leeren
        '----------------------------------------------------------------------------------
        lstWWW.Clear()

        Dim wwworec As WWW

        '----------------------------------------------------------------------------------
        'aus dem Recordset alle Datensätze der Liste zufügen
        '----------------------------------------------------------------------------------

        Dim sqlstring, sqlwhere As String
        Dim wwworeader As OleDb.OleDbDataReader
        Dim wwwocommand As OleDb.OleDbCommand

        ' Any runtime error from here on jumps to ErrorHandler. Records added before the failure
        ' stay in the list, so after an error the list can be partly filled.
        On Error GoTo ErrorHandler

        ' gSQLlimit goes between SELECT and *, and gSQLwhere follows the table name verbatim, so
        ' it must bring its own WHERE keyword. For example, "TOP 50" and "WHERE WWprojektnr = 7"
        ' give "SELECT TOP 50 * FROM WWW WHERE WWprojektnr = 7".
        sqlstring = "SELECT " & gSQLlimit & " * FROM WWW " & gSQLwhere

        wwwocommand = New OleDb.OleDbCommand(sqlstring, gCnn)
        wwworeader = wwwocommand.ExecuteReader

        While wwworeader.Read

            ' Three rows read give the keys 1, 2 and 3, so the list stays in read order because
            ' SortedList orders by key.
            lngKey = lngKey + 1

            wwworec = New WWW

            ' Every column is passed through CheckDBNull with the type the matching WWW property
            ' expects. A renamed or missing column raises an error, which ends the load through
            ' ErrorHandler.
            wwworec.WWart = CheckDBNull(wwworeader("WWart"), enumObjectType.StrType)

            wwworec.WWprojektnr = CheckDBNull(wwworeader("WWprojektnr"), enumObjectType.LngType)
            wwworec.WWeinheitennr = CheckDBNull(wwworeader("WWeinheitennr"), enumObjectType.StrType)

            wwworec.WWtext1 = CheckDBNull(wwworeader("WWtext1"), enumObjectType.StrType)
            wwworec.WWtext2 = CheckDBNull(wwworeader("WWtext2"), enumObjectType.StrType)
            wwworec.WWtext3 = CheckDBNull(wwworeader("WWtext3"), enumObjectType.StrType)
            wwworec.WWtext4 = CheckDBNull(wwworeader("WWtext4"), enumObjectType.StrType)
            wwworec.WWtext5 = CheckDBNull(wwworeader("WWtext5"), enumObjectType.StrType)

            wwworec.WWsort = CheckDBNull(wwworeader("WWsort"), enumObjectType.LngType)

            wwworec.WWadnr = CheckDBNull(wwworeader("WWadnr"), enumObjectType.LngType)
            wwworec.WWvktop = CheckDBNull(wwworeader("WWvktop"), enumObjectType.StrType)
            wwworec.WWvktopz = CheckDBNull(wwworeader("WWvktopz"), enumObjectType.CurType)
            wwworec.WWvktg = CheckDBNull(wwworeader("WWvktg"), enumObjectType.CurType)
            wwworec.WWvkcp = CheckDBNull(wwworeader("WWvkcp"), enumObjectType.CurType)

            wwworec.WWgeol = CheckDBNull(wwworeader("WWgeol"), enumObjectType.DblType)
            wwworec.WWgeob = CheckDBNull(wwworeader("WWgeob"), enumObjectType.DblType)

            wwworec.WWlink = CheckDBNull(wwworeader("WWlink"), enumObjectType.StrType)
            wwworec.WWlift = CheckDBNull(wwworeader("WWlift"), enumObjectType.StrType)
            wwworec.WWguid = CheckDBNull(wwworeader("WWguid"), enumObjectType.StrType)

            wwworec.WWstrasse = CheckDBNull(wwworeader("WWstrasse"), enumObjectType.StrType)
            wwworec.WWhnr = CheckDBNull(wwworeader("WWhnr"), enumObjectType.StrType)

            wwworec.WWportale = CheckDBNull(wwworeader("WWportale"), enumObjectType.StrType)
            wwworec.WWbes = CheckDBNull(wwworeader("WWbes"), enumObjectType.StrType)
            wwworec.WWhaus = CheckDBNull(wwworeader("WWhaus"), enumObjectType.StrType)


            ' Keys are unique within one load because the counter only grows, so Add never meets a
            ' duplicate key here.
            lstWWW.Add(lngKey, wwworec)

        End While

        wwworeader.Close()

        Exit Sub

ErrorHandler:

        ' The reader is still Nothing if the failure happened while building or executing the
        ' command. In that case only the message box runs.
        If wwworeader IsNot Nothing AndAlso Not wwworeader.IsClosed Then wwworeader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_WWW")

    End Sub

    '-----------------------------------------------------------------------------------------------
    '   Retrieve einer bestimmten WWW-Einheit aus der Liste
    '-----------------------------------------------------------------------------------------------
    Public Function Get_WWW(mWWprojektnr As Long) As WWW
        Try
            ' The lookup is by the load counter, not by a column value. Passing 3 returns the
            ' third record read by the last load. A non-generic SortedList gives Nothing for an
            ' absent key, and the Catch turns any exception into Nothing as well.
            Get_WWW = lstWWW.Item(mWWprojektnr)
        Catch
            Get_WWW = Nothing
        End Try
    End Function

    '-----------------------------------------------------------------------------------------------
    '   die Anzahl der WWW-Einheiten
    '-----------------------------------------------------------------------------------------------
    Public Property Count_WWW As Long
        Get
            ' Reflects the record count of the most recent load, including a partial load that
            ' stopped on an error.
            Count_WWW = lstWWW.Count
        End Get
        Set(value As Long)

        End Set
    End Property
End Class

Public Class WWW_Summen
    ''' <summary>
    ''' Declares indices 0 to 20. Index 0 is never written, and indices 1 to 20 hold the totals F1
    ''' to F20.
    ''' </summary>
    Public nAnz(20) As Long

    ''' <summary>
    ''' Fills nAnz with one total per position of the WWportale string, counted over the filtered
    ''' rows.
    ''' </summary>
    Public Sub Load_WWW_Summen()
        'berechnen der gesamtanzahl je Portal, Baustein, Haus
        'Achtung, diese Routine liefert automatisch nach der Bereinigung der www, nicht den Vorher-stand 
        'leider läuft hier immer das Sicherheitskonzept mit

        Dim mCmd As OleDb.OleDbCommand
        Dim rs_rec As OleDb.OleDbDataReader
        Dim sqlstring As String


        'nach Portalen, Bausteinen, und Haus je
        sqlstring = "select
                sum(cast(SUBSTRING(WWportale, 1, 1) as int)) as F1,
                sum(cast(SUBSTRING(WWportale, 2, 1) as int)) as F2,
                sum(cast(SUBSTRING(WWportale, 3, 1) as int)) as F3,
                sum(cast(SUBSTRING(WWportale, 4, 1) as int)) as F4,
                sum(cast(SUBSTRING(WWportale, 5, 1) as int)) as F5,
                sum(cast(SUBSTRING(WWportale, 6, 1) as int)) as F6,
                sum(cast(SUBSTRING(WWportale, 7, 1) as int)) as F7,
                sum(cast(SUBSTRING(WWportale, 8, 1) as int)) as F8,
                sum(cast(SUBSTRING(WWportale, 9, 1) as int)) as F9,
                sum(cast(SUBSTRING(WWportale, 10, 1) as int)) as F10,
                sum(cast(SUBSTRING(WWportale, 11, 1) as int)) as F11,
                sum(cast(SUBSTRING(WWportale, 12, 1) as int)) as F12,
                sum(cast(SUBSTRING(WWportale, 13, 1) as int)) as F13,
                sum(cast(SUBSTRING(WWportale, 14, 1) as int)) as F14,
                sum(cast(SUBSTRING(WWportale, 15, 1) as int)) as F15,
                sum(cast(SUBSTRING(WWportale, 16, 1) as int)) as F16,
                sum(cast(SUBSTRING(WWportale, 17, 1) as int)) as F17,
                sum(cast(SUBSTRING(WWportale, 18, 1) as int)) as F18,
                sum(cast(SUBSTRING(WWportale, 19, 1) as int)) as F19,
                sum(cast(SUBSTRING(WWportale, 20, 1) as int)) as F20
                from WWW left join TOPS on WWW.WWprojektnr = TOPS.TOPprojektnr and WWW.WWeinheitennr = TOPS.TOPeinheitennr left join PROJEKT on WWW.WWprojektnr = PROJEKT.PJprojektnr WHERE TOPS.TOPweb <> 0 and PROJEKT.PJweb <> 0"

        ' Each Fn casts character n of WWportale to int and sums it over all rows. For example,
        ' rows with "101" and "110" give F1 = 2, F2 = 1 and F3 = 1. The WHERE tests columns of the
        ' left-joined TOPS and PROJEKT tables, so rows with no matching TOPS or PROJEKT record, or
        ' with TOPweb or PJweb equal to 0, are left out.
        Try
            mCmd = New OleDb.OleDbCommand(sqlstring, gCnn)
            rs_rec = mCmd.ExecuteReader()
        Catch ex As OleDb.OleDbException
            ' On a database error the method returns without touching nAnz, so the array keeps the
            ' values from any earlier call.
            Exit Sub
        End Try

        ' An aggregate without GROUP BY returns one row even when no rows match. In that case the
        ' sums are NULL, and CheckDBNull handles them.
        If rs_rec.HasRows Then
            Call rs_rec.Read()
            nAnz(1) = CheckDBNull(rs_rec("F1"), enumObjectType.LngType)
            nAnz(2) = CheckDBNull(rs_rec("F2"), enumObjectType.LngType)
            nAnz(3) = CheckDBNull(rs_rec("F3"), enumObjectType.LngType)
            nAnz(4) = CheckDBNull(rs_rec("F4"), enumObjectType.LngType)
            nAnz(5) = CheckDBNull(rs_rec("F5"), enumObjectType.LngType)
            nAnz(6) = CheckDBNull(rs_rec("F6"), enumObjectType.LngType)
            nAnz(7) = CheckDBNull(rs_rec("F7"), enumObjectType.LngType)
            nAnz(8) = CheckDBNull(rs_rec("F8"), enumObjectType.LngType)
            nAnz(9) = CheckDBNull(rs_rec("F9"), enumObjectType.LngType)
            nAnz(10) = CheckDBNull(rs_rec("F10"), enumObjectType.LngType)
            nAnz(11) = CheckDBNull(rs_rec("F11"), enumObjectType.LngType)
            nAnz(12) = CheckDBNull(rs_rec("F12"), enumObjectType.LngType)
            nAnz(13) = CheckDBNull(rs_rec("F13"), enumObjectType.LngType)
            nAnz(14) = CheckDBNull(rs_rec("F14"), enumObjectType.LngType)
            nAnz(15) = CheckDBNull(rs_rec("F15"), enumObjectType.LngType)
            nAnz(16) = CheckDBNull(rs_rec("F16"), enumObjectType.LngType)
            nAnz(17) = CheckDBNull(rs_rec("F17"), enumObjectType.LngType)
            nAnz(18) = CheckDBNull(rs_rec("F18"), enumObjectType.LngType)
            nAnz(19) = CheckDBNull(rs_rec("F19"), enumObjectType.LngType)
            nAnz(20) = CheckDBNull(rs_rec("F20"), enumObjectType.LngType)
        End If

        ' Closes the reader opened on the shared connection gCnn. The OleDbException path above
        ' returns before any reader exists.
        Call rs_rec.Close()

    End Sub
End Class
