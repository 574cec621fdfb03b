Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class DOK_GEWListe

    ''' <summary>
    ''' The keys are the running row counter from the load (1, 2, 3 ...), so the sorted order is the
    ''' reader order.
    ''' </summary>
    Private lstDOK_GEW As New SortedList

    Public Sub Load_DOK_GEW_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim lDzaehl As Long
        Dim cDOK_GEW As DOK_GEW
        ' Clearing first means a repeat call replaces the earlier result instead of appending to
        ' it. After a failed load the list holds only the rows read before the error.
        lstDOK_GEW.Clear()

        On Error GoTo E_Handler


        Dim sql As String
        ' gSQLlimit lands between SELECT and *, so "TOP 10" yields "SELECT TOP 10 * FROM DOK_GEW
        ' ...". gSQLwhere is appended right after the join and must carry its own WHERE or ORDER
        ' BY keyword. The inner join drops DOK_GEW rows that have no matching SYSTORE entry.
        sql = "SELECT " & gSQLlimit &
            " * FROM DOK_GEW" &
            " INNER JOIN SYSTORE ON DOK_GEW.DGWstoreid = SYSTORE.STstoreid " &
            gSQLwhere
        Dim acmd As New OleDb.OleDbCommand(sql, gCnn)
        Dim rsDOK_GEW As OleDb.OleDbDataReader = acmd.ExecuteReader

        ' In eine Objektliste schreiben
        Do While rsDOK_GEW.Read
            ' lDzaehl starts at 0, so the first row gets key 1.
            lDzaehl = lDzaehl + 1
            cDOK_GEW = New DOK_GEW
            cDOK_GEW.DGWprojektnr = CheckDBNull(rsDOK_GEW("DGWprojektnr"), enumObjectType.Zahl)
            cDOK_GEW.DGWbaulos = CheckDBNull(rsDOK_GEW("DGWbaulos"), enumObjectType.TextFeld)
            cDOK_GEW.DGWgewgruppe = CheckDBNull(rsDOK_GEW("DGWgewgruppe"), enumObjectType.TextFeld)
            cDOK_GEW.DGWgewerknr = CheckDBNull(rsDOK_GEW("DGWgewerknr"), enumObjectType.TextFeld)
            cDOK_GEW.DGWstoreid = CheckDBNull(rsDOK_GEW("DGWstoreid"), enumObjectType.Zahl)
            cDOK_GEW.DGWloek = CheckDBNull(rsDOK_GEW("DGWloek"), enumObjectType.TextFeld)
            cDOK_GEW.DGWaeda = CheckDBNull(rsDOK_GEW("DGWaeda"), enumObjectType.Datum)
            cDOK_GEW.DGWaeuser = CheckDBNull(rsDOK_GEW("DGWaeuser"), enumObjectType.TextFeld)
            cDOK_GEW.DGWerda = CheckDBNull(rsDOK_GEW("DGWerda"), enumObjectType.Datum)
            cDOK_GEW.DGWeruser = CheckDBNull(rsDOK_GEW("DGWeruser"), enumObjectType.TextFeld)
            ' SYSTORE
            cDOK_GEW._STtitel = CheckDBNull(rsDOK_GEW("STtitel"), enumObjectType.TextFeld)
            cDOK_GEW._STdescription = CheckDBNull(rsDOK_GEW("STdescription"), enumObjectType.TextFeld)
            cDOK_GEW._STdatum = CheckDBNull(rsDOK_GEW("STdatum"), enumObjectType.Datum)
            cDOK_GEW._STfileorig = CheckDBNull(rsDOK_GEW("STfileorig"), enumObjectType.TextFeld)
            cDOK_GEW._STfilename = CheckDBNull(rsDOK_GEW("STfilename"), enumObjectType.TextFeld)
            cDOK_GEW._STfilesize = CheckDBNull(rsDOK_GEW("STfilesize"), enumObjectType.Zahl)
            cDOK_GEW._STfiletype = CheckDBNull(rsDOK_GEW("STfiletype"), enumObjectType.TextFeld)
            cDOK_GEW._SThash = CheckDBNull(rsDOK_GEW("SThash"), enumObjectType.TextFeld)
            cDOK_GEW._STrevision = CheckDBNull(rsDOK_GEW("STrevision"), enumObjectType.Zahl)
            cDOK_GEW._STcheckout = CheckDBNull(rsDOK_GEW("STcheckout"), enumObjectType.Boolean)
            cDOK_GEW._STstoremode = CheckDBNull(rsDOK_GEW("STstoremode"), enumObjectType.TextFeld)
            cDOK_GEW._STklasse = CheckDBNull(rsDOK_GEW("STklasse"), enumObjectType.TextFeld)
            cDOK_GEW._STinaktiv = CheckDBNull(rsDOK_GEW("STinaktiv"), enumObjectType.Boolean)

            lstDOK_GEW.Add(lDzaehl, cDOK_GEW)
        Loop

        rsDOK_GEW.Close()

        Exit Sub

E_Handler:
        ' If ExecuteReader itself failed, the reader is Nothing. If a column read failed mid-loop,
        ' it is still open and is closed before the message box.
        If rsDOK_GEW IsNot Nothing AndAlso Not rsDOK_GEW.IsClosed Then rsDOK_GEW.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_GEW")

    End Sub

    Public Function Get_DOK_GEW(ByVal mDGWprojektnr As Long) As DOK_GEW

        Try
            ' The lookup uses the load counter, not a project number column, so passing 2 returns
            ' the second row read. Any exception yields Nothing.
            Get_DOK_GEW = lstDOK_GEW.Item(mDGWprojektnr)

        Catch

            Get_DOK_GEW = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The setter ignores the value, so the count always comes from the list.
    ''' </summary>
    Public Property Count_DOK_GEW As Long
        Get
            Return lstDOK_GEW.Count
        End Get
        Set(value As Long)
        End Set
    End Property

End Class
