Imports GCON
Public Class DOK_PJListe
    ''' <summary>
    ''' Holds one DOK_PJ per row read by the last load, keyed by its 1-based read position (first
    ''' row 1, second 2), not by any database value.
    ''' </summary>
    Dim lstDOK_PJ As New SortedList
    Public Sub New()
    End Sub

    ''' <summary>
    ''' gSQLlimit is spliced between SELECT and *, so it may be empty or a row cap such as "TOP 50".
    ''' gSQLwhere is appended as is, so it must be empty or start with its own WHERE (or ORDER BY)
    ''' keyword.
    ''' </summary>
    Public Sub Load_DOK_PJ_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nCheckPJber As Boolean = False)
        ' On any error the message box is shown and the sub ends. The list keeps whatever rows
        ' were added before the failure, and the reader is not closed on that path.
        On Error GoTo err_Load_DOK_PJ

        Dim eLfdNr As Long
        ' Each call starts from an empty list, so repeated loads never mix results or collide on
        ' the 1-based keys.
        lstDOK_PJ.Clear()

        '++09.2020 PJber
        If nCheckPJber And gProjektSicherheit = "2" Then   '"0"=kein Prob., "1"=Anzeigesicherheit,"2"=volleSicherheit
            'An dieser Stelld ass PJ-Berechtigung Projekte  auch im Dokumenten-Modul nach der Berechtigung einschränken
            gSQLwhere = gSQLwhereComplete("DPJprojektnr", gSQLwhere)
        End If

        Dim cmd As OleDb.OleDbCommand
        Dim mySqlStr As String
        Dim rsSave As OleDb.OleDbDataReader


        ' The INNER JOIN drops DOK_PJ rows without a matching SYSTORE entry. The LEFT JOIN keeps
        ' rows whose project number has no PROJEKT row, leaving the PJ columns null.
        mySqlStr = "SELECT " & gSQLlimit & " * " &
                    "FROM (DOK_PJ INNER JOIN SYSTORE ON DOK_PJ.DPJstoreid = SYSTORE.STstoreid) " &
                    "LEFT JOIN PROJEKT on DOK_PJ.DPJprojektnr = PROJEKT.PJprojektnr " &
                    gSQLwhere
        cmd = New OleDb.OleDbCommand(mySqlStr, gCnn)
        rsSave = cmd.ExecuteReader

        While rsSave.Read
            ' The counter starts at 0 and is raised before Add, so keys run 1, 2, 3 and are never
            ' duplicated within one load.
            eLfdNr += 1
            Dim eDOK_PJ As New DOK_PJ

            eDOK_PJ.DPJprojektnr = CLng(CheckDBNull(rsSave("DPJprojektnr"), enumObjectType.Clng))
            eDOK_PJ.DPJstoreid = CLng(CheckDBNull(rsSave("DPJstoreid"), enumObjectType.Clng))
            eDOK_PJ.DPJloek = CStr(CheckDBNull(rsSave("DPJloek"), enumObjectType.CStr))
            ' The change and creation audit fields are filled from the SYSTORE columns, not from
            ' DOK_PJ columns.
            eDOK_PJ.DPJaeda = CDate(CheckDBNull(rsSave("STaeda"), enumObjectType.CDate))
            eDOK_PJ.DPJaeuser = CStr(CheckDBNull(rsSave("STaeuser"), enumObjectType.CStr))
            eDOK_PJ.DPJerda = CDate(CheckDBNull(rsSave("STerda"), enumObjectType.CDate))
            eDOK_PJ.DPJeruser = CStr(CheckDBNull(rsSave("STeruser"), enumObjectType.CStr))
            eDOK_PJ._STtitel = CStr(CheckDBNull(rsSave("STtitel"), enumObjectType.CStr))
            eDOK_PJ._STflrid = CLng(CheckDBNull(rsSave("STflrid"), enumObjectType.CLng))
            eDOK_PJ._STdescription = CStr(CheckDBNull(rsSave("STdescription"), enumObjectType.CStr))
            eDOK_PJ._STdatum = CDate(CheckDBNull(rsSave("STdatum"), enumObjectType.CDate))
            eDOK_PJ._STfileorig = CStr(CheckDBNull(rsSave("STfileorig"), enumObjectType.CStr))
            eDOK_PJ._STfilename = CStr(CheckDBNull(rsSave("STfilename"), enumObjectType.CStr))
            eDOK_PJ._STfilesize = CLng(CheckDBNull(rsSave("STfilesize"), enumObjectType.CLng))
            eDOK_PJ._STfiletype = CStr(CheckDBNull(rsSave("STfiletype"), enumObjectType.CStr))
            eDOK_PJ._SThash = CStr(CheckDBNull(rsSave("SThash"), enumObjectType.CStr))
            eDOK_PJ._STrevision = CLng(CheckDBNull(rsSave("STrevision"), enumObjectType.CLng))
            eDOK_PJ._STcheckout = CInt(CheckDBNull(rsSave("STcheckout"), enumObjectType.CInt))
            eDOK_PJ._STstoremode = CStr(CheckDBNull(rsSave("STstoremode"), enumObjectType.CStr))
            eDOK_PJ._STklasse = CStr(CheckDBNull(rsSave("STklasse"), enumObjectType.CStr))
            eDOK_PJ._STinaktiv = CInt(CheckDBNull(rsSave("STinaktiv"), enumObjectType.CInt))
            eDOK_PJ._STweb = CInt(CheckDBNull(rsSave("STweb"), enumObjectType.CInt))
            eDOK_PJ._STcloud = CInt(CheckDBNull(rsSave("STcloud"), enumObjectType.CInt))
            eDOK_PJ._STfreidat = CDate(CheckDBNull(rsSave("STfreidat"), enumObjectType.CDate))
            eDOK_PJ._STfreiusr = CStr(CheckDBNull(rsSave("STfreiusr"), enumObjectType.CStr))
            eDOK_PJ._STnext = CLng(CheckDBNull(rsSave("STnext"), enumObjectType.CLng))
            eDOK_PJ._STprev = CLng(CheckDBNull(rsSave("STprev"), enumObjectType.CLng))
            '---------------------------------------
            eDOK_PJ._PJname = CStr(CheckDBNull(rsSave("PJname"), enumObjectType.CStr))
            ' For rows the LEFT JOIN could not match, PJname and PJkurzzeichen arrive as DBNull
            ' and pass through CheckDBNull like every other column.
            eDOK_PJ._PJkurzzeichen = CStr(CheckDBNull(rsSave("PJkurzzeichen"), enumObjectType.CStr))

            '---------------------------------------
            lstDOK_PJ.Add(eLfdNr, eDOK_PJ)
        End While
        ' Closing the reader releases the shared connection gCnn for the next command.
        rsSave.Close()
        Exit Sub
err_Load_DOK_PJ:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_DOK_PJ")
    End Sub

    Public Function Get_DOK_PJ(mDPJprojektnr As Long) As DOK_PJ
        Try
            ' The lookup uses the load's running-number keys. A missing key makes the SortedList
            ' indexer return Nothing, and any exception from the lookup or the cast also yields
            ' Nothing.
            Return CType(lstDOK_PJ.Item(mDPJprojektnr), DOK_PJ)
        Catch
            Return Nothing
        End Try
    End Function

    Public Property Count_DOK_PJ As Long
        Get
            ' The count is the number of rows read by the most recent load.
            Return lstDOK_PJ.Count()
        End Get
        Set(value As Long)

        End Set
    End Property
End Class
