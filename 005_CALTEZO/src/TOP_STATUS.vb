Imports GCON

''' <summary>
''' Each instance holds one sales-status row, keyed by project number, unit number and address
''' number. The TST properties map one-to-one onto TOP_STATUS columns. Instance methods read,
''' insert, update and delete such rows through the shared connection gCnn. The Shared methods test
''' whether rows exist and count addresses. The underscore-prefixed properties carry extra values
''' that none of the SQL in this class reads or writes.
''' </summary>
Public Class TOP_STATUS

    ''' <summary>
    ''' Deletes the status row for the three key values in the passed object, then removes the
    ''' WIEDERVORLAGE rows that carry the same key triple. The parameter is typed Object, so
    ''' property access is late-bound at run time. A runtime error jumps to the handler, which shows
    ''' a message box and leaves the function with the default Boolean, False.
    ''' </summary>
    Public Function Delete_TOP_STATUS(ByVal mTOP_STATUS As Object) As Boolean

        On Error GoTo Err_Delete_TOP_STATUS

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand

        '**** Löschung der Einheit
        cSQL = "DELETE FROM TOP_STATUS WHERE TSTprojektnr = ? AND TSTeinheitennr = ? AND TSTadnr = ?"

        ' OleDb uses positional "?" markers, so the three AddParam calls must follow the order
        ' projekt, einheit, adnr used in the WHERE clause.
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        ' If the status delete reports failure, the method returns before the WIEDERVORLAGE rows
        ' are touched.
        If Not syFunktionen.OleCommand(oCmd, "TOP_STATUS") Then
            Return False
        End If

        '*** Wiedervorlage löschen
        cSQL = "DELETE FROM WIEDERVORLAGE WHERE TMNprojektnr = ? AND TMNeinheitennr = ? AND TMNadnr = ?"
        ' WIEDERVORLAGE stores the same key under TMN column names, so the TST values from the
        ' object are bound to TMNprojektnr, TMNeinheitennr and TMNadnr in that order.
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        ' The Boolean from this call is not inspected, so the method's result depends only on the
        ' TOP_STATUS delete.
        syFunktionen.OleCommand(oCmd, "WIEDERVORLAGE")

        Return True
' This is reached only through On Error, because the normal path returns before it. Exit Function
' yields False because the result was never assigned.
Err_Delete_TOP_STATUS:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Delete_TOP_STATUS")
        Exit Function
    End Function

    ''' <summary>
    ''' Writes mTOP_STATUS over the row found under the old key (xProjektnr, xEinheitennr, xAdnr).
    ''' The SET list also rewrites the three key columns, so the row can move to a new key.
    ''' WIEDERVORLAGE rows then follow it. An optimistic-concurrency check on the change timestamp
    ''' runs before any write.
    ''' </summary>
    Public Function Update_TOP_STATUS(ByVal mTOP_STATUS As TOP_STATUS, ByVal xProjektnr As Long, ByVal xEinheitennr As String, ByVal xAdnr As Long) As Boolean
        '*** Mit Konfliktmanagment
        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim xVerkauf As New TOP_STATUS

        On Error GoTo Err_Update_TOP_STATUS
        ' Loads the row as it is now stored under the old key. If no such row exists,
        ' Read_TOP_STATUS returns Nothing, the next line's member access raises an error, and the
        ' handler makes the method return False.
        xVerkauf = xVerkauf.Read_TOP_STATUS(xProjektnr, xEinheitennr, xAdnr)
        ' Compares the stored change timestamp with the TSTaeda the caller loaded earlier. When
        ' CheckAEDA returns False, nothing is written and the method returns False.
        If syFunktionen.CheckAEDA(xVerkauf.mTSTaeda, mTOP_STATUS.TSTaeda) = False Then
            Return False
        End If
        ' The deletion flag is kept as exactly "*" or a single space: "", Nothing, "x" or any
        ' other value is stored as " ".
        If mTOP_STATUS.TSTloek <> "*" Then
            mTOP_STATUS.TSTloek = " "
        End If

        ' Replace_Az changes the passed object itself, so its return value is not needed here.
        Replace_Az(mTOP_STATUS)

        '*** Einheit updaten

        cSQL = "UPDATE TOP_STATUS set " &
                "TSTprojektnr = ?" &
                ", TSTeinheitennr = ?" &
                ", TSTadnr = ?" &
                ", TSTvkstatus = ?" &
                ", TSTvkstatusEH = ?" &
                ", TSTbindung = ?" &
                ", TSTbonitaet = ?" &
                ", TSTbemerkung = ?" &
                ", TSTvertragsnr = ?" &
                ", TSTerstdat = ?" &
                ", TSTresdat = ?" &
                ", TSTloek = ?" &
                ", TSTaeda = ?" &
                ", TSTaeuser = ?" &
                ", TSTerda = ?" &
                ", TSTeruser = ?" &
                "  WHERE TSTprojektnr = ? AND TSTeinheitennr = ? AND TSTadnr = ?"

        ' Binding order must match the SQL: the sixteen SET values first, then the three old key
        ' values for the WHERE clause, nineteen parameters in all.
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatus)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatusEH)
        AddParam(oCmd, mTOP_STATUS.TSTbindung)
        AddParam(oCmd, mTOP_STATUS.TSTbonitaet)
        AddParam(oCmd, mTOP_STATUS.TSTbemerkung)
        AddParam(oCmd, mTOP_STATUS.TSTvertragsnr)
        AddParam(oCmd, mTOP_STATUS.TSTerstdat)
        AddParam(oCmd, mTOP_STATUS.TSTresdat)
        AddParam(oCmd, mTOP_STATUS.TSTloek)
        ' The change timestamp and change user always come from the current clock and the
        ' logged-on Windows user (gWinUser), never from the object. This overrides the TSTaeda
        ' that was just used for the concurrency check.
        AddParam(oCmd, Now())
        AddParam(oCmd, gWinUser)
        ' The creation timestamp and creation user are written back unchanged from the object, so
        ' they keep whatever values it was loaded with.
        AddParam(oCmd, mTOP_STATUS.TSTerda)
        AddParam(oCmd, mTOP_STATUS.TSTeruser)
        ' The old key goes last, so the WHERE clause finds the row even when the SET list changes
        ' the key columns.
        AddParam(oCmd, xProjektnr)
        AddParam(oCmd, xEinheitennr)
        AddParam(oCmd, xAdnr)
        If Not syFunktionen.OleCommand(oCmd, "TOP_STATUS") Then
            Return False
        End If

        ' The check runs when any one of the three key parts differs. For example, old adnr 17 and
        ' new adnr 18 with the same project and unit moves all WIEDERVORLAGE rows from key (p, u,
        ' 17) to (p, u, 18).
        If xProjektnr <> mTOP_STATUS.TSTprojektnr Or xEinheitennr <> mTOP_STATUS.TSTeinheitennr Or xAdnr <> mTOP_STATUS.TSTadnr Then
            '*** die neuen Daten noch in WIEDERVORLAGE eintragen
            cSQL = "UPDATE WIEDERVORLAGE set TMNprojektnr = ?, TMNeinheitennr = ?, TMNadnr = ?" &
                   " WHERE TMNprojektnr = ? AND TMNeinheitennr = ? AND TMNadnr = ?"
            oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
            ' New key first for the SET clause, then the old key for the WHERE clause, matching
            ' the six markers.
            AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
            AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
            AddParam(oCmd, mTOP_STATUS.TSTadnr)
            AddParam(oCmd, xProjektnr)
            AddParam(oCmd, xEinheitennr)
            AddParam(oCmd, xAdnr)
            If Not syFunktionen.OleCommand(oCmd, "WIEDERVORLAGE") Then
                Return False
            End If

        End If

        Return True

' Shows the error number and text; Exit Function then returns False because the result was never
' set.
Err_Update_TOP_STATUS:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update TOP_STATUS")
        Exit Function
    End Function

    ''' <summary>
    ''' Inserts a new row from the object, after normalizing the deletion flag and credit value and
    ''' replacing double quotes. Both timestamp pairs are set to now and gWinUser. Errors are
    ''' reported in a message box, with a separate message for duplicate keys, and the method
    ''' returns False.
    ''' </summary>
    Public Function Insert_TOP_STATUS(ByVal mTOP_STATUS As TOP_STATUS) As Boolean
        On Error GoTo Err_Insert_TOP_STATUS

        If mTOP_STATUS.TSTloek <> "*" Then
            mTOP_STATUS.TSTloek = " "
        End If

        ' An empty credit value is stored as "0", the same default Read_TOP_STATUS applies when
        ' reading, so an empty value never reaches the table.
        If mTOP_STATUS.TSTbonitaet = "" Then
            mTOP_STATUS.TSTbonitaet = "0"
        End If

        Replace_Az(mTOP_STATUS)

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand

        cSQL = "INSERT INTO TOP_STATUS (TSTprojektnr, TSTeinheitennr, TSTadnr, TSTvkstatus, TSTvkstatusEH, TSTbindung, TSTbonitaet, " & _
                "TSTbemerkung, TSTvertragsnr, TSTerstdat, TSTresdat, TSTloek, " & _
                "TSTaeda, TSTaeuser, TSTerda, TSTeruser) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatus)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatusEH)
        AddParam(oCmd, mTOP_STATUS.TSTbindung)
        AddParam(oCmd, mTOP_STATUS.TSTbonitaet)
        AddParam(oCmd, mTOP_STATUS.TSTbemerkung)
        AddParam(oCmd, mTOP_STATUS.TSTvertragsnr)
        AddParam(oCmd, mTOP_STATUS.TSTerstdat)
        AddParam(oCmd, mTOP_STATUS.TSTresdat)
        AddParam(oCmd, mTOP_STATUS.TSTloek)
        ' Change and creation stamps both get Now() and gWinUser, so a fresh row starts with
        ' TSTaeda equal to TSTerda, apart from the moment between the two Now() calls.
        AddParam(oCmd, Now())
        AddParam(oCmd, gWinUser)
        AddParam(oCmd, Now())
        AddParam(oCmd, gWinUser)
        If Not syFunktionen.OleCommand(oCmd, "TOP_STATUS") Then
            Return False
        End If

        Return True

' DupKeyError inspects the error description text. When it signals a duplicate key, a specific
' "already present" message is shown instead of the raw error, and both paths return False.
Err_Insert_TOP_STATUS:
        If syFunktionen.DupKeyError(Err().Description) Then
            MsgBox("Verkaufsstatus ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert TOP_STATUS")
            Exit Function
        End If
        MsgBox("Fehler: " & Err().Number & " - " & Err().Description, MsgBoxStyle.Critical, "Fehler in Insert TOP_STATUS")
        Exit Function
    End Function

    ''' <summary>
    ''' Same normalization and insert as Insert_TOP_STATUS, but without On Error or message boxes.
    ''' An existing row with the same key counts as success, so callers can insert unconditionally.
    ''' </summary>
    Public Function Insert_TOP_STATUS_quiet(ByVal mTOP_STATUS As TOP_STATUS) As Boolean
        If mTOP_STATUS.TSTloek <> "*" Then
            mTOP_STATUS.TSTloek = " "
        End If

        If mTOP_STATUS.TSTbonitaet = "" Then
            mTOP_STATUS.TSTbonitaet = "0"
        End If

        Replace_Az(mTOP_STATUS)

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand

        cSQL = "INSERT INTO TOP_STATUS (TSTprojektnr, TSTeinheitennr, TSTadnr, TSTvkstatus, TSTvkstatusEH, TSTbindung, TSTbonitaet, " &
                "TSTbemerkung, TSTvertragsnr, TSTerstdat, TSTresdat, TSTloek, " &
                "TSTaeda, TSTaeuser, TSTerda, TSTeruser) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatus)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatusEH)
        AddParam(oCmd, mTOP_STATUS.TSTbindung)
        AddParam(oCmd, mTOP_STATUS.TSTbonitaet)
        AddParam(oCmd, mTOP_STATUS.TSTbemerkung)
        AddParam(oCmd, mTOP_STATUS.TSTvertragsnr)
        AddParam(oCmd, mTOP_STATUS.TSTerstdat)
        AddParam(oCmd, mTOP_STATUS.TSTresdat)
        AddParam(oCmd, mTOP_STATUS.TSTloek)
        AddParam(oCmd, Now())
        AddParam(oCmd, gWinUser)
        AddParam(oCmd, Now())
        AddParam(oCmd, gWinUser)

        ' The command runs directly with ExecuteNonQuery instead of through
        ' syFunktionen.OleCommand, so failures surface here as exceptions. Code before the Try
        ' block is not covered, and its exceptions reach the caller.
        Try
            oCmd.ExecuteNonQuery()
        Catch ex As Exception
            '*** bereits vorhanden
            If Not syFunktionen.DupKeyError(ex.Message) Then Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Insert variant that keeps every audit column exactly as supplied in the object, and does not
    ''' default an empty credit value to "0". Like the other quiet variant, it treats a duplicate
    ''' key as success and any other exception as False.
    ''' </summary>
    Public Function Insert_TOP_STATUS_quiet2(ByVal mTOP_STATUS As TOP_STATUS) As Boolean
        If mTOP_STATUS.TSTloek <> "*" Then
            mTOP_STATUS.TSTloek = " "
        End If

        Replace_Az(mTOP_STATUS)

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand

        cSQL = "INSERT INTO TOP_STATUS (TSTprojektnr, TSTeinheitennr, TSTadnr, TSTvkstatus, TSTvkstatusEH, TSTbindung, TSTbonitaet, " &
                "TSTbemerkung, TSTvertragsnr, TSTerstdat, TSTresdat, TSTloek, " &
                "TSTaeda, TSTaeuser, TSTerda, TSTeruser) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, mTOP_STATUS.TSTprojektnr)
        AddParam(oCmd, mTOP_STATUS.TSTeinheitennr)
        AddParam(oCmd, mTOP_STATUS.TSTadnr)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatus)
        AddParam(oCmd, mTOP_STATUS.TSTvkstatusEH)
        AddParam(oCmd, mTOP_STATUS.TSTbindung)
        AddParam(oCmd, mTOP_STATUS.TSTbonitaet)
        AddParam(oCmd, mTOP_STATUS.TSTbemerkung)
        AddParam(oCmd, mTOP_STATUS.TSTvertragsnr)
        AddParam(oCmd, mTOP_STATUS.TSTerstdat)
        AddParam(oCmd, mTOP_STATUS.TSTresdat)
        AddParam(oCmd, mTOP_STATUS.TSTloek)
        ' Unlike the other inserts, the change and creation stamps are bound from the object. A
        ' Date left unset is bound through AddParam's CStr conversion of its default value.
        AddParam(oCmd, mTOP_STATUS.TSTaeda)
        AddParam(oCmd, mTOP_STATUS.TSTaeuser)
        AddParam(oCmd, mTOP_STATUS.TSTerda)
        AddParam(oCmd, mTOP_STATUS.TSTeruser)

        Try
            oCmd.ExecuteNonQuery()
        Catch ex As Exception
            '*** bereits vorhanden
            If Not syFunktionen.DupKeyError(ex.Message) Then Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Loads the single row for the given key into a new instance, or returns Nothing when no row
    ''' matches. After an error it shows a message box, closes the reader if one was opened, and
    ''' also returns Nothing, so callers cannot tell the two cases apart.
    ''' </summary>
    Public Function Read_TOP_STATUS(ByVal nTSTprojektnr As Long, ByVal nTSTeinheitennr As String, ByVal nTSTadnr As Long) As TOP_STATUS
        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader
        Dim xTOPSTATUS As New TOP_STATUS
        On Error GoTo Err_Read_TOP_STATUS

        cSQL = "SELECT * FROM TOP_STATUS WHERE TSTprojektnr = ? AND TSTeinheitennr = ? AND TSTadnr = ?"
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nTSTprojektnr)
        AddParam(oCmd, nTSTeinheitennr)
        AddParam(oCmd, nTSTadnr)
        ' Only the first row is read. The three key columns together select at most one row when
        ' they form the table's key.
        oDr = oCmd.ExecuteReader
        oDr.Read()

        ' HasRows is true as soon as the query produced any row, so after the single Read() it
        ' guards the field mapping below.
        If oDr.HasRows Then
            ' CheckDBNull turns database NULLs into a value of the requested kind, so a NULL
            ' column never reaches the typed properties as DBNull.
            xTOPSTATUS.TSTprojektnr = syFunktionen.CheckDBNull(oDr("TSTprojektnr"), enumObjectType.VTLong)
            xTOPSTATUS.TSTeinheitennr = syFunktionen.CheckDBNull(oDr("TSTeinheitennr"), enumObjectType.VTString)
            xTOPSTATUS.TSTadnr = syFunktionen.CheckDBNull(oDr("TSTadnr"), enumObjectType.VTLong)
            xTOPSTATUS.TSTvkstatus = syFunktionen.CheckDBNull(oDr("TSTvkstatus"), enumObjectType.VTString)
            xTOPSTATUS.TSTvkstatusEH = syFunktionen.CheckDBNull(oDr("TSTvkstatusEH"), enumObjectType.VTString)
            xTOPSTATUS.TSTbindung = syFunktionen.CheckDBNull(oDr("TSTbindung"), enumObjectType.VTString)
            xTOPSTATUS.TSTbonitaet = syFunktionen.CheckDBNull(oDr("TSTbonitaet"), enumObjectType.VTString)

            xTOPSTATUS.TSTbemerkung = syFunktionen.CheckDBNull(oDr("TSTbemerkung"), enumObjectType.VTString)

            xTOPSTATUS.TSTvertragsnr = syFunktionen.CheckDBNull(oDr("TSTvertragsnr"), enumObjectType.VTLong)
            xTOPSTATUS.TSTerstdat = syFunktionen.CheckDBNull(oDr("TSTerstdat"), enumObjectType.VTDate)
            xTOPSTATUS.TSTresdat = syFunktionen.CheckDBNull(oDr("TSTresdat"), enumObjectType.VTDate)
            xTOPSTATUS.TSTloek = syFunktionen.CheckDBNull(oDr("TSTloek"), enumObjectType.VTString)
            xTOPSTATUS.TSTaeda = syFunktionen.CheckDBNull(oDr("TSTaeda"), enumObjectType.VTDate)
            xTOPSTATUS.TSTaeuser = syFunktionen.CheckDBNull(oDr("TSTaeuser"), enumObjectType.VTString)
            xTOPSTATUS.TSTerda = syFunktionen.CheckDBNull(oDr("TSTerda"), enumObjectType.VTDate)
            xTOPSTATUS.TSTeruser = syFunktionen.CheckDBNull(oDr("TSTeruser"), enumObjectType.VTString)

            ' Mirrors the insert rule: an empty credit value is presented as "0" to callers.
            If xTOPSTATUS.TSTbonitaet = "" Then
                xTOPSTATUS.TSTbonitaet = "0"
            End If

        Else
            xTOPSTATUS = Nothing
        End If
        ' Closing the reader is needed before gCnn can run another command, for example in
        ' Update_TOP_STATUS, which calls this method and then issues an UPDATE on the same
        ' connection.
        oDr.Close()
        Return xTOPSTATUS

Err_Read_TOP_STATUS:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Read_TOP_STATUS")
        If oDr IsNot Nothing Then oDr.Close()
        Return Nothing
    End Function

    ''' <summary>
    ''' Shared existence test for one key triple. It returns True when at least one matching row
    ''' exists. A runtime error also yields False, after a message box, so False means either "not
    ''' found" or "query failed".
    ''' </summary>
    Public Shared Function Check_TOP_STATUS(ByVal nTSTprojektnr As Long, ByVal nTSTeinheitennr As String, ByVal nTSTadnr As Long) As Boolean
        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader
        On Error GoTo Err_Check_TOP_STATUS

        cSQL = "SELECT * FROM TOP_STATUS WHERE TSTprojektnr = ? AND TSTeinheitennr = ? AND TSTadnr = ?"
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nTSTprojektnr)
        AddParam(oCmd, nTSTeinheitennr)
        AddParam(oCmd, nTSTadnr)
        oDr = oCmd.ExecuteReader
        oDr.Read()

        ' The reader is closed on both branches before returning, because the shared connection is
        ' reused by later commands.
        If oDr.HasRows Then
            oDr.Close()
            Return True
        Else
            oDr.Close()
            Return False
        End If

Err_Check_TOP_STATUS:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Check_TOP_STATUS")
        Return False
    End Function

    ''' <summary>
    ''' Like Check_TOP_STATUS, but without the unit number: True when the address has a status row
    ''' for any unit in the project.
    ''' </summary>
    Public Shared Function Check_TOP_STATUS_Allgemein(ByVal nTSTprojektnr As Long, ByVal nTSTadnr As Long) As Boolean
        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader
        On Error GoTo Err_Check_TOP_STATUS_Allgem

        cSQL = "SELECT * FROM TOP_STATUS WHERE TSTprojektnr = ? AND TSTadnr = ?"
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nTSTprojektnr)
        AddParam(oCmd, nTSTadnr)
        oDr = oCmd.ExecuteReader
        oDr.Read()

        If oDr.HasRows Then
            oDr.Close()
            Return True
        Else
            oDr.Close()
            Return False
        End If

Err_Check_TOP_STATUS_Allgem:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Check_TOP_STATUS_Allgemein")
        Return False
    End Function

    ''' <summary>
    ''' Counts distinct addresses in a project that have a status below '6', come from the given
    ''' address source (ADquelle), and were created between nDatVon and nDatBis. Returns 0 when
    ''' nothing matches or, after a message box, when the query fails.
    ''' </summary>
    Public Shared Function Sum_TOPstatus_Projekt_Herkunft(ByVal nProjektnr As Long, ByVal nHerkunft As String, ByVal nDatVon As String, ByVal nDatBis As String) As Long
        On Error GoTo Err_Sum_OBJ_TOPstatus_Projekt

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader

        ' gDBsql selects the SQL dialect. In the "A" form the subquery groups by TSTadnr and the
        ' outer query counts the groups, which gives the same number as count(DISTINCT TSTadnr) in
        ' the other form. For example, rows for addresses 5, 5 and 9 form two groups and yield 2.
        If gDBsql = "A" Then

            ' In this form the two date strings are pasted into the SQL text, so callers must pass
            ' them already formatted as date literals this dialect accepts. Only the project and
            ' source are bound as parameters.
            cSQL = "SELECT count(*) as Anzahl from(SELECT count(*) FROM TOP_STATUS LEFT JOIN ADRESSE " &
            "on TOP_STATUS.TSTadnr = ADRESSE.ADadnr " &
            "WHERE TSTprojektnr = ? AND TSTvkstatus<'6' AND ADRESSE.ADquelle = ? AND TSTerda >= " & nDatVon & " And TSTerda <= " & nDatBis & " GROUP BY TSTadnr)"
        Else
            ' TSTvkstatus is compared as text, so '0' through '5' qualify and '6' does not. The
            ' condition on ADRESSE.ADquelle also removes status rows without a matching address,
            ' because NULL never equals the bound value.
            cSQL = "SELECT count(DISTINCT TSTadnr) as Anzahl " &
            "FROM TOP_STATUS LEFT JOIN ADRESSE on TOP_STATUS.TSTadnr = ADRESSE.ADadnr " &
            "WHERE TSTprojektnr = ? AND TSTvkstatus<'6' AND ADRESSE.ADquelle = ? AND TSTerda >= ? And TSTerda <= ?"
        End If

        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nProjektnr)
        AddParam(oCmd, nHerkunft)
        ' The date parameters are bound only for the non-"A" form. The number of AddParam calls
        ' must match the number of markers in whichever SQL text was built above.
        If gDBsql <> "A" Then
            AddParam(oCmd, nDatVon)
            AddParam(oCmd, nDatBis)
        End If
        oDr = oCmd.ExecuteReader
        oDr.Read()

        ' The count query returns exactly one row, so the Else branch is reached only if that
        ' guarantee fails.
        If oDr.HasRows Then
            Sum_TOPstatus_Projekt_Herkunft = syFunktionen.CheckDBNull(oDr("Anzahl"), enumObjectType.VTLong)
        Else
            Sum_TOPstatus_Projekt_Herkunft = 0
        End If
        oDr.Close()

        Exit Function

Err_Sum_OBJ_TOPstatus_Projekt:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Sum_TOPstatus_Projekt_Herkunft")
        If oDr IsNot Nothing Then oDr.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Counts distinct addresses in the project with status exactly '4' and the given address
    ''' source. It only counts units whose unit type, looked up in CODE_POS under code name
    ''' 'EINHEITENART', has CTPtxt3 = '1'. It uses the same dialect switch, date handling and
    ''' 0-on-failure behavior as Sum_TOPstatus_Projekt_Herkunft.
    ''' </summary>
    Public Shared Function Sum_TOPstatus_Projekt_Herkunft_Käufer(ByVal nProjektnr As Long, ByVal nHerkunft As String, ByVal nDatVon As String, ByVal nDatBis As String) As Long
        On Error GoTo Err_Sum_OBJ_TOPstatus_Projekt_Käufer

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader

        If gDBsql = "A" Then

            ' This dialect needs each additional join wrapped in parentheses. The code-name filter
            ' sits in WHERE instead of the ON clause, and both placements keep only 'EINHEITENART'
            ' code rows.
            cSQL = "SELECT count(*) as Anzahl from(SELECT count(*) FROM ((TOP_STATUS LEFT JOIN ADRESSE " &
            "on TOP_STATUS.TSTadnr = ADRESSE.ADadnr) " &
            "LEFT JOIN TOPS on (TSTprojektnr = TOPprojektnr and TSTeinheitennr = TOPeinheitennr)) " &
            "LEFT JOIN CODE_POS on CTPindex = TOPeinheitenart " &
            "WHERE TSTprojektnr = ? AND ADRESSE.ADquelle = ? AND TSTvkstatus='4' AND CTPcodename = 'EINHEITENART' AND CTPtxt3 = '1' AND TSTerda >= " & nDatVon & " And TSTerda <= " & nDatBis & " GROUP BY TSTadnr)"
        Else
            ' TOPS is joined on project and unit number to get the unit type (TOPeinheitenart),
            ' and CODE_POS is joined on that type. The WHERE conditions on CTPtxt3 and ADquelle
            ' drop rows where either lookup found nothing.
            cSQL = "SELECT count(DISTINCT TSTadnr) as Anzahl " &
            "FROM TOP_STATUS LEFT JOIN ADRESSE on TOP_STATUS.TSTadnr = ADRESSE.ADadnr " &
            "LEFT JOIN TOPS on TSTprojektnr = TOPprojektnr and TSTeinheitennr = TOPeinheitennr " &
            "LEFT JOIN CODE_POS on CTPcodename = 'EINHEITENART' and CTPindex = TOPeinheitenart " &
            "WHERE TSTprojektnr = ? AND TSTvkstatus='4' AND ADRESSE.ADquelle = ? AND CTPtxt3 = '1' AND TSTerda >= ? And TSTerda <= ?"
        End If

        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nProjektnr)
        AddParam(oCmd, nHerkunft)
        If gDBsql <> "A" Then
            AddParam(oCmd, nDatVon)
            AddParam(oCmd, nDatBis)
        End If
        oDr = oCmd.ExecuteReader
        oDr.Read()

        If oDr.HasRows Then
            Sum_TOPstatus_Projekt_Herkunft_Käufer = syFunktionen.CheckDBNull(oDr("Anzahl"), enumObjectType.VTLong)
        Else
            Sum_TOPstatus_Projekt_Herkunft_Käufer = 0
        End If
        oDr.Close()

        Exit Function

Err_Sum_OBJ_TOPstatus_Projekt_Käufer:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Sum_TOPstatus_Projekt_Herkunft")
        If oDr IsNot Nothing Then oDr.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Counts distinct addresses in a project that satisfy an extra condition. nStatus is not a
    ''' value but a complete SQL boolean expression appended after AND. For example, nStatus =
    ''' "TSTvkstatus='4'" with project 12 gives "... WHERE TSTprojektnr = 12 AND TSTvkstatus='4'".
    ''' </summary>
    Public Shared Function Sum_TOPstatus(ByVal nProjektnr As Long, ByVal nStatus As String) As Long
        On Error GoTo Err_SumTOPstatus

        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader

        ' No parameters are bound in either dialect: the project number and the condition are both
        ' part of the SQL text. The "A" form counts the groups of a GROUP BY TSTadnr subquery
        ' instead of using count(DISTINCT).
        If gDBsql = "A" Then
            cSQL = "SELECT count(*) as Anzahl from(SELECT count(*) FROM TOP_STATUS " &
                    "WHERE TSTprojektnr = " & nProjektnr & " AND " & nStatus & " GROUP BY TSTadnr)"
        Else
            cSQL = "SELECT count(DISTINCT TSTadnr) as Anzahl " &
                "FROM TOP_STATUS WHERE TSTprojektnr = " & nProjektnr & " AND " & nStatus
        End If
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        oDr = oCmd.ExecuteReader
        oDr.Read()

        If oDr.HasRows Then
            Sum_TOPstatus = syFunktionen.CheckDBNull(oDr("Anzahl"), enumObjectType.VTLong)
        Else
            Sum_TOPstatus = 0
        End If
        oDr.Close()

        Exit Function

Err_SumTOPstatus:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Sum_TOPstatus")
        If oDr IsNot Nothing Then oDr.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Folds every status row of one address in one project into a single new instance. Remarks are
    ''' joined line by line, and the latest change timestamp across the rows is kept. All other
    ''' properties keep their default values. With no matching rows, the result is an empty instance
    ''' rather than Nothing.
    ''' </summary>
    Public Function Get_TOP_STATUS_Verteiler(ByVal nTSTprojektnr As Long, ByVal nTSTeinheitennr As String, ByVal nTSTadnr As Long) As TOP_STATUS
        '**** Damit werden die besten Daten für den Verteiler gesucht.
        Dim cSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oDr As OleDb.OleDbDataReader
        On Error GoTo Err_Check_TOP_STATUS

        cSQL = "SELECT * FROM TOP_STATUS WHERE TSTprojektnr = ? AND TSTadnr = ?"
        oCmd = New OleDb.OleDbCommand(cSQL, gCnn)
        AddParam(oCmd, nTSTprojektnr)
        AddParam(oCmd, nTSTadnr)
        oDr = oCmd.ExecuteReader

        Dim xVerkauf As TOP_STATUS

        ' A fresh instance starts with TSTbemerkung = Nothing and TSTaeda at Date's default value,
        ' the earliest possible date. Any real timestamp from the rows therefore compares as
        ' later.
        xVerkauf = New TOP_STATUS

        While oDr.Read()

            ' In VB string comparison Nothing equals "", so the first row always takes the Else
            ' branch and its remark, even an empty one, becomes the start value.
            If xVerkauf.TSTbemerkung <> "" Then
                If syFunktionen.CheckDBNull(oDr("TSTbemerkung"), enumObjectType.VTString) <> "" Then
                    ' A remark is appended only when it is non-empty and differs from the whole
                    ' text gathered so far, not from each earlier remark. Rows "A", "B", "A" give
                    ' "A", then "A"+CrLf+"B", then "A"+CrLf+"B"+CrLf+"A".
                    If syFunktionen.CheckDBNull(oDr("TSTbemerkung"), enumObjectType.VTString) <> xVerkauf.TSTbemerkung Then
                        xVerkauf.TSTbemerkung = xVerkauf.TSTbemerkung & vbCrLf & syFunktionen.CheckDBNull(oDr("TSTbemerkung"), enumObjectType.VTString)
                    End If
                End If
            Else
                xVerkauf.TSTbemerkung = syFunktionen.CheckDBNull(oDr("TSTbemerkung"), enumObjectType.VTString)
            End If

            ' Keeps the maximum TSTaeda over all rows. For rows dated 3 March and 1 March, the
            ' result holds 3 March whatever the row order.
            If syFunktionen.CheckDBNull(oDr("TSTaeda"), enumObjectType.VTDate) > xVerkauf.TSTaeda Then
                xVerkauf.TSTaeda = syFunktionen.CheckDBNull(oDr("TSTaeda"), enumObjectType.VTDate)
            End If

        End While

        oDr.Close()

        Return xVerkauf

Err_Check_TOP_STATUS:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Check_TOP_STATUS")
        If oDr IsNot Nothing Then oDr.Close()
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the next positional parameter. OleDb ignores the "?" name and binds by order, so
    ''' callers must add values in the exact order of the markers in their SQL.
    ''' </summary>
    Private Shared Sub AddParam(ByVal oCmd As OleDb.OleDbCommand, ByVal xValue As Object)
        ' Nothing is bound as an empty string, so an unset string property is written as "" rather
        ' than NULL.
        If xValue Is Nothing Then
            xValue = ""
        ElseIf TypeOf xValue Is Date Then
            xValue = CStr(xValue)
        ElseIf TypeOf xValue Is Long AndAlso CLng(xValue) >= Integer.MinValue AndAlso CLng(xValue) <= Integer.MaxValue Then
            xValue = CInt(xValue)
        End If
        oCmd.Parameters.AddWithValue("?", xValue)
    End Sub

    ''' <summary>
    ''' Replaces every double quote with a single quote in the unit number, remark, deletion flag
    ''' and both user names of the passed object. Because it changes the object itself, callers
    ''' ignore the returned reference. The Object parameter makes the property access late-bound.
    ''' </summary>
    Private Function Replace_Az(ByVal mTOP_STATUS As Object) As TOP_STATUS

        mTOP_STATUS.TSTeinheitennr = Replace(mTOP_STATUS.TSTeinheitennr, """", "'")
        mTOP_STATUS.TSTbemerkung = Replace(mTOP_STATUS.TSTbemerkung, """", "'")
        mTOP_STATUS.TSTloek = Replace(mTOP_STATUS.TSTloek, """", "'")

        mTOP_STATUS.TSTaeuser = Replace(mTOP_STATUS.TSTaeuser, """", "'")
        mTOP_STATUS.TSTeruser = Replace(mTOP_STATUS.TSTeruser, """", "'")

        Return mTOP_STATUS

    End Function

    ''' <summary>
    ''' Project part of the row key; Update_TOP_STATUS may change it, and then moves matching
    ''' WIEDERVORLAGE rows along with it.
    ''' </summary>
    Private mTSTprojektnr As Long
    Public Property TSTprojektnr() As Long
        Get
            Return mTSTprojektnr
        End Get
        Set(ByVal Value As Long)
            mTSTprojektnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Unit part of the key, held as text; Replace_Az turns any double quotes in it into single
    ''' quotes before a write.
    ''' </summary>
    Private mTSTeinheitennr As String
    Public Property TSTeinheitennr() As String
        Get
            Return mTSTeinheitennr
        End Get
        Set(ByVal Value As String)
            mTSTeinheitennr = Value
        End Set
    End Property

    Private mTSTadnr As Long
    Public Property TSTadnr() As Long
        Get
            Return mTSTadnr
        End Get
        Set(ByVal Value As Long)
            mTSTadnr = Value
        End Set
    End Property

    Private mTSTvkstatus As String
    Public Property TSTvkstatus() As String
        Get
            Return mTSTvkstatus
        End Get
        Set(ByVal Value As String)
            mTSTvkstatus = Value
        End Set
    End Property

    Private mTSTvkstatusEH As String
    Public Property TSTvkstatusEH() As String
        Get
            Return mTSTvkstatusEH
        End Get
        Set(ByVal Value As String)
            mTSTvkstatusEH = Value
        End Set
    End Property


    Private mTSTbindung As String
    Public Property TSTbindung() As String
        Get
            Return mTSTbindung
        End Get
        Set(ByVal Value As String)
            mTSTbindung = Value
        End Set
    End Property

    ''' <summary>
    ''' Credit value kept as text; both Insert_TOP_STATUS and Read_TOP_STATUS turn an empty value
    ''' into "0".
    ''' </summary>
    Private mTSTbonitaet As String
    Public Property TSTbonitaet() As String
        Get
            Return mTSTbonitaet
        End Get
        Set(ByVal Value As String)
            mTSTbonitaet = Value
        End Set
    End Property

    ''' <summary>
    ''' Free-text remark; in Get_TOP_STATUS_Verteiler it collects the remarks of several rows
    ''' separated by CrLf.
    ''' </summary>
    Private mTSTbemerkung As String
    Public Property TSTbemerkung() As String
        Get
            Return mTSTbemerkung
        End Get
        Set(ByVal Value As String)
            mTSTbemerkung = Value
        End Set
    End Property

    Private mTSTvertragsnr As Long
    Public Property TSTvertragsnr() As Long
        Get
            Return mTSTvertragsnr
        End Get
        Set(ByVal Value As Long)
            mTSTvertragsnr = Value
        End Set
    End Property

    Private mTSTerstdat As Date
    Public Property TSTerstdat() As Date
        Get
            Return mTSTerstdat
        End Get
        Set(ByVal Value As Date)
            mTSTerstdat = Value
        End Set
    End Property

    Private mTSTresdat As Date
    Public Property TSTresdat() As Date
        Get
            Return mTSTresdat
        End Get
        Set(ByVal Value As Date)
            mTSTresdat = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletion flag. Before inserts and updates it is normalized to "*" or a single space.
    ''' </summary>
    Private mTSTloek As String
    Public Property TSTloek() As String
        Get
            Return mTSTloek
        End Get
        Set(ByVal Value As String)
            mTSTloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Last-change timestamp. Update_TOP_STATUS compares it with the stored value before writing,
    ''' then overwrites it with Now().
    ''' </summary>
    Private mTSTaeda As Date
    Public Property TSTaeda() As Date
        Get
            Return mTSTaeda
        End Get
        Set(ByVal Value As Date)
            mTSTaeda = Value
        End Set
    End Property

    Private mTSTaeuser As String
    Public Property TSTaeuser() As String
        Get
            Return mTSTaeuser
        End Get
        Set(ByVal Value As String)
            mTSTaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Creation timestamp. Insert_TOP_STATUS and Insert_TOP_STATUS_quiet set it to Now(), while
    ''' updates and Insert_TOP_STATUS_quiet2 write the value held in the object.
    ''' </summary>
    Private mTSTerda As Date
    Public Property TSTerda() As Date
        Get
            Return mTSTerda
        End Get
        Set(ByVal Value As Date)
            mTSTerda = Value
        End Set
    End Property

    Private mTSTeruser As String
    Public Property TSTeruser() As String
        Get
            Return mTSTeruser
        End Get
        Set(ByVal Value As String)
            mTSTeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' The underscore-prefixed properties from here on hold address, project and unit values next
    ''' to the status row. None of this class's SQL fills or stores them.
    ''' </summary>
    Private m_ADsube As String
    Public Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property
    Private m_ADzuskennz As String
    Public Property _ADzuskennz() As String
        Get
            Return m_ADzuskennz
        End Get
        Set(ByVal Value As String)
            m_ADzuskennz = Value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean field is exposed as Integer, so VB converts on each access. Setting 0 stores
    ''' False and any other number stores True, and reading True returns -1, so setting 1 reads back
    ''' as -1.
    ''' </summary>
    Private m_ADnomail As Boolean
    Public Property _ADnomail() As Integer
        Get
            Return m_ADnomail
        End Get
        Set(ByVal Value As Integer)
            m_ADnomail = Value
        End Set
    End Property
    Private m_ADanrede As String
    Public Property _ADanrede() As String
        Get
            Return m_ADanrede
        End Get
        Set(ByVal Value As String)
            m_ADanrede = Value
        End Set
    End Property
    Private m_ADtitel As String
    Public Property _ADtitel() As String
        Get
            Return m_ADtitel
        End Get
        Set(ByVal Value As String)
            m_ADtitel = Value
        End Set
    End Property
    Private m_ADznf1 As String
    Public Property _ADznf1() As String
        Get
            Return m_ADznf1
        End Get
        Set(ByVal Value As String)
            m_ADznf1 = Value
        End Set
    End Property
    Private m_ADvnf2 As String
    Public Property _ADvnf2() As String
        Get
            Return m_ADvnf2
        End Get
        Set(ByVal Value As String)
            m_ADvnf2 = Value
        End Set
    End Property
    Private m_ADstrasse As String
    Public Property _ADstrasse() As String
        Get
            Return m_ADstrasse
        End Get
        Set(ByVal Value As String)
            m_ADstrasse = Value
        End Set
    End Property
    Private m_ADland As String
    Public Property _ADland() As String
        Get
            Return m_ADland
        End Get
        Set(ByVal Value As String)
            m_ADland = Value
        End Set
    End Property
    Private m_ADplz As String
    Public Property _ADplz() As String
        Get
            Return m_ADplz
        End Get
        Set(ByVal Value As String)
            m_ADplz = Value
        End Set
    End Property
    Private m_ADort As String
    Public Property _ADort() As String
        Get
            Return m_ADort
        End Get
        Set(ByVal Value As String)
            m_ADort = Value
        End Set
    End Property
    Private m_ADtelp As String
    Public Property _ADtelp() As String
        Get
            Return m_ADtelp
        End Get
        Set(ByVal Value As String)
            m_ADtelp = Value
        End Set
    End Property
    Private m_ADfaxp As String
    Public Property _ADfaxp() As String
        Get
            Return m_ADfaxp
        End Get
        Set(ByVal Value As String)
            m_ADfaxp = Value
        End Set
    End Property
    Private m_ADtelf As String
    Public Property _ADtelf() As String
        Get
            Return m_ADtelf
        End Get
        Set(ByVal Value As String)
            m_ADtelf = Value
        End Set
    End Property
    Private m_ADfaxf As String
    Public Property _ADfaxf() As String
        Get
            Return m_ADfaxf
        End Get
        Set(ByVal Value As String)
            m_ADfaxf = Value
        End Set
    End Property
    Private m_ADmobil1 As String
    Public Property _ADmobil1() As String
        Get
            Return m_ADmobil1
        End Get
        Set(ByVal Value As String)
            m_ADmobil1 = Value
        End Set
    End Property
    Private m_ADmobil2 As String
    Public Property _ADmobil2() As String
        Get
            Return m_ADmobil2
        End Get
        Set(ByVal Value As String)
            m_ADmobil2 = Value
        End Set
    End Property
    Private m_ADemail As String
    Public Property _ADemail() As String
        Get
            Return m_ADemail
        End Get
        Set(ByVal Value As String)
            m_ADemail = Value
        End Set
    End Property
    Private m_ADquelle As String
    Public Property _ADquelle() As String
        Get
            Return m_ADquelle
        End Get
        Set(ByVal Value As String)
            m_ADquelle = Value
        End Set
    End Property
    Private m_ADzustaendig As String
    Public Property _ADzustaendig() As String
        Get
            Return m_ADzustaendig
        End Get
        Set(ByVal Value As String)
            m_ADzustaendig = Value
        End Set
    End Property
    Private m_ADaeda As Date
    Public Property _ADaeda() As Date
        Get
            Return m_ADaeda
        End Get
        Set(ByVal Value As Date)
            m_ADaeda = Value
        End Set
    End Property
    Private m_ADaeuser As String
    Public Property _ADaeuser() As String
        Get
            Return m_ADaeuser
        End Get
        Set(ByVal Value As String)
            m_ADaeuser = Value
        End Set
    End Property
    Private m_ADerda As Date
    Public Property _ADerda() As Date
        Get
            Return m_ADerda
        End Get
        Set(ByVal Value As Date)
            m_ADerda = Value
        End Set
    End Property
    Private m_ADeruser As String
    Public Property _ADeruser() As String
        Get
            Return m_ADeruser
        End Get
        Set(ByVal Value As String)
            m_ADeruser = Value
        End Set
    End Property
    Private m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    Private m_PJbereich As String
    Public Property _PJbereich() As String
        Get
            Return m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property
    Private m_pgmbereich As String
    Public Property _pgmbereich() As String
        Get
            Return m_pgmbereich
        End Get
        Set(ByVal Value As String)
            m_pgmbereich = Value
        End Set
    End Property
    ''' <summary>
    ''' Unit prices, area and room count are held as Decimal, so values from the unit table keep
    ''' their decimal places.
    ''' </summary>
    Private m_TOPvkISTbrutto As Decimal
    Public Property _TOPvkISTbrutto() As Decimal
        Get
            Return m_TOPvkISTbrutto
        End Get
        Set(ByVal Value As Decimal)
            m_TOPvkISTbrutto = Value
        End Set
    End Property
    Private m_TOPvkISTnetto As Decimal
    Public Property _TOPvkISTnetto() As Decimal
        Get
            Return m_TOPvkISTnetto
        End Get
        Set(ByVal Value As Decimal)
            m_TOPvkISTnetto = Value
        End Set
    End Property
    Private m_TOPeinheitenart As String
    Public Property _TOPeinheitenart() As String
        Get
            Return m_TOPeinheitenart
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart = Value
        End Set
    End Property
    Private m_TOPvkpreisbrutto As Decimal
    Public Property _TOPvkpreisbrutto() As Decimal
        Get
            Return m_TOPvkpreisbrutto
        End Get
        Set(ByVal Value As Decimal)
            m_TOPvkpreisbrutto = Value
        End Set
    End Property
    Private m_TOPvkpreisnetto As Decimal
    Public Property _TOPvkpreisnetto() As Decimal
        Get
            Return m_TOPvkpreisnetto
        End Get
        Set(ByVal Value As Decimal)
            m_TOPvkpreisnetto = Value
        End Set
    End Property
    Private m_TOPnutzflaeche As Decimal
    Public Property _TOPnutzflaeche() As Decimal
        Get
            Return m_TOPnutzflaeche
        End Get
        Set(ByVal Value As Decimal)
            m_TOPnutzflaeche = Value
        End Set
    End Property
    Private m_TOPzimmer As Decimal
    Public Property _TOPzimmer() As Decimal
        Get
            Return m_TOPzimmer
        End Get
        Set(ByVal Value As Decimal)
            m_TOPzimmer = Value
        End Set
    End Property
    Private m_ADsprache As String
    Public Property _ADsprache() As String
        Get
            Return m_ADsprache
        End Get
        Set(ByVal Value As String)
            m_ADsprache = Value
        End Set
    End Property

    Private m_VIP As String
    Public Property _VIP() As String
        Get
            Return m_VIP
        End Get
        Set(ByVal Value As String)
            m_VIP = Value
        End Set
    End Property

    ''' <summary>
    ''' Address-related date held as Date; it is only a container here and no method of this class
    ''' reads it.
    ''' </summary>
    Private m_ADgebdatum As Date
    Public Property _ADgebdatum() As Date
        Get
            Return m_ADgebdatum
        End Get
        Set(ByVal Value As Date)
            m_ADgebdatum = Value
        End Set
    End Property

End Class
