' Loads rows of the ER_ELO table into an in-memory list, together with fields from the matching ER
' row, its PROJEKT row and an ADRESSE row, and hands them out by load position. Load_ER_ELO_Liste
' must run first: it clears the list, builds one SELECT from the caller's limit and filter text,
' and adds one ER_ELO object per row under a running key starting at 1. Get_ER_ELO and
' Count_ER_ELO then only read that list. Nothing here touches the database again after loading, so
' the list is a snapshot until the next load.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class ER_ELOListe

    ''' <summary>
    ''' Keys are the Long counter values 1..n assigned in read order, so the list's sort order
    ''' matches the order rows came back from the query, not any column value.
    ''' </summary>
    Private lstER_ELO As New SortedList

    ''' <summary>
    ''' gSQLlimit is placed directly after SELECT and gSQLwhere after the last join, so both must be
    ''' ready-made SQL fragments (or empty); the caller's filter and ordering decide which rows are
    ''' loaded and in which order.
    ''' </summary>
    Public Sub Load_ER_ELO_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim _ER_ELO As ER_ELO
        Dim rstLst As OleDb.OleDbCommand
        Dim rstREDA As OleDb.OleDbDataReader = Nothing
        Dim strSQL As String
        Dim z As Long

        ' Cleared before anything else, so the keys always restart at 1 and a second load never
        ' mixes with the first.
        lstER_ELO.Clear()

        On Error GoTo Fehler_ER_ELO

        ' All three are LEFT JOINs, so every selected ER_ELO row is kept even without a matching
        ' ER (matched on both ELOwvnr and ELOposnr), PROJEKT (via the ER row's project number) or
        ' address; missing sides arrive as database nulls.
        strSQL = "SELECT " & gSQLlimit & " ER_ELO.*,  ER.ERerechnungsnr, ER.ERdatum, ER.ERgfnummer2, ER.ERgfnrpos2, ER.ERstoreid2, " & _
        "ER.ERzahlbetrag, ER.ERgeprueft, ER.ERfbuser, ER.ERfbuser2, ER.ERfbdatum, ER.ERfbdatum2, " & _
        " PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJmandant, PROJEKT.PJprojektart, " & _
          " ADRESSE1.ADsube " & _
        " FROM (((  " & _
            " ER_ELO   " & _
            " LEFT JOIN ER on ER_ELO.ELOwvnr = ER.ERwvnr and ER_ELO.ELOposnr = ER.ERposnr)   " & _
            " LEFT JOIN PROJEKT on ER.ERprojektnr = PROJEKT.PJprojektnr)   " & _
            " LEFT JOIN ADRESSE as ADRESSE1 on ER_ELO.ELOadnr = ADRESSE1.ADadnr) " & gSQLwhere

        rstLst = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        rstREDA = rstLst.ExecuteReader

        'zaehle Datensätze 
        While rstREDA.Read
            ' The counter is incremented before Add, so the first row gets key 1 and the n-th row
            ' key n.
            z += 1
            _ER_ELO = New ER_ELO
            _ER_ELO.ELOid = rstREDA.Item("ELOid")
            ' Each nullable column goes through CheckDBNull with the target type, so database
            ' nulls from ER_ELO or from the unmatched side of a join do not reach the property
            ' setters as DBNull.
            _ER_ELO.ELOkurzbezeichnung = CheckDBNull(rstREDA.Item("ELOkurzbezeichnung"), enumObjectType.TypeString)
            _ER_ELO.ELOdatum = CheckDBNull(rstREDA.Item("ELOdatum"), enumObjectType.TypeDate)
            _ER_ELO.ELOablage = CheckDBNull(rstREDA.Item("ELOablage"), enumObjectType.TypeDate)
            _ER_ELO.ELObarcode = CheckDBNull(rstREDA.Item("ELObarcode"), enumObjectType.TypeString)
            _ER_ELO.ELOredat = CheckDBNull(rstREDA.Item("ELOredat"), enumObjectType.TypeDate)
            _ER_ELO.ELOrenr = CheckDBNull(rstREDA.Item("ELOrenr"), enumObjectType.TypeString)
            _ER_ELO.ELOnetto = CheckDBNull(rstREDA.Item("ELOnetto"), enumObjectType.TypeDecimal)
            _ER_ELO.ELOwcd = CheckDBNull(rstREDA.Item("ELOwcd"), enumObjectType.TypeString)
            _ER_ELO.ELOfällig = CheckDBNull(rstREDA.Item("ELOfällig"), enumObjectType.TypeDate)
            _ER_ELO.ELOkommentar = CheckDBNull(rstREDA.Item("ELOkommentar"), enumObjectType.TypeString)
            _ER_ELO.ELObenutzer = CheckDBNull(rstREDA.Item("ELObenutzer"), enumObjectType.TypeString)
            _ER_ELO.ELOfirma = CheckDBNull(rstREDA.Item("ELOfirma"), enumObjectType.TypeString)
            _ER_ELO.ELOprojektnr = CheckDBNull(rstREDA.Item("ELOprojektnr"), enumObjectType.TypeLong)
            _ER_ELO.ELOadnr = CheckDBNull(rstREDA.Item("ELOadnr"), enumObjectType.TypeLong)
            _ER_ELO.ELOsube = CheckDBNull(rstREDA.Item("ELOsube"), enumObjectType.TypeString)
            _ER_ELO.ELOwvnr = CheckDBNull(rstREDA.Item("ELOwvnr"), enumObjectType.TypeLong)
            _ER_ELO.ELOposnr = CheckDBNull(rstREDA.Item("ELOposnr"), enumObjectType.TypeLong)
            _ER_ELO.ELOstatus = CheckDBNull(rstREDA.Item("ELOstatus"), enumObjectType.TypeString)
            _ER_ELO.ELOappstatus = CheckDBNull(rstREDA.Item("ELOappstatus"), enumObjectType.TypeString)
            _ER_ELO.ELOtest = CheckDBNull(rstREDA.Item("ELOtest"), enumObjectType.TypeString)
            _ER_ELO.ELObemerkungen = CheckDBNull(rstREDA.Item("ELObemerkungen"), enumObjectType.TypeString)
            _ER_ELO.ELOaeda = CheckDBNull(rstREDA.Item("ELOaeda"), enumObjectType.TypeDate)
            _ER_ELO.ELOaeuser = CheckDBNull(rstREDA.Item("ELOaeuser"), enumObjectType.TypeString)
            _ER_ELO.ELOerda = CheckDBNull(rstREDA.Item("ELOerda"), enumObjectType.TypeDate)
            _ER_ELO.ELOeruser = CheckDBNull(rstREDA.Item("ELOeruser"), enumObjectType.TypeString)

            ' Joined ER and PROJEKT fields are copied into underscore-prefixed members of ER_ELO,
            ' keeping them apart from the ER_ELO table's own columns.
            _ER_ELO._ERerechnungsnr = CheckDBNull(rstREDA.Item("ERerechnungsnr"), enumObjectType.TypeString)
            _ER_ELO._ERzahlbetrag = CheckDBNull(rstREDA.Item("ERzahlbetrag"), enumObjectType.TypeDecimal)
            _ER_ELO._ERgeprueft = CheckDBNull(rstREDA.Item("ERgeprueft"), enumObjectType.TypeString)
            _ER_ELO._ERfbuser = CheckDBNull(rstREDA.Item("ERfbuser"), enumObjectType.TypeString)
            _ER_ELO._ERfbuser2 = CheckDBNull(rstREDA.Item("ERfbuser2"), enumObjectType.TypeString)
            _ER_ELO._ERfbdatum = CheckDBNull(rstREDA.Item("ERfbdatum"), enumObjectType.TypeDate)
            _ER_ELO._ERfbdatum2 = CheckDBNull(rstREDA.Item("ERfbdatum2"), enumObjectType.TypeDate)

            _ER_ELO._PJname = CheckDBNull(rstREDA.Item("PJname"), enumObjectType.TypeString)
            _ER_ELO._PJkurzzeichen = CheckDBNull(rstREDA.Item("PJkurzzeichen"), enumObjectType.TypeString)
            lstER_ELO.Add(z, _ER_ELO)
        End While
        rstREDA.Close()

        Exit Sub

' On any error the message is shown and the reader is closed if it was opened; rows added before
' the failure stay in the list, so Count_ER_ELO then reports a partial load.
Fehler_ER_ELO:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER_ELO")
        If Not rstREDA Is Nothing AndAlso Not rstREDA.IsClosed Then rstREDA.Close()
    End Sub

    ''' <summary>
    ''' mIndex is the 1-based load position, not ELOid; for example, after loading three rows, 3
    ''' returns the last one read, and a position that was never assigned yields Nothing.
    ''' </summary>
    Public Function Get_ER_ELO(ByVal mIndex As Long) As ER_ELO
        Try
            Get_ER_ELO = lstER_ELO(mIndex)
        Catch
            Get_ER_ELO = Nothing
        End Try
    End Function

    Public ReadOnly Property Count_ER_ELO() As Long
        Get
            Count_ER_ELO = lstER_ELO.Count
        End Get
    End Property

End Class
