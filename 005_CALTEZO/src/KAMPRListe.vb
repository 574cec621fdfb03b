Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class KAMPRListe
    ''' <summary>
    ''' Keys are the running numbers 1 to n assigned in Load_KAMPR_Liste in reader order, so the
    ''' list's order follows the row order of the SQL.
    ''' </summary>
    Private lstKAMPR As New System.Collections.SortedList

    Public Sub New()
    End Sub

    Public Sub Load_KAMPR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim i As Long
        Dim KAMPR As KAMPR
        Dim gSQL As String
        Dim gDBcmd As System.Data.OleDb.OleDbCommand
        Dim gDBreader As System.Data.OleDb.OleDbDataReader

        ' The list is emptied before the On Error line, so a new load never keeps rows from an
        ' earlier call.
        lstKAMPR.Clear()

        On Error GoTo Err_Load_KAMPR

        ' gSQLlimit is placed right after SELECT, and gSQLwhere as raw text after the join, so
        ' gSQLwhere can carry both WHERE and ORDER BY. The LEFT JOIN keeps KAMPR rows whose
        ' KPRprojektnr has no PROJEKT match; for those rows PJname and PJkurzzeichen come back as
        ' null.
        gSQL = "SELECT " & gSQLlimit & " KAMPR.KPRkid, " &
                                        "KAMPR.KPRid, " &
                                        "KAMPR.KPRdatum, " &
                                        "KAMPR.KPRtyp, " &
                                        "KAMPR.KPRmailtel, " &
                                        "KAMPR.KPRadnr, " &
                                        "KAMPR.KPRname, " &
                                        "KAMPR.KPRtext, " &
                                        "KAMPR.KPRbemerkungen, " &
                                        "KAMPR.KPRgfnummer, " &
                                        "KAMPR.KPRuser, " &
                                        "KAMPR.KPRstatus, " &
                                        "KAMPR.KPRherkunft, " &
                                        "KAMPR.KPRxml, " &
                                        "KAMPR.KPRprojektnr, " &
                                        "KAMPR.KPReinheitennr, " &
                                        "KAMPR.KPRbereich, " &
                                        "KAMPR.KPRart, " &
                                        "KAMPR.KPRaeda, " &
                                        "KAMPR.KPRaeuser, " &
                                        "KAMPR.KPRerda, " &
                                        "KAMPR.KPReruser, " &
                                        "PJname, " &
                                        "PJkurzzeichen " &
                                        "FROM KAMPR LEFT JOIN PROJEKT on KAMPR.KPRprojektnr = PROJEKT.PJprojektnr " &
                gSQLwhere

        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBreader = gDBcmd.ExecuteReader

        Do While gDBreader.Read
            ' i starts at 0, so the first row is stored under key 1. With three rows the keys are
            ' 1, 2 and 3.
            i = i + 1
            KAMPR = New KAMPR
            ' Each column goes through CheckDBNull with a mode that matches its property: Long for
            ' the id and number columns, Date for KPRdatum, KPRaeda and KPRerda, and StrTrim for
            ' text, including KPReinheitennr.
            KAMPR.KPRkid = CheckDBNull(gDBreader.Item("KPRkid"), enumObjectType.Long)
            KAMPR.KPRid = CheckDBNull(gDBreader.Item("KPRid"), enumObjectType.Long)
            KAMPR.KPRdatum = CheckDBNull(gDBreader.Item("KPRdatum"), enumObjectType.Date)
            KAMPR.KPRtyp = CheckDBNull(gDBreader.Item("KPRtyp"), enumObjectType.StrTrim)
            KAMPR.KPRmailtel = CheckDBNull(gDBreader.Item("KPRmailtel"), enumObjectType.StrTrim)
            KAMPR.KPRadnr = CheckDBNull(gDBreader.Item("KPRadnr"), enumObjectType.Long)
            KAMPR.KPRname = CheckDBNull(gDBreader.Item("KPRname"), enumObjectType.StrTrim)
            KAMPR.KPRtext = CheckDBNull(gDBreader.Item("KPRtext"), enumObjectType.StrTrim)
            KAMPR.KPRbemerkungen = CheckDBNull(gDBreader.Item("KPRbemerkungen"), enumObjectType.StrTrim)
            KAMPR.KPRgfnummer = CheckDBNull(gDBreader.Item("KPRgfnummer"), enumObjectType.Long)
            KAMPR.KPRuser = CheckDBNull(gDBreader.Item("KPRuser"), enumObjectType.StrTrim)
            KAMPR.KPRstatus = CheckDBNull(gDBreader.Item("KPRstatus"), enumObjectType.StrTrim)
            KAMPR.KPRherkunft = CheckDBNull(gDBreader.Item("KPRherkunft"), enumObjectType.StrTrim)
            KAMPR.KPRxml = CheckDBNull(gDBreader.Item("KPRxml"), enumObjectType.StrTrim)
            KAMPR.KPRprojektnr = CheckDBNull(gDBreader.Item("KPRprojektnr"), enumObjectType.Long)
            KAMPR.KPReinheitennr = CheckDBNull(gDBreader.Item("KPReinheitennr"), enumObjectType.StrTrim)
            KAMPR.KPRbereich = CheckDBNull(gDBreader.Item("KPRbereich"), enumObjectType.StrTrim)
            KAMPR.KPRart = CheckDBNull(gDBreader.Item("KPRart"), enumObjectType.StrTrim)
            KAMPR.KPRaeda = CheckDBNull(gDBreader.Item("KPRaeda"), enumObjectType.Date)
            KAMPR.KPRaeuser = CheckDBNull(gDBreader.Item("KPRaeuser"), enumObjectType.StrTrim)
            KAMPR.KPRerda = CheckDBNull(gDBreader.Item("KPRerda"), enumObjectType.Date)
            KAMPR.KPReruser = CheckDBNull(gDBreader.Item("KPReruser"), enumObjectType.StrTrim)
            ' The two project columns come from the joined PROJEKT table and are stored in the
            ' underscore-prefixed members, apart from the KAMPR columns.
            KAMPR._PJname = CheckDBNull(gDBreader.Item("PJname"), enumObjectType.StrTrim)
            KAMPR._PJkurzzeichen = CheckDBNull(gDBreader.Item("PJkurzzeichen"), enumObjectType.StrTrim)

            lstKAMPR.Add(i, KAMPR)
        Loop
        gDBreader.Close()

        Exit Sub
Err_Load_KAMPR:
        ' The reader is closed before the message box appears, and only if it was created and is
        ' still open. Rows added before the error stay in the list.
        If Not gDBreader Is Nothing AndAlso Not gDBreader.IsClosed Then gDBreader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KAMPR")

    End Sub

    Public Function Get_KAMPR(ByVal mKPRid As Long) As KAMPR
        Dim rObj As KAMPR
        Try
            ' Despite the parameter name, the key is the load position rather than KPRid. After
            ' three rows are loaded, Get_KAMPR(2) returns the second row and Get_KAMPR(4) returns
            ' Nothing.
            rObj = lstKAMPR(mKPRid)
        Catch ex As Exception
            rObj = Nothing
        End Try
        Return rObj
    End Function

    Public Property Count_KAMPR() As Long
        Get
            ' The count covers the rows of the latest load, including a partial load that stopped
            ' on an error.
            Return lstKAMPR.Count ' Get the total count of objects in the collection.
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
