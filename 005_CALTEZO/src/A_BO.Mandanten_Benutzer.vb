' Loads selection lists into two-column DataTables and recalculates paid and open amounts of
' outgoing invoices, all through the shared OleDb connection gCnn. The list loaders each run one
' to three readers in turn, add one row per result row, and on errors 5 or 13 resume at the next
' statement. On any other error they show a message box and return Nothing. AR_BetragOffen sums
' the payments of one invoice and writes the result into the AR record, a linked ER record if
' there is one, and each AR position. It sets the globals gSQLlimit and gSQLwhere before every
' list load. The two ER update functions each run two UPDATE statements, split by ERgewgruppe
' range, to assign approval users.
Imports System.Data.OleDb
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports s2industries.ZUGFeRD

Imports CALTEZO.KB

Partial Public Class A_BO

#Region "1. Listen laden"

    '''<summary>
    ''' Laden der Mandanten in der Projektverwaltung, für die Ausgangsrechnungen vorhanden sind
    '''</summary>
    Public Shared Function LadeMandanten() As DataTable

        ' One command object serves all three queries; only CommandText changes between them.
        Dim cmd As New OleDbCommand

        ' Errors 5 and 13 jump back to the statement after the failing one, so a bad conversion
        ' skips only that assignment. Any other error shows a message box and the function returns
        ' Nothing.
        On Error GoTo Err_

        Dim rsData As OleDbDataReader
        Dim strErr As String

        '1. Zunächst die Ausgangsrechnungen
        Dim dTable As New DataTable
        ' Mandant holds the key value and Bezeichnung the display text built from it.
        dTable.Columns.Add("Mandant", GetType(String))
        dTable.Columns.Add("Bezeichnung", GetType(String))

        ' Counts booked outgoing FIBU entries (FIBkzEA 'A') per ARKmandant, matched to AR by
        ' project and invoice number, and leaves out '*NO'.
        cmd.CommandText = "SELECT ARKmandant, COUNT(*) as Anzahl from FIBU " &
            " LEFT JOIN AR on (FIBU.FIBprojektnr = AR.ARKprojektnr and FIBU.FIBarechnungsnr = AR.ARKarechnungsnr) " &
            " where FIBgebucht = '1' AND FIBkzEA = 'A' and ARKmandant <> '*NO' GROUP BY ARKmandant"

        cmd.Connection = gCnn

        rsData = cmd.ExecuteReader

        Dim rWert As DataRow
        While rsData.Read

            rWert = dTable.NewRow()
            rWert("Mandant") = syFunktionen.CheckDBNull(rsData("ARKmandant"), enumObjectType.ObjType)
            ' For example, Mandant M1 with a count of 12 gives "M1  |  12 Ausgangsrechnungen".
            rWert("Bezeichnung") = syFunktionen.CheckDBNull(rsData("ARKmandant"), enumObjectType.ObjType) & "  |  " & syFunktionen.CheckDBNull(rsData("Anzahl"), enumObjectType.StrType) & " Ausgangsrechnungen "
            dTable.Rows.Add(rWert)

        End While
        ' The reader is closed before the next ExecuteReader, because an OleDbConnection allows
        ' only one open reader at a time.
        rsData.Close()

        '2. ER-Buch
        cmd.CommandText = "SELECT PJmandant, COUNT(*) as Anzahl from ((FIBU " &
            " LEFT JOIN PROJEKT on FIBU.FIBprojektnr = PROJEKT.PJprojektnr) " &
            " LEFT JOIN ER on (FIBU.FIBrechnungsnr = ER.ERwvnr and FIBU.FIBposnr = ER.ERposnr)) " &
            " where FIBgebucht = '1' and FIBkzEA = 'E' and ERstoreid > 0 and PJmandant <> '*NO' GROUP BY PJmandant"

        cmd.Connection = gCnn

        rsData = cmd.ExecuteReader

        While rsData.Read

            rWert = dTable.NewRow()
            rWert("Mandant") = syFunktionen.CheckDBNull(rsData("PJmandant"), enumObjectType.ObjType)
            rWert("Bezeichnung") = syFunktionen.CheckDBNull(rsData("PJmandant"), enumObjectType.ObjType) & "  |  " & syFunktionen.CheckDBNull(rsData("Anzahl"), enumObjectType.StrType) & " Eingangsrechnungen"
            dTable.Rows.Add(rWert)

        End While
        rsData.Close()

        '3. Vermittler-Rechnungen
        cmd.CommandText = "SELECT ERBmandant, COUNT(*) as Anzahl from " &
            " (FIBU " &
            " LEFT JOIN ER_BUCH on FIBU.FIBvertragsnr = ER_BUCH.ERBid) " &
            " where FIBgebucht = '1' and FIBkzEA = 'B' and ERBstoreid > 0 GROUP BY ERBmandant"

        cmd.Connection = gCnn

        rsData = cmd.ExecuteReader

        While rsData.Read

            rWert = dTable.NewRow()
            rWert("Mandant") = syFunktionen.CheckDBNull(rsData("ERBmandant"), enumObjectType.ObjType)
            rWert("Bezeichnung") = syFunktionen.CheckDBNull(rsData("ERBmandant"), enumObjectType.ObjType) & "  |  " & syFunktionen.CheckDBNull(rsData("Anzahl"), enumObjectType.StrType) & " Eingangsrechnungen (ER-Buch)"
            dTable.Rows.Add(rWert)

        End While
        rsData.Close()

        ' Row order is all AR groups, then ER groups, then ER_BUCH groups, each in the order the
        ' database returns them.
        Return dTable

Err_:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        strErr = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeMandanten")
        Return Nothing

    End Function
    '''<summary>
    ''' Laden der Mandanten in der Projektverwaltung, für die Ausgangsrechnungen vorhanden sind
    '''</summary>
    Public Shared Function LadeMandanten_Bereich(ByVal nBereich As String) As DataTable

        Dim cmd As New OleDbCommand

        On Error GoTo Err_

        Dim rsData As OleDbDataReader
        Dim strErr As String

        Dim dTable As New DataTable
        dTable.Columns.Add("Mandant", GetType(String))
        dTable.Columns.Add("Bezeichnung", GetType(String))

        ' Because CTPcodename is tested in WHERE, only projects whose Mandant has a CODE_POS entry
        ' of code 'MANDANT' are listed. GROUP BY removes duplicate projects.
        cmd.CommandText = "SELECT PROJEKT.PJmandant, CODE_POS.CTPtxt2 from PROJEKT " &
            "LEFT JOIN CODE_POS on PROJEKT.PJmandant = CODE_POS.CTPtxt1 " &
            "where PJbereich = ? and PJrohliste <> 'N' and PJmandant <> '*NO' and PJmandant <> '' and CTPcodename = 'MANDANT' " &
            "GROUP BY PJmandant, CTPtxt2"
        ' A null Bereich becomes an empty string. The ? placeholder is filled by position, not by
        ' the parameter name.
        cmd.Parameters.AddWithValue("@PJbereich", If(nBereich, String.Empty))

        cmd.Connection = gCnn

        rsData = cmd.ExecuteReader

        While rsData.Read

            Dim rWert As DataRow = dTable.NewRow()
            rWert("Mandant") = syFunktionen.CheckDBNull(rsData("PJmandant"), enumObjectType.ObjType)
            ' For example, "M1 Musterfirma", separated by a single space.
            rWert("Bezeichnung") = syFunktionen.CheckDBNull(rsData("PJmandant"), enumObjectType.ObjType) & " " & syFunktionen.CheckDBNull(rsData("CTPtxt2"), enumObjectType.ObjType)
            dTable.Rows.Add(rWert)

        End While
        rsData.Close()

        Return dTable

Err_:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        strErr = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeMandanten")
        Return Nothing

    End Function

    '''<summary>
    ''' Laden der Bearbeiter in der Projektverwaltung und der Neuanlage
    '''</summary>
    Public Shared Function LadeBenutzer(ByVal nBereich As String) As DataTable

        Dim cmd As New OleDbCommand

        On Error GoTo Err_

        ' "P" selects users with USRbererctl '2' and "F" selects users with USRbererfrei '2'. Both
        ' exclude inactive users and 'systemuser'.
        If nBereich = "P" Then cmd.CommandText = "SELECT USRbenutzer, USRname FROM BENUTZER WHERE USRinaktiv = '0' and USRbenutzer <> 'systemuser' and USRbererctl = '2'"
        If nBereich = "F" Then cmd.CommandText = "SELECT USRbenutzer, USRname FROM BENUTZER WHERE USRinaktiv = '0' and USRbenutzer <> 'systemuser' and USRbererfrei = '2'"

        cmd.Connection = gCnn

        Dim rsData As OleDbDataReader = cmd.ExecuteReader

        Dim strErr As String
        Dim dTable As New DataTable
        dTable.Columns.Add("Benutzer", GetType(String))
        dTable.Columns.Add("Name", GetType(String))

        While rsData.Read

            Dim rWert As DataRow = dTable.NewRow()
            ' Values are copied as read, with no DBNull conversion.
            rWert("Benutzer") = rsData("USRbenutzer")
            rWert("Name") = rsData("USRname")
            dTable.Rows.Add(rWert)

        End While
        rsData.Close()

        Return dTable

Err_:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        strErr = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeBenutzer")
        Return Nothing

    End Function

    '''<summary>
    ''' Liste der MVK Vertragsindezierungen laden
    '''</summary>
    Public Shared Function LadeIndices(ByVal nProjektnr As Int64) As DataTable

        Dim cmd As New OleDbCommand

        On Error GoTo Err_

        ' A project number of 0 lists the indices of all projects with MVKtopstatus '0'.
        If nProjektnr = 0 Then
            cmd.CommandText = "SELECT MVKvpi FROM MVERTRAG where MVKtopstatus='0' GROUP BY MVKvpi"

        Else
            cmd.CommandText = "SELECT MVKvpi FROM MVERTRAG where MVKprojektnr = " & nProjektnr & " AND MVKtopstatus='0' GROUP BY MVKvpi"

        End If

        cmd.Connection = gCnn

        Dim rsData As OleDbDataReader = cmd.ExecuteReader

        Dim strErr As String
        Dim dTable As New DataTable
        dTable.Columns.Add("Code", GetType(String))
        dTable.Columns.Add("Codetext", GetType(String))

        ' An "(alle)" row with code "0" is always first, even when no index is found.
        Dim rWert As DataRow = dTable.NewRow()
        rWert("Code") = "0"
        rWert("Codetext") = "(alle)"
        dTable.Rows.Add(rWert)

        While rsData.Read

            rWert = dTable.NewRow()
            rWert("Code") = rsData("MVKvpi")
            ' The display text comes from LadeCodebezeichnung for code group MVINDEX and the index
            ' value.
            rWert("Codetext") = LadeCodebezeichnung("MVINDEX", CStr(rsData("MVKvpi")), "A")
            dTable.Rows.Add(rWert)

        End While
        rsData.Close()

        Return dTable

Err_:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        strErr = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeIndices")
        Return Nothing

    End Function

#End Region

#Region "4. Bezahlte Beträge"

    ''' <summary>
    ''' Recomputes paid and open amounts of one outgoing invoice from its ZAHLUNG rows. No return
    ''' value is assigned.
    ''' </summary>
    Public Shared Function AR_BetragOffen(ByVal xArechnungsnr As Int64)

        Dim ErrStr As String
        Dim cmd As New OleDbCommand
        Dim zahlliste As New ZAHLUNGListe
        Dim ar As New AR
        Dim xSum As Decimal
        Dim xDate As Date

        On Error GoTo Err_

        ' The list loader takes the shared globals gSQLlimit and gSQLwhere as arguments, so both
        ' are overwritten before each load and keep the last value afterwards.
        GCON.syKonstanten.gSQLlimit = ""
        ' Sorting by date leaves xDate at the date of the latest payment after the loop.
        GCON.syKonstanten.gSQLwhere = "WHERE ZLGarechnungsnr = " & xArechnungsnr & " ORDER BY ZLGdatum"
        zahlliste.Load_ZAHLUNG_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        Dim i, j As Int64
        Dim aZahl As ZAHLUNG

        For i = 1 To zahlliste.Count_ZAHLUNG
            aZahl = New ZAHLUNG
            aZahl = zahlliste.Get_ZAHLUNG(i)
            ' For example, payments of 100 and 50 give xSum 150.
            xSum = xSum + aZahl.ZLGbetrag
            xDate = aZahl.ZLGdatum
        Next i

        ar = ar.Read_AR(xArechnungsnr)

        ar.ARKbezahlt = xSum
        ar.ARKoffen = ar.ARKbrutto - ar.ARKbezahlt
        ' A write-off flag of -1 forces the open amount to 0 whatever was paid.
        If ar.ARKausbuchkz = -1 Then ar.ARKoffen = 0
        ar.ARKdatbezahlt = xDate
        ar.Update_AR(ar)

        Dim aer As ER
        If ar.ARKernr <> 0 Then
            aer = New ER
            aer = aer.Read_ER(0, ar.ARKernr)
            ' For credit notes (ERrechnungsart "GS") the sign flips, so a paid amount of 150
            ' becomes -150 on the ER record.
            aer.ERzahlbetrag = ar.ARKbezahlt * IIf(aer.ERrechnungsart = "GS", -1, 1)
            aer.ERdatbezahlt = xDate
            ' The ER counts as paid once nothing is open, including overpayment.
            aer.Erbezahlt = IIf(ar.ARKoffen <= 0, True, False)
            aer.Update_ER(aer)
        End If

        ' aus ar_pos die Bezahlbeträge aufsplitten

        Dim arposlist As New AR_POSListe
        Dim arpos As AR_POS

        GCON.syKonstanten.gSQLlimit = ""
        GCON.syKonstanten.gSQLwhere = "WHERE ARParechnungsnr = " & xArechnungsnr
        arposlist.Load_AR_POS_Liste(GCON.syKonstanten.gSQLlimit, GCON.syKonstanten.gSQLwhere)

        ' Positions are filled in load order with the remaining xSum, which is reduced as it goes.
        For i = 1 To arposlist.Count_AR_POS
            arpos = New AR_POS
            arpos = arposlist.Get_AR_POS(i)
            ' When an amount is still open, the payment sum fills positions up to their gross
            ' until it runs out. For example, xSum 150 over grosses 100, 80 and 40 gives 100, 50
            ' and 0.
            If ar.ARKoffen > 0 Then
                If xSum <> 0 Then
                    If xSum >= arpos.ARPbrutto Then
                        arpos.ARPzahlbetrag = arpos.ARPbrutto
                        xSum = xSum - arpos.ARPbrutto
                    Else
                        arpos.ARPzahlbetrag = xSum
                        xSum = 0
                    End If
                    arpos.ARPzahldatum = xDate
                    ' Days between the payment date and the due date; this is negative if paid
                    ' before the due date.
                    arpos.ARPzinstage = ar.ARKdatbezahlt.Subtract(ar.ARKfaellig).Days
                Else
                    arpos.ARPzahldatum = Date.MinValue
                    arpos.ARPzahlbetrag = 0
                    arpos.ARPzinstage = Nothing
                End If
            Else
                ' When nothing is open (fully paid or written off), every position counts as paid
                ' in full.
                arpos.ARPzahlbetrag = arpos.ARPbrutto
                arpos.ARPzahldatum = xDate
                arpos.ARPzinstage = ar.ARKdatbezahlt.Subtract(ar.ARKfaellig).Days
            End If
            ' Positions with no payment get zero interest days.
            If arpos.ARPzahlbetrag <= 0 Then arpos.ARPzinstage = 0
            arpos.Update_AR_POS(arpos)
        Next i

        ' The function leaves here so the error handler below runs only on an error.
        Exit Function

Err_:
        ' Updates written before the error stay in place; the function returns Nothing.
        GCON.syKonstanten.rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.Critical, "Fehler in AR_BetragOffen")

    End Function

    ''' <summary>
    ''' Setzen ERfbUser Standard bei allen nicht freigegebenen ER des MPs bzw. eines Vertrages
    ''' </summary>
    ''' <param name="xProjektnr">entweder MPnr oder VERTnr</param> 
    ''' <param name="xUser">Benutzer Standard</param>
    ''' <param name="xUser2">Benutzer Frei</param>
    Public Shared Function ER_ERfbUser_Update(ByVal xProjektnr As Int64, ByVal xUser As String, ByVal xUser2 As String)

        Dim cmd As New OleDbCommand
        Dim rsda As OleDbDataReader
        Dim sql As String
        Dim lstu As Int64

        Try
            ' ERgewgruppe is compared as text against the padded values '1  ' and '6  '. Rows
            ' inside this range get xUser, and the second statement gives rows outside it xUser2.
            ' Only ER rows with ERfbStatus other than '2' are changed.
            sql = "UPDATE ER set ERfbUser = ?  " &
                 "WHERE (ERgewgruppe >= '1  ' and ERgewgruppe <= '6  ') and ERfbStatus <> '2' and ERprojektnr = " & xProjektnr
            cmd = New OleDbCommand(sql, gCnn)
            cmd.Parameters.AddWithValue("@ERfbUser", If(xUser, String.Empty))
            ' If the first update fails, the function returns False before the second runs. If the
            ' second fails, the first is already applied.
            If OleCommand(cmd, "ER") = False Then Return False

            sql = "UPDATE ER set ERfbUser = ?  " &
                 "WHERE (ERgewgruppe < '1  ' or ERgewgruppe > '6  ') and ERfbStatus <> '2' and ERprojektnr = " & xProjektnr
            cmd = New OleDbCommand(sql, gCnn)
            cmd.Parameters.AddWithValue("@ERfbUser", If(xUser2, String.Empty))
            If OleCommand(cmd, "ER") = False Then Return False
            Return True

        Catch ex As Exception
            ' After an exception the function shows the error and returns Nothing instead of a
            ' Boolean.
            rC = MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in ER_ERfbUser_Update")
        End Try

    End Function
    ''' <summary>
    ''' Setzen ERfbUser2 Standard bei allen FB P1 freigegebenen ER des MPs bzw. eines Vertrages
    ''' </summary>
    ''' <param name="xProjektnr">entweder MPnr oder VERTnr</param>
    ''' <param name="xUser">Benutzer Standard</param>
    ''' <param name="xUser2">Benutzer Frei</param>
    Public Shared Function ER_ERfbUser2_Update(ByVal xProjektnr As Int64, ByVal xUser As String, ByVal xUser2 As String)

        Dim cmd As New OleDbCommand
        Dim rsda As OleDbDataReader
        Dim sql As String
        Dim lstu As Int64

        Try
            ' Uses the same range split as ER_ERfbUser_Update, but sets ERfbUser2 and only on rows
            ' with ERfbStatus '1'.
            sql = "UPDATE ER set ERfbUser2 = ?  " &
                 "WHERE (ERgewgruppe >= '1  ' and ERgewgruppe <= '6  ') and ERfbStatus = '1' and ERprojektnr = " & xProjektnr
            cmd = New OleDbCommand(sql, gCnn)
            cmd.Parameters.AddWithValue("@ERfbUser2", If(xUser, String.Empty))
            If OleCommand(cmd, "ER") = False Then Return False

            sql = "UPDATE ER set ERfbUser2 = ?  " &
                 "WHERE (ERgewgruppe < '1  ' or ERgewgruppe > '6  ') and ERfbStatus = '1' and ERprojektnr = " & xProjektnr
            cmd = New OleDbCommand(sql, gCnn)
            cmd.Parameters.AddWithValue("@ERfbUser2", If(xUser2, String.Empty))
            ' Returns True only when both updates succeed.
            If OleCommand(cmd, "ER") = False Then Return False
            Return True

        Catch ex As Exception
            rC = MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in ER_ERfbUser2_Update")
        End Try

    End Function

#End Region

End Class
