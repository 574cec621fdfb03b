' Shared lookup and check helpers on the partial A_BO class, all reading through the shared
' connection gCnn. They compute the next position number for several detail tables, test whether
' matching records exist, and decide whether a user or address is still referenced or needs a
' data-protection warning. Some queries pass strings as OleDb "?" parameters. The others
' concatenate the numeric ids and quote-doubled strings into SQL, either directly or through the
' globals gSQLlimit and gSQLwhere, which the list loaders then read. So any caller relying on
' those globals finds them overwritten afterwards. Where an error handler exists, it shows a
' message box and the function returns its type's default: 0, False, Nothing or the minimum date.
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports GCON.dcProcuctivity
Imports GCON.spEasyPDF
Imports CALTEZO.A_BO
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Imports VintaSoft.Imaging
Imports VintaSoft.Imaging.Pdf
Imports s2industries.ZUGFeRD

Partial Public Class A_BO
    ''' <summary>
    ''' Returns the next free position number for a payment plan name: the highest existing ZPPposnr
    ''' plus 1, or 1 when the plan has no positions yet. For example, existing positions 1, 2 and 5
    ''' give 6, so gaps are never refilled. On any error the message is shown and the result is 0,
    ''' which callers must not use as a position.
    ''' </summary>
    Public Shared Function ZAHLPLAN_POS_GetPosnr(ByVal xZpname As String) As Long
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader

        On Error GoTo ErrorExit

        dbCmd.CommandText = "SELECT TOP 1 ZPPposnr FROM ZAHLPLAN_POS WHERE ZPPzpname = ? ORDER BY ZPPposnr DESC"
        ' OleDb binds parameters by position, so the "?" name is ignored; a Nothing name is sent
        ' as an empty string so AddWithValue always receives a value.
        dbCmd.Parameters.AddWithValue("?", If(xZpname, ""))
        dbCmd.Connection = gCnn
        dbReader = dbCmd.ExecuteReader()

        ' With TOP 1 and a descending sort, the single row read here is the current maximum.
        dbReader.Read()
        If dbReader.HasRows Then
            ZAHLPLAN_POS_GetPosnr = dbReader("ZPPposnr") + 1
        Else
            ZAHLPLAN_POS_GetPosnr = 1
        End If

        dbReader.Close()
        Exit Function
ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "Fehler in ZAHLPLAN_POS_GetPosnr")
    End Function
    ''' <summary>
    ''' Next position for a contract's WVERTRAG_BG rows: the highest WVBposnr plus 1, but the
    ''' numbering starts at 2 when the contract has none yet. For example, no rows gives 2, and a
    ''' maximum of 4 gives 5. Errors yield 0 after the message.
    ''' </summary>
    Public Shared Function WVERTRAG_BG_GetPosnr(ByVal xVertragsnr As Long) As Long
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader

        On Error GoTo ErrorExit

        ' The contract number is a Long, so concatenating it cannot break the quoting of the
        ' statement.
        dbCmd.CommandText = "SELECT TOP 1 WVBposnr FROM WVERTRAG_BG WHERE WVBwvnr = " & xVertragsnr & " ORDER BY WVBposnr DESC"
        dbCmd.Connection = gCnn
        dbReader = dbCmd.ExecuteReader()

        dbReader.Read()
        If dbReader.HasRows Then
            WVERTRAG_BG_GetPosnr = dbReader("WVBposnr") + 1
        Else
            WVERTRAG_BG_GetPosnr = 2
        End If

        dbReader.Close()
        Exit Function
ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "Fehler in WVERTRAG_BG_GetPosnr")
    End Function
    ''' <summary>
    ''' Next entry number for WVERTRAG_EA in steps of 10: no rows gives 10 and a maximum of 30 gives
    ''' 40. The step is added to whatever maximum is stored, so a stored 25 yields 35 rather than a
    ''' multiple of 10.
    ''' </summary>
    Public Shared Function WVERTRAG_EA_GetPosnr(ByVal xVertragsnr As Long) As Long
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader

        On Error GoTo ErrorExit

        dbCmd.CommandText = "SELECT TOP 1 WVEeanr FROM WVERTRAG_EA WHERE WVEwvnr = " & xVertragsnr & " ORDER BY WVEeanr DESC"
        dbCmd.Connection = gCnn
        dbReader = dbCmd.ExecuteReader()

        dbReader.Read()
        If dbReader.HasRows Then
            WVERTRAG_EA_GetPosnr = dbReader("WVEeanr") + 10
        Else
            WVERTRAG_EA_GetPosnr = 10
        End If

        dbReader.Close()
        Exit Function
ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "Fehler in WVERTRAG_EA_GetPosnr")
    End Function
    ''' <summary>
    ''' Next WVERTRAG_NACHTRAG position for a contract, counting up by 1 from 1, with the same
    ''' maximum-plus-one rule and the same 0 result on error.
    ''' </summary>
    Public Shared Function WVERTRAG_NACHTRAG_GetPosnr(ByVal xVertragsnr As Long) As Long
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader

        On Error GoTo ErrorExit

        dbCmd.CommandText = "SELECT TOP 1 WVNposnr FROM WVERTRAG_NACHTRAG WHERE WVNwvnr = " & xVertragsnr & " ORDER BY WVNposnr DESC"
        dbCmd.Connection = gCnn
        dbReader = dbCmd.ExecuteReader()

        dbReader.Read()
        If dbReader.HasRows Then
            WVERTRAG_NACHTRAG_GetPosnr = dbReader("WVNposnr") + 1
        Else
            WVERTRAG_NACHTRAG_GetPosnr = 1
        End If

        dbReader.Close()
        Exit Function
ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "Fehler in WVERTRAG_NACHTRAG_GetPosnr")
    End Function
    ''' <summary>
    ''' Looks up an open down-payment invoice for a contract (ARKrechart 'A', not yet marked ARKazok
    ''' 'J', status not '4') and returns its gross amount, or 0 when none matches. With nAction
    ''' "Read" the user may decline it, giving 0. With "Write" the invoice is marked as settled, so
    ''' later calls stop finding it. There is no error handler, so database errors reach the caller.
    ''' </summary>
    Public Shared Function Anzahlung_Check(ByVal xVertragsnr As Long, ByVal nAction As String) As Double
        Dim AnzBrutto As Double
        Dim dbList As New ARListe
        Dim dbObject As New AR

        dbList.Load_AR_Liste("", "WHERE ARKvertragsnr = " & xVertragsnr & " AND ARKrechart = 'A' and ARKazok <> 'J' and ARKstatus <> '4'")

        If dbList.Count_AR > 0 Then
            ' Only the list entry at position 1 is taken, so at most one invoice's gross amount is
            ' returned even when several match.
            dbObject = dbList.Get_AR(1)
            AnzBrutto += dbObject.ARKbrutto

            ' The question is asked only for a positive amount; a zero or negative gross is
            ' returned unchanged without asking.
            If nAction = "Read" And AnzBrutto > 0 Then
                rC = MsgBox("Soll die Anzahlung in Höhe von " & "EUR " & Format(AnzBrutto, "####,##0.00") & " berücksichtigt werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Rechnung erstellen")

                If rC = vbNo Then
                    AnzBrutto = 0
                End If
            End If

            ' Marking happens regardless of the amount and without a prompt; the amount is still
            ' returned so the caller can book it in the same step.
            If nAction = "Write" Then
                dbObject.ARKazok = "J"
                dbObject.Update_AR_azok(dbObject)
            End If
        End If

        Return AnzBrutto
    End Function
    ''' <summary>
    ''' True when at least one GEWERKE row exists for the project and construction lot. An empty
    ''' gSQLlimit loads every matching row, although only the count is used.
    ''' </summary>
    Public Shared Function GEWERKE_Check(ByVal xProjektnr As Long, ByVal xBaulos As String) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New GEWERKEListe

        On Error GoTo ErrorExit


        gSQLlimit = ""
        ' Doubling single quotes keeps a lot name such as O'Neil inside its string literal instead
        ' of ending it.
        gSQLwhere = "WHERE GEWprojektnr = " & xProjektnr & " AND GEWbaulos = '" & Replace(xBaulos, "'", "''") & "'"
        dbList.Load_GEWERKE_Liste(gSQLlimit, gSQLwhere)

        If dbList.Count_GEWERKE > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "GEWERKE_Check")
    End Function
    ''' <summary>
    ''' True when the project has at least one KVERTRAG row with KVKvertragsart '1'; errors show a
    ''' message and give False.
    ''' </summary>
    Public Shared Function KVERTRAG_Check(ByVal xProjektnr As Long) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New KVERTRAGListe

        On Error GoTo ErrorExit


        gSQLlimit = ""
        gSQLwhere = "WHERE KVKprojektnr = " & xProjektnr & " AND KVKvertragsart = '1'"
        dbList.Load_KVERTRAG_Liste(gSQLlimit, gSQLwhere)

        If dbList.Count_KVERTRAG > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "KVERTRAG_Check")
    End Function
    ''' <summary>
    ''' Returns the earliest handover date recorded for a project, optionally limited to one
    ''' construction lot, when gDBsql is "S". The ascending sort with TOP 1 picks the oldest date
    ''' after 01.01.1900. NULL dates fail that comparison, so they are never selected. Returns
    ''' #1/1/1899# when nothing qualifies or in any other database mode; after an exception the
    ''' message is shown and the default Date is returned.
    ''' </summary>
    Public Shared Function KVERTRAG_übergeben_Check(ByVal xProjektnr As Long, Optional ByVal xBaulos As String = "") As Date
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String

        If gDBsql = "S" Then
            Try
                If xBaulos = "" Then
                    strSQL = "SELECT TOP 1 KVKuebergabe FROM KVERTRAG WHERE KVKprojektnr = " & xProjektnr & " AND KVKuebergabe > '01.01.1900' ORDER BY KVKuebergabe"
                Else
                    strSQL = "SELECT TOP 1 KVKuebergabe FROM KVERTRAG WHERE KVKprojektnr = " & xProjektnr & " AND KVKbaulos = ? AND KVKuebergabe > '01.01.1900' ORDER BY KVKuebergabe"
                End If


                ' The command is rebuilt here so the statement text matches the parameter count:
                ' the lot parameter is added only when the SQL contains its "?".
                dbCmd = New System.Data.OleDb.OleDbCommand(strSQL, gCnn)
                If xBaulos <> "" Then
                    dbCmd.Parameters.AddWithValue("?", xBaulos)
                End If
                dbReader = dbCmd.ExecuteReader()

                dbReader.Read()
                If dbReader.HasRows Then
                    KVERTRAG_übergeben_Check = CheckDBNull(dbReader.Item("KVKuebergabe"), enumObjectType.DateType)
                Else
                    KVERTRAG_übergeben_Check = #1/1/1899#
                End If

                dbReader.Close()
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "KVERTRAG_übergeben_Check")
            End Try
        Else
            KVERTRAG_übergeben_Check = #1/1/1899#
        End If

    End Function
    ''' <summary>
    ''' True when a WVERTRAG row matches project, lot, trade group and trade number exactly; every
    ''' string value is quote-doubled before being concatenated.
    ''' </summary>
    Public Shared Function WVERTRAG_GEW_Check(ByVal xProjektnr As Long, ByVal xBaulos As String, ByVal xGewgruppe As String, ByVal xGewerknr As String) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New WVERTRAGListe

        On Error GoTo ErrorExit


        gSQLlimit = ""
        gSQLwhere = "WHERE WVprojektnr = " & xProjektnr & " AND WVbaulos = '" & Replace(xBaulos, "'", "''") & "' AND WVgewgruppe = '" & Replace(xGewgruppe, "'", "''") & "' AND WVgewerknr = '" & Replace(xGewerknr, "'", "''") & "'"
        dbList.Load_WVERTRAG_Liste(gSQLlimit, gSQLwhere)

        If dbList.Count_WVERTRAG > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "WVERTRAG_GEW_Check")
    End Function
    ''' <summary>
    ''' True when the lot has at least one WVERTRAG row whose trade group falls between '1  ' and '6
    ''' '. TOP 1 suffices because only existence is tested.
    ''' </summary>
    Public Shared Function WVERTRAG_Check(ByVal xProjektnr As Long, ByVal xBaulos As String) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New WVERTRAGListe

        On Error GoTo ErrorExit


        gSQLlimit = "TOP 1"
        ' The bounds are compared as strings, so any value sorting between them qualifies. For
        ' example, '10 ' is included, while '6A' sorts above '6  ' and is excluded.
        gSQLwhere = "WHERE WVprojektnr = " & xProjektnr & " AND WVbaulos = '" & Replace(xBaulos, "'", "''") & "' AND WVgewgruppe >= '1  ' AND WVgewgruppe <= '6  '"
        dbList.Load_WVERTRAG_Liste(gSQLlimit, gSQLwhere)

        If dbList.Count_WVERTRAG > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "WVERTRAG_Check")
    End Function
    ''' <summary>
    ''' True when any ER row exists for the project and lot; TOP 1 keeps the load to a single row.
    ''' </summary>
    Public Shared Function ER_Check(ByVal xProjektnr As Long, ByVal xBaulos As String) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New ERListe

        On Error GoTo ErrorExit


        gSQLlimit = "TOP 1"
        gSQLwhere = "WHERE ERprojektnr = " & xProjektnr & " AND ERbaulos = '" & Replace(xBaulos, "'", "''") & "'"
        dbList.Load_ER_Liste(gSQLlimit, gSQLwhere, False)

        If dbList.Count_ER > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "ER_Check")
    End Function
    ''' <summary>
    ''' Returns how many ER rows reference the contract, capped at 2 by TOP 2. The result tells
    ''' apart none (0), exactly one (1) and several (2) without counting them all; errors also
    ''' return 0.
    ''' </summary>
    Public Shared Function ER_WVERTRAG_Check(ByVal xProjektnr As Long, ByVal xWvnr As Long) As Long
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New ERListe

        On Error GoTo ErrorExit


        gSQLlimit = "TOP 2"
        gSQLwhere = "WHERE ERprojektnr = " & xProjektnr & " AND ERwvnr = " & xWvnr
        dbList.Load_ER_Liste(gSQLlimit, gSQLwhere, False)

        ER_WVERTRAG_Check = dbList.Count_ER

        Exit Function
ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "ER_WVERTRAG_Check")
    End Function
    ''' <summary>
    ''' True when an ER row matches project, lot, trade group and trade number, built the same way
    ''' as WVERTRAG_GEW_Check.
    ''' </summary>
    Public Shared Function ER_GEW_Check(ByVal xProjektnr As Long, ByVal xBaulos As String, ByVal xGewgruppe As String, ByVal xGewerknr As String) As Boolean
        Dim ok As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbList As New ERListe

        On Error GoTo ErrorExit


        gSQLlimit = ""
        gSQLwhere = "WHERE ERprojektnr = " & xProjektnr & " AND ERbaulos = '" & Replace(xBaulos, "'", "''") & "' AND ERgewgruppe = '" & Replace(xGewgruppe, "'", "''") & "' AND ERgewerknr = '" & Replace(xGewerknr, "'", "''") & "'"
        dbList.Load_ER_Liste(gSQLlimit, gSQLwhere, False)

        If dbList.Count_ER > 0 Then
            ok = True
        Else
            ok = False
        End If

        Return ok

ErrorExit:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "WVERTRAG_GEW_Check")
    End Function
    ''' <summary>
    ''' True when a BENUTZER row carries exactly this user name; a Nothing name is searched as an
    ''' empty string. There is no error handler, so failures propagate.
    ''' </summary>
    Public Shared Function ER_UserCheck(ByVal xBenutzer As String) As Boolean
        Dim ok As Boolean = False
        Dim DREcommand As System.Data.OleDb.OleDbCommand
        Dim DREreader As System.Data.OleDb.OleDbDataReader
        Dim DREsql As String

        DREsql = "SELECT USRbenutzer from BENUTZER where USRbenutzer = ?"
        DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
        DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
        DREreader = DREcommand.ExecuteReader()

        DREreader.Read()
        If DREreader.HasRows Then
            ok = True
        End If

        DREreader.Close()

        Return ok
    End Function
    ''' <summary>
    ''' True when the project has at least one KVERTRAG linked to an AR row of type 'SR'; this is
    ''' only checked when gDBsql is "S". The condition on ARKrechart discards contracts without any
    ''' AR match, so the left join behaves like an inner one here.
    ''' </summary>
    Public Shared Function TOP_übergeben_Check(ByVal xProjektnr As Long) As Boolean
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String

        If gDBsql = "S" Then
            Try
                strSQL = "SELECT count(*) as Anzahl FROM KVERTRAG left JOIN AR on KVERTRAG.KVKvertragsnr = ARKvertragsnr WHERE KVKprojektnr = " & xProjektnr & " AND ARKrechart ='SR'"

                dbCmd = New System.Data.OleDb.OleDbCommand(strSQL, gCnn)
                dbReader = dbCmd.ExecuteReader()

                dbReader.Read()
                ' COUNT(*) always yields one row, so this branch is taken whenever the query
                ' succeeds; a count of 0 leaves the Boolean at its default False.
                If dbReader.HasRows() Then

                    If CheckDBNull(dbReader.Item("Anzahl"), enumObjectType.LngType) > 0 Then
                        TOP_übergeben_Check = True
                    End If
                Else
                    TOP_übergeben_Check = False
                End If

                dbReader.Close()
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "TOP_übergeben_Check")
            End Try
        Else
            TOP_übergeben_Check = False
        End If
    End Function
    ''' <summary>
    ''' Lists who holds a unit of the project in sales status '3' or '3A', when gDBsql is "S". Each
    ''' matching TOP_STATUS row yields one line "unit - ADsube" from the joined address, and the
    ''' lines are separated by CRLF.
    ''' </summary>
    Public Shared Function TOP_reserviert_Check(ByVal xProjektnr As Long, ByVal xEinheitennr As String) As String
        Dim strResEA As String
        Dim dbCmd As New System.Data.OleDb.OleDbCommand
        Dim dbReader As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String

        If gDBsql = "S" Then
            Try
                strSQL = "SELECT ADsube FROM TOP_STATUS LEFT JOIN ADRESSE on TOP_STATUS.TSTadnr = ADRESSE.ADadnr WHERE TSTprojektnr = " & xProjektnr & " AND TSTeinheitennr = ? AND (TSTvkstatus = '3' or TSTvkstatus = '3A')"

                dbCmd = New System.Data.OleDb.OleDbCommand(strSQL, gCnn)
                dbCmd.Parameters.AddWithValue("?", If(xEinheitennr, ""))
                dbReader = dbCmd.ExecuteReader()

                ' Order matters: the first test appends only once text exists, and the second
                ' seeds the first line. For two holders A and B of unit E1, the result is "E1 -
                ' A", CRLF, "E1 - B". With no rows the string stays Nothing, which VB string
                ' comparison treats as equal to "".
                Do While dbReader.Read()
                    If strResEA <> "" Then
                        strResEA = strResEA & vbCrLf & xEinheitennr & " - " & CheckDBNull(dbReader.Item("ADsube"), enumObjectType.StrType)
                    End If
                    If strResEA = "" Then
                        strResEA = xEinheitennr & " - " & CheckDBNull(dbReader.Item("ADsube"), enumObjectType.StrType)
                    End If
                Loop

                dbReader.Close()

                TOP_reserviert_Check = strResEA
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "TOP_reserviert_Check")
            End Try
        Else
            TOP_reserviert_Check = ""
        End If
    End Function
    ''' <summary>
    ''' True when the user is still referenced anywhere that needs a responsible person. It checks,
    ''' in order, responsible addresses, responsible defects, follow-ups, ER rows awaiting ERfbuser2
    ''' with status '0', and ER rows awaiting ERfbuser with status '1'. It stops at the first
    ''' positive count, so later tables are queried only when all earlier counts are 0. There is no
    ''' error handler.
    ''' </summary>
    Public Shared Function Benutzer_Check(ByVal xBenutzer As String) As Boolean
        Dim DREcommand As System.Data.OleDb.OleDbCommand
        Dim DREreader As System.Data.OleDb.OleDbDataReader
        Dim DREsql As String
        Dim Anzahl As Long = 0

        DREsql = "SELECT count(*) as Anzahl from ADRESSE where ADzustaendig = ?"
        DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
        DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
        DREreader = DREcommand.ExecuteReader()

        DREreader.Read()
        If DREreader.HasRows() Then
            Anzahl = CheckDBNull(DREreader.Item("Anzahl"), enumObjectType.LngType)
        End If

        DREreader.Close()
        If Anzahl > 0 Then
            Return True
        Else
            DREsql = "SELECT count(*) as Anzahl from MAENGEL where MNGzustaendig = ?"
            DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
            DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
            DREreader = DREcommand.ExecuteReader()

            DREreader.Read()
            If DREreader.HasRows() Then
                Anzahl = CheckDBNull(DREreader.Item("Anzahl"), enumObjectType.LngType)
            End If

            DREreader.Close()
            If Anzahl > 0 Then
                Return True
            Else
                DREsql = "SELECT count(*) as Anzahl from WIEDERVORLAGE where TMNbenutzer = ?"
                DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
                DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
                DREreader = DREcommand.ExecuteReader()

                DREreader.Read()
                If DREreader.HasRows() Then
                    Anzahl = CheckDBNull(DREreader.Item("Anzahl"), enumObjectType.LngType)
                End If

                DREreader.Close()
                If Anzahl > 0 Then
                    Return True
                Else
                    ' Both ER checks pair a user column with its own status value, so a user
                    ' listed in ERfbuser2 only counts while ERfbstatus is '0'.
                    DREsql = "SELECT count(*) as Anzahl from ER where ERfbuser2 = ? and ERfbstatus = '0'"
                    DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
                    DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
                    DREreader = DREcommand.ExecuteReader()

                    DREreader.Read()
                    If DREreader.HasRows() Then
                        Anzahl = CheckDBNull(DREreader.Item("Anzahl"), enumObjectType.LngType)
                    End If

                    DREreader.Close()
                    If Anzahl > 0 Then
                        Return True
                    Else
                        DREsql = "SELECT count(*) as Anzahl from ER where ERfbuser = ? and ERfbstatus = '1'"
                        DREcommand = New System.Data.OleDb.OleDbCommand(DREsql, gCnn)
                        DREcommand.Parameters.AddWithValue("?", If(xBenutzer, ""))
                        DREreader = DREcommand.ExecuteReader()

                        DREreader.Read()
                        If DREreader.HasRows() Then
                            Anzahl = CheckDBNull(DREreader.Item("Anzahl"), enumObjectType.LngType)
                        End If

                        DREreader.Close()
                        If Anzahl > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Warns that an address has not received data-protection information. Returns -1 for an
    ''' address with ADadnr 0; as a MsgBoxResult this is never a button result, so callers can tell
    ''' it apart. Otherwise, when PARSY1.z1 is 1, ADadtype is not "F", either ADfadnr is 0 or
    ''' _ADadtype is not "F", and ADdsgvo is not "J", the user is warned. In single mode it shows an
    ''' OK notice and returns vbIgnore. In serial mode it returns the Yes/No/Cancel answer so a
    ''' batch can skip this contact or stop. In every other case it returns vbIgnore.
    ''' </summary>
    Public Shared Function ADdsgvo_Check(nAD As ADRESSE, Optional nSerie As Boolean = False) As MsgBoxResult
        If nAD.ADadnr = 0 Then
            Return -1
        Else
            If PARSY1.z1 = 1 And nAD.ADadtype <> "F" And (nAD.ADfadnr = 0 Or nAD._ADadtype <> "F") And nAD.ADdsgvo <> "J" Then
                If Not (nSerie) Then
                    MsgBox(nAD.ADsube.ToUpper & " hat DSGVO-Informationen nicht erhalten.", MsgBoxStyle.OkOnly, "HINWEIS")
                    Return vbIgnore
                Else
                    Return MsgBox(nAD.ADsube.ToUpper & " hat DSGVO-Informationen nicht erhalten." & vbCrLf & "-> Kontakt und alle weiteren trotzdem übernehmen?", MsgBoxStyle.YesNoCancel, "HINWEIS")
                End If
            Else
                Return vbIgnore
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rules as the overload taking an address object, but the address is first read by
    ''' number. -1 is returned when Read_ADRESSE yields Nothing; the new ADRESSE on the next line
    ''' only serves to make that call.
    ''' </summary>
    Public Shared Function ADdsgvo_Check(nADnr As Long, Optional nSerie As Boolean = False) As MsgBoxResult
        Dim dbObject As New ADRESSE

        dbObject = dbObject.Read_ADRESSE(nADnr, False)

        If dbObject Is Nothing Then
            Return -1
        Else
            If PARSY1.z1 = 1 And dbObject.ADadtype <> "F" And (dbObject.ADfadnr = 0 Or dbObject._ADadtype <> "F") And dbObject.ADdsgvo <> "J" Then
                If Not (nSerie) Then
                    MsgBox(dbObject.ADsube.ToUpper & " hat DSGVO-Informationen nicht erhalten.", MsgBoxStyle.OkOnly, "HINWEIS")
                    Return vbIgnore
                Else
                    Return MsgBox(dbObject.ADsube.ToUpper & " hat DSGVO-Informationen nicht erhalten." & vbCrLf & "-> Kontakt und alle weiteren trotzdem übernehmen?", MsgBoxStyle.YesNoCancel, "HINWEIS")
                End If
            Else
                Return vbIgnore
            End If
        End If
    End Function
End Class
