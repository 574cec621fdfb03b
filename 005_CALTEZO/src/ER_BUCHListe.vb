Imports GCON.syFunktionen
Imports GCON.syKonstanten

''' <summary>
''' Holds ER_BUCH records loaded by Load_ER_BUCH_Liste, each filled with fields from its ER row,
''' from that row's PROJEKT and from the ADRESSE row named by ERBadnr.
''' </summary>
Public Class ER_BUCHListe
    ''' <summary>
    ''' Keyed by a Long counter that runs 1, 2, 3 and so on in the order the reader delivers the
    ''' rows, so the SortedList keeps the query order.
    ''' </summary>
    Dim lstER_BUCH As SortedList
    Public Sub New()
        lstER_BUCH = New SortedList()

    End Sub
    Public Sub Load_ER_BUCH_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim nKey As Long
        Dim rER_BUCH As ER_BUCH
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim mSql As String

        ' The list is cleared before the error handler is set, so a load that fails partway leaves
        ' only the rows read before the failure.
        lstER_BUCH.Clear()
        On Error GoTo Loes
        ' gSQLlimit goes verbatim between SELECT and the column list, and gSQLwhere goes after the
        ' closing parenthesis of the joins, so both must be valid SQL fragments; empty strings
        ' give an unrestricted query. The LEFT JOINs keep every ER_BUCH row even without a
        ' matching ER, PROJEKT or ADRESSE row, and the joined columns then arrive as DBNull.
        mSql = "SELECT " & gSQLlimit & " ER_BUCH.*, " & _
               " ER.ERerechnungsnr, ER.ERdatum, ER.ERgfnummer2, ER.ERgfnrpos2, ER.ERstoreid2, ER.ERzahlbetrag, ER.ERgeprueft, ER.ERfbuser, ER.ERfbuser2, ER.ERfbdatum, ER.ERfbdatum2, " & _
               " PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJmandant, PROJEKT.PJprojektart, " & _
               " ADRESSE1.ADsube " & _
               " FROM (((  " & _
               " ER_BUCH " & _
               "   LEFT JOIN ER on ER_BUCH.ERBwvnr = ER.ERwvnr and ER_BUCH.ERBposnr = ER.ERposnr) " & _
               "   LEFT JOIN PROJEKT on ER.ERprojektnr = PROJEKT.PJprojektnr) " & _
               "   LEFT JOIN ADRESSE as ADRESSE1 on ER_BUCH.ERBadnr = ADRESSE1.ADadnr" & _
               ") " & gSQLwhere
        cmd = New OleDb.OleDbCommand(mSql, GCON.syKonstanten.gCnn)
        dr = cmd.ExecuteReader()
        Do While dr.Read
            ' nKey starts at 0, so the first row read gets key 1.
            nKey = nKey + 1
            rER_BUCH = New ER_BUCH()

            ' CheckDBNull is given the target type of each column, which also covers the DBNull
            ' values the left joins can deliver.
            rER_BUCH.ERBid = CheckDBNull(dr("ERBid"), enumObjectType.VTlong)
            rER_BUCH.ERBstandort = CheckDBNull(dr("ERBstandort"), enumObjectType.VTstring)
            rER_BUCH.ERBbarcode = CheckDBNull(dr("ERBbarcode"), enumObjectType.VTlong)
            rER_BUCH.ERBfile = CheckDBNull(dr("ERBfile"), enumObjectType.VTlong)
            rER_BUCH.ERBdatum = CheckDBNull(dr("ERBdatum"), enumObjectType.VTdate)
            rER_BUCH.ERBbenutzer = CheckDBNull(dr("ERBbenutzer"), enumObjectType.VTstring)
            rER_BUCH.ERBwvnr = CheckDBNull(dr("ERBwvnr"), enumObjectType.VTlong)
            rER_BUCH.ERBposnr = CheckDBNull(dr("ERBposnr"), enumObjectType.VTlong)
            rER_BUCH.ERBadnr = CheckDBNull(dr("ERBadnr"), enumObjectType.VTlong)
            rER_BUCH.ERBstoreid = CheckDBNull(dr("ERBstoreid"), enumObjectType.VTlong)
            rER_BUCH.ERBmandant = CheckDBNull(dr("ERBmandant"), enumObjectType.VTstring)
            rER_BUCH.ERBbemerkungen = CheckDBNull(dr("ERBbemerkungen"), enumObjectType.VTstring)
            rER_BUCH.ERBstatus = CheckDBNull(dr("ERBstatus"), enumObjectType.VTstring)
            rER_BUCH.ERBimport = CheckDBNull(dr("ERBimport"), enumObjectType.VTstring)

            rER_BUCH.ERBaeda = CheckDBNull(dr("ERBaeda"), enumObjectType.VTdate)
            rER_BUCH.ERBaeuser = CheckDBNull(dr("ERBaeuser"), enumObjectType.VTstring)
            rER_BUCH.ERBerda = CheckDBNull(dr("ERBerda"), enumObjectType.VTdate)
            rER_BUCH.ERBeruser = CheckDBNull(dr("ERBeruser"), enumObjectType.VTstring)

            ' adresse
            rER_BUCH.ERBsube = CheckDBNull(dr("ADsube"), enumObjectType.VTstring)
            ' ER
            rER_BUCH._ERerechnungsnr = CheckDBNull(dr("ERerechnungsnr"), enumObjectType.VTstring)
            rER_BUCH._ERzahlbetrag = CheckDBNull(dr("ERzahlbetrag"), enumObjectType.VTdec)
            rER_BUCH._ERgeprueft = CheckDBNull(dr("ERgeprueft"), enumObjectType.VTstring)
            rER_BUCH._ERfbuser = CheckDBNull(dr("ERfbuser"), enumObjectType.VTstring)
            rER_BUCH._ERfbuser2 = CheckDBNull(dr("ERfbuser2"), enumObjectType.VTstring)
            rER_BUCH._ERfbdatum = CheckDBNull(dr("ERfbdatum"), enumObjectType.VTdate)
            rER_BUCH._ERfbdatum2 = CheckDBNull(dr("ERfbdatum2"), enumObjectType.VTdate)

            ' PROJEKT
            rER_BUCH._PJprojektnr = CheckDBNull(dr("PJprojektnr"), enumObjectType.VTlong)
            rER_BUCH._PJname = CheckDBNull(dr("PJname"), enumObjectType.VTstring)
            rER_BUCH._PJkurzzeichen = CheckDBNull(dr("PJkurzzeichen"), enumObjectType.VTstring)
            rER_BUCH._PJmandant = CheckDBNull(dr("PJmandant"), enumObjectType.VTstring)
            rER_BUCH._PJprojektart = CheckDBNull(dr("PJprojektart"), enumObjectType.VTstring)


            lstER_BUCH.Add(nKey, rER_BUCH)
        Loop

        dr.Close()

        Exit Sub
Loes:
        ' The reader is closed only if it is still open. The error is then shown in a message box
        ' and not rethrown, so the caller gets no other sign that the load failed.
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER_BUCH")
    End Sub
    ''' <summary>
    ''' The lookup uses the load-counter key, not a column value: argument 3 returns the third row
    ''' read. A key that is not in the list gives Nothing.
    ''' </summary>
    Public Function Get_ER_BUCH(ByVal mERBwvnr As Long) As ER_BUCH

        Try
            Get_ER_BUCH = lstER_BUCH(mERBwvnr)
        Catch
            Get_ER_BUCH = Nothing
        End Try



    End Function
    Public Property Count_ER_BUCH() As Long
        Get
            ' The number of rows from the last load.
            Count_ER_BUCH = lstER_BUCH.Count()
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
