' Hands out running numbers kept as counters in CODE_POS rows (codenames NUMBERS, ER_BARCODE and
' RENRKREIS) and in PROJEKT.PJletztrenr, and builds invoice document numbers from them.
' GetNewRecordID and GetNextBarcode read the stored CTPnum1, add one in code and write the result
' back. When gDBsql is "S", the read uses the SQL Server UPDLOCK hint inside a transaction on the
' shared connection gCnn, so the row stays locked until Commit. GetARBelegnummer picks a layout by
' nParam and takes its counter from the yearly NUMBERS row, a RENRKREIS range or the project, the
' last two through GetNextZaehler, which increments and reads back in one transaction. The older
' functions show a Retry/Cancel box on error: Retry re-runs the failing statement, and Cancel
' returns 0 or False.
Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinTabControl


Partial Public Class A_BO
    Private mERRid As Long
    Private mERRtext As String
    ''' <summary>
    ''' These Shared instances are one per process and are seen by every caller; GetARBelegnummer
    ''' declares local xPJ variables that hide the shared one.
    ''' </summary>
    Public Shared gUSR As New BENUTZER
    Public Shared gUSO As New BENUTZER_OPT
    Public Shared xPJ As New PROJEKT

    ''' <summary>
    ''' Returns the next number for the NUMBERS row keyed by Code and stores it as the row's new
    ''' CTPnum1. An existing row yields stored value plus one. A missing row is first inserted with
    ''' a start value, and that start value is returned. Returns 0 when the user cancels the error
    ''' box.
    ''' </summary>
    Public Shared Function GetNewRecordID(ByVal Code As String) As Long
        Dim gCMDSYS As OleDbCommand
        Dim aktID As Long
        Dim strQRY As String
        Dim TRX As OleDbTransaction
        Dim RunningShiftNbr As Integer

        On Error GoTo ErrorHandler

        ' With UPDLOCK, a second caller in "S" mode waits on this row until Commit and then reads
        ' the value this call wrote, so two callers never get the same number.
        If GCON.syKonstanten.gDBsql = "S" Then
            strQRY = "SELECT * FROM CODE_POS with (UPDLOCK) where CTPcodename = 'NUMBERS' and CTPindex = ?"
        End If
        If GCON.syKonstanten.gDBsql = "A" Then
            strQRY = "SELECT * FROM CODE_POS where CTPcodename = 'NUMBERS' and CTPindex = ?"
        End If
        gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYS.Parameters.AddWithValue("@CTPindex", If(Code, ""))
        If GCON.syKonstanten.gDBsql = "S" Then
            ' A transaction is only opened in "S" mode; in "A" mode the read, insert and update
            ' run as separate statements.
            TRX = GCON.syKonstanten.gCnn.BeginTransaction
            gCMDSYS.Transaction = TRX
        End If

        Dim dtrSYS As OleDb.OleDbDataReader

        dtrSYS = gCMDSYS.ExecuteReader
        ' If several rows match, the loop keeps the value from the last one read.
        If dtrSYS.HasRows Then
            While dtrSYS.Read = True
                aktID = CLng(GCON.syFunktionen.CheckDBNull(dtrSYS.Item("CTPnum1"), 0) + 1)
            End While
        Else
            ' The reader is closed before the INSERT, because an open DataReader blocks other
            ' commands on the same connection; the later Close is then a no-op.
            dtrSYS.Close()

            aktID = 1
            If Code.StartsWith("R") Then
                ' A code of the form R plus two digits seeds the counter from those digits, e.g.
                ' "R24" gives Substring "24" and a start of 24 * 10000 = 240000. Such a code needs
                ' at least three characters.
                aktID = CDbl(Code.Substring(1, 2)) * 10000
            End If

            '''' insert string in table if not exists
            strQRY = "INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPnum1, CTPaeuser, CTPaeda)" _
            & " VALUES (" & GCON.syKonstanten.gAZ & "NUMBERS" & GCON.syKonstanten.gAZ _
            & ", ?" _
            & ", " & GCON.syKonstanten.gAZ & "S" & GCON.syKonstanten.gAZ _
            & ", " & GCON.syKonstanten.gAZ & aktID & GCON.syKonstanten.gAZ _
            & ", " & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ _
            & ", " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ & ") "
            ' The INSERT stores aktID as the counter, so the UPDATE below finds a row. Only
            ' CTPindex is a parameter; the other values are concatenated between gAZ markers.
            gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
            gCMDSYS.Parameters.AddWithValue("@CTPindex", If(Code, ""))
            If GCON.syKonstanten.gDBsql = "S" Then
                gCMDSYS.Transaction = TRX
            End If
            gCMDSYS.ExecuteNonQuery()
        End If

        dtrSYS.Close()

        ''' increment current ID
        strQRY = "UPDATE CODE_POS set CTPnum1 = " & aktID & ", CTPaeuser = " _
        & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ _
        & ", CTPaeda = " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ _
        & "  WHERE CTPcodename = 'NUMBERS' and CTPindex = ?;"
        ' The UPDATE writes the value computed in code rather than adding one in SQL. For a
        ' freshly inserted row it rewrites the same number.
        gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYS.Parameters.AddWithValue("@CTPindex", If(Code, ""))
        If GCON.syKonstanten.gDBsql = "S" Then
            gCMDSYS.Transaction = TRX
        End If
        gCMDSYS.ExecuteNonQuery()

        If GCON.syKonstanten.gDBsql = "S" Then
            TRX.Commit()
        End If

        Return aktID

ErrorHandler:
        ' Resume re-executes the statement that raised the error. On Cancel, the "S" transaction
        ' is rolled back and 0 marks the failure.
        GCON.syKonstanten.rC = MsgBox("" & Err.Number & " - " & ErrorToString(), MsgBoxStyle.RetryCancel, "Fehler in GetNewRecordID")
        If GCON.syKonstanten.rC = vbRetry Then
            Resume
        End If

        If GCON.syKonstanten.gDBsql = "S" Then
            TRX.Rollback()
        End If

        GetNewRecordID = 0
        Exit Function

    End Function

    ''' <summary>
    ''' Works like GetNewRecordID for the ER_BARCODE row keyed by the location, e.g. a stored 4711
    ''' returns and stores 4712. There is no insert: a missing row leaves aktID at 0, the UPDATE
    ''' matches nothing, and 0 comes back.
    ''' </summary>
    Public Shared Function GetNextBarcode(ByVal nStandort As String) As Long
        Dim gCMDSYS As OleDbCommand
        Dim aktID As Long
        Dim strQRY As String
        Dim TRX As OleDbTransaction

        On Error GoTo ErrorHandler

        If GCON.syKonstanten.gDBsql = "S" Then
            strQRY = "SELECT * FROM CODE_POS with (UPDLOCK) where CTPcodename = 'ER_BARCODE' and CTPindex = ?"
        End If
        If GCON.syKonstanten.gDBsql = "A" Then
            strQRY = "SELECT * FROM CODE_POS where CTPcodename = 'ER_BARCODE' and CTPindex = ?"
        End If
        gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYS.Parameters.AddWithValue("@CTPindex", If(nStandort, ""))
        If GCON.syKonstanten.gDBsql = "S" Then
            TRX = GCON.syKonstanten.gCnn.BeginTransaction
            gCMDSYS.Transaction = TRX
        End If

        Dim dtrSYS As OleDb.OleDbDataReader

        dtrSYS = gCMDSYS.ExecuteReader
        If dtrSYS.HasRows Then
            While dtrSYS.Read = True
                aktID = CLng(GCON.syFunktionen.CheckDBNull(dtrSYS.Item("CTPnum1"), 0) + 1)
            End While
        End If
        dtrSYS.Close()

        ''' increment current ID
        strQRY = "UPDATE CODE_POS set CTPnum1 = " & aktID & ", CTPaeuser = " _
        & GCON.syKonstanten.gAZ & GCON.syKonstanten.gWinUser & GCON.syKonstanten.gAZ _
        & ", CTPaeda = " & GCON.syKonstanten.gAZ & Now & GCON.syKonstanten.gAZ _
        & "  WHERE CTPcodename = 'ER_BARCODE' and CTPindex = ?;"
        gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYS.Parameters.AddWithValue("@CTPindex", If(nStandort, ""))
        If GCON.syKonstanten.gDBsql = "S" Then
            gCMDSYS.Transaction = TRX
        End If
        gCMDSYS.ExecuteNonQuery()

        If GCON.syKonstanten.gDBsql = "S" Then
            TRX.Commit()
        End If

        Return aktID

ErrorHandler:
        GCON.syKonstanten.rC = MsgBox("" & Err.Number & " - " & ErrorToString(), MsgBoxStyle.RetryCancel, "Fehler in GetNextBarcode")
        If GCON.syKonstanten.rC = vbRetry Then
            Resume
        End If

        If GCON.syKonstanten.gDBsql = "S" Then
            TRX.Rollback()
        End If

        GetNextBarcode = 0
        Exit Function

    End Function

    ''' <summary>
    ''' Reads the current ER_BARCODE counter without changing it and without a lock or transaction.
    ''' Returns 0 when no row matches.
    ''' </summary>
    Public Shared Function GetLastBarcode(ByVal nStandort As String) As Long
        Dim gCMDSYS As OleDbCommand
        Dim aktID As Long = 0
        Dim strQRY As String
        Dim gCMDSYSx As OleDbCommand
        Dim dtrSYSx As OleDb.OleDbDataReader

        On Error GoTo ErrorHandler

        strQRY = "SELECT * FROM CODE_POS where CTPcodename = 'ER_BARCODE' and CTPindex = ?"

        gCMDSYSx = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYSx.Parameters.AddWithValue("@CTPindex", If(nStandort, ""))

        dtrSYSx = gCMDSYSx.ExecuteReader
        If dtrSYSx.HasRows Then
            While dtrSYSx.Read = True
                aktID = CLng(GCON.syFunktionen.CheckDBNull(dtrSYSx.Item("CTPnum1"), 0))
            End While
        End If
        dtrSYSx.Close()

        Return aktID

ErrorHandler:
        GCON.syKonstanten.rC = MsgBox("" & Err.Number & " - " & ErrorToString(), MsgBoxStyle.RetryCancel, "Fehler in GetLastBarcode")
        If GCON.syKonstanten.rC = vbRetry Then
            Resume
        End If

        GetLastBarcode = 0

    End Function

    ''' <summary>
    ''' Sets the ER_BARCODE counter of a location directly to nValue, formatted by StrFld, and sends
    ''' it through OleCommand. When OleCommand reports failure, Exit Function returns the Boolean
    ''' default False.
    ''' </summary>
    Public Shared Function PutLastBarcode(ByVal nStandort As String, ByVal nValue As Long) As Boolean
        Dim gCMDSYS As OleDbCommand
        Dim strQRY As String
        Dim TRX As OleDbTransaction

        On Error GoTo ErrorHandler

        strQRY = "UPDATE CODE_POS set CTPnum1 = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(nValue) & GCON.syKonstanten.gAZ _
        & "  WHERE CTPcodename = 'ER_BARCODE' AND CTPINDEX = ?"
        gCMDSYS = New System.Data.OleDb.OleDbCommand(strQRY, GCON.syKonstanten.gCnn)
        gCMDSYS.Parameters.AddWithValue("@CTPindex", If(nStandort, ""))
        If GCON.syFunktionen.OleCommand(gCMDSYS, "CODE_POS") = False Then
            Exit Function
        End If

        Return True

ErrorHandler:
        GCON.syKonstanten.rC = MsgBox("" & Err.Number & " - " & ErrorToString(), MsgBoxStyle.RetryCancel, "Fehler in PutLastBarcode")
        If GCON.syKonstanten.rC = vbRetry Then
            Resume
        End If

        If GCON.syKonstanten.gDBsql = "S" AndAlso TRX IsNot Nothing Then
            TRX.Rollback()
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds an invoice document number whose layout is chosen by nParam. "M", and invoice type
    ''' "GR", give an empty string. Values of nParam that match no branch, or a project that is not
    ''' found, leave xBelegnr as Nothing. nRechnungsnr is ByRef and is passed back to the caller
    ''' when it is drawn here.
    ''' </summary>
    Public Shared Function GetARBelegnummer(ByVal nParam As String, ByVal nPrefix As String, ByVal nProjektnr As Long, ByVal nRechart As String, ByRef nRechnungsnr As Long, ByVal nREkreis As String, ByVal nJahr As String) As String
        Dim xBelegnr As String

        ' A range of "0" is treated as no range.
        If nREkreis = "0" Then
            nREkreis = ""
        End If


        If nParam = "M" Then
            xBelegnr = ""

        ElseIf nRechart = "GR" Then
            xBelegnr = ""

        Else
            If Len(nREkreis) = 0 Then
                ' Without a range, the yearly NUMBERS counter is drawn for every layout, including
                ' "A", "6" and "7", whose numbers do not use it. nJahr must have at least four
                ' characters; "2024" gives code "R24".
                nRechnungsnr = GetNewRecordID("R" & nJahr.Substring(2, 2))
            End If

            ''' project sample number only
            If nParam = "A" And nRechart.StartsWith("ZA") = False Then
                Dim xPJ As New PROJEKT
                xPJ = xPJ.Read_PROJEKT(nProjektnr)
                If Not xPJ Is Nothing Then
                    Dim pjnr As Long = GetARBelegnummerPJzaehlen(xPJ.PJprojektnr)
                    xBelegnr = nPrefix & xPJ.PJprojektnr & "-" & Format(pjnr, "0000")
                End If

            End If

            If nParam = "1" Then
                ''' yearly
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    ' With a range, the prefix comes from the range row's CTPtxt1 instead of
                    ' nPrefix. Right(..., 4) keeps only the last four digits, e.g. counter 12345
                    ' formats as "012345" and becomes "2345".
                    xBelegnr = xCP.CTPtxt1 & nJahr.Substring(2, 2) & Right(Format(xCP.CTPnum1, "000000"), 4)
                Else
                    ' Example: prefix "RE", year "2024" and nRechnungsnr 240005 give "RE" & "24" &
                    ' "0005" = "RE240005".
                    xBelegnr = nPrefix & nJahr.Substring(2, 2) & Right(Format(nRechnungsnr, "000000"), 4)
                End If

            End If

            If nParam = "2" Then
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    xBelegnr = xCP.CTPtxt1 & Right(Format(xCP.CTPnum1, "000000"), 4) & nJahr.Substring(2, 2)
                Else
                    xBelegnr = nPrefix & Right(Format(nRechnungsnr, "000000"), 4) & nJahr.Substring(2, 2)
                End If

            End If

            If nParam = "3" Then
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    xBelegnr = xCP.CTPtxt1 & nJahr.Substring(2, 2) & Right(Format(xCP.CTPnum1, "000000"), 3)
                Else
                    ' Layout "3" keeps only three counter digits, e.g. "RE24005".
                    xBelegnr = nPrefix & nJahr.Substring(2, 2) & Right(Format(nRechnungsnr, "000000"), 3)
                End If

            End If
            If nParam = "4" Then
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    ' Layout "4" uses the full year and a dash, e.g. "RE2024-0005".
                    xBelegnr = xCP.CTPtxt1 & nJahr & "-" & Right(Format(xCP.CTPnum1, "000000"), 4)
                Else
                    xBelegnr = nPrefix & nJahr & "-" & Right(Format(nRechnungsnr, "000000"), 4)
                End If

            End If
            If nParam = "9" Then
                ''' years only
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    ' Layout "9" uses the full year without a separator, e.g. "RE20240005".
                    xBelegnr = xCP.CTPtxt1 & nJahr & Right(Format(xCP.CTPnum1, "000000"), 4)
                Else
                    xBelegnr = nPrefix & nJahr & Right(Format(nRechnungsnr, "000000"), 4)
                End If

            End If

            If nParam = "5" Then
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    ' Layout "5" puts the counter before the year, e.g. "RE0005-2024".
                    xBelegnr = xCP.CTPtxt1 & Right(Format(xCP.CTPnum1, "000000"), 4) & "-" & nJahr
                Else
                    xBelegnr = nPrefix & Right(Format(nRechnungsnr, "000000"), 4) & "-" & nJahr
                End If


            End If

            If nParam = "8" Then
                If Len(nREkreis) > 0 Then
                    Dim xCP As New CODE_POS
                    xCP = GetARBelegnummerRKR(nREkreis, nJahr)
                    ' Layout "8" puts the year before the prefix, e.g. "2024RE0005".
                    xBelegnr = nJahr & xCP.CTPtxt1 & Right(Format(xCP.CTPnum1, "000000"), 4)
                Else
                    xBelegnr = nJahr & nPrefix & Right(Format(nRechnungsnr, "000000"), 4)
                End If

            End If

            ' Layouts "6" and "7" need a project number other than 0. With project 1234 and
            ' counter 7, "6" gives "RE1234-0007" and "7" gives "RE0007-1234".
            If nParam = "6" Or nParam = "7" Then
                ''' project based
                If nProjektnr <> 0 Then
                    Dim xPJ As New PROJEKT
                    xPJ = xPJ.Read_PROJEKT(nProjektnr)
                    If Not xPJ Is Nothing Then
                        Dim pjnr As Long = GetARBelegnummerPJzaehlen(xPJ.PJprojektnr)
                        If nParam = "6" Then
                            xBelegnr = nPrefix & xPJ.PJprojektnr & "-" & Format(pjnr, "0000")
                        End If
                        If nParam = "7" Then
                            xBelegnr = nPrefix & Format(pjnr, "0000") & "-" & xPJ.PJprojektnr
                        End If
                    End If
                End If

            End If
        End If


        Return xBelegnr

    End Function
    ''' <summary>
    ''' Returns the RENRKREIS row of the range, for its CTPtxt1 prefix, with CTPnum1 replaced by the
    ''' freshly drawn counter. The returned object is not saved; the increment has already been done
    ''' in the database.
    ''' </summary>
    Private Shared Function GetARBelegnummerRKR(nREkreis As String, nJahr As String) As CODE_POS
        Dim xCP As New CODE_POS
        Dim xCPx As New CODE_POS
        xCP = xCP.Read_CODE_POS("RENRKREIS", nREkreis)

        ' A one-character range keeps a separate counter per year in the row keyed by range plus
        ' two-digit year, e.g. "B" and "2024" give "B24". Longer keys count on in their own row
        ' across years.
        If Len(nREkreis) = 1 Then
            xCPx = xCPx.Read_CODE_POS("RENRKREIS", nREkreis & nJahr.Substring(2, 2))
            If xCPx Is Nothing Then
                xCPx = New CODE_POS
                xCPx.CTPcodename = "RENRKREIS"
                xCPx.CTPindex = nREkreis & nJahr.Substring(2, 2)
                xCPx.CTPsort = 999
                xCPx.CTPcodeart = "S"
                ' The first invoice of a new year in this range gets counter 1. When another user
                ' has created the row in the meantime, the number is drawn from it instead.
                xCPx.CTPnum1 = 1
                If Not xCPx.Insert_CODE_POS_quiet(xCPx) Then xCPx.CTPnum1 = GetARBelegnummerRKRzaehlen(xCPx.CTPindex)
            Else
                ' For an existing year row, the counter is incremented in the database and the new
                ' value is used.
                xCPx.CTPnum1 = GetARBelegnummerRKRzaehlen(xCPx.CTPindex)
            End If
            xCP.CTPnum1 = xCPx.CTPnum1
        Else
            xCP.CTPnum1 = GetARBelegnummerRKRzaehlen(nREkreis)
        End If


        Return xCP

    End Function

    ' Steps the counter of one RENRKREIS row and returns the new value.
    Private Shared Function GetARBelegnummerRKRzaehlen(ByVal nIndex As String) As Decimal
        ' The index must stay last in the value list, because GetNextZaehler reuses the last value
        ' as the key of the SELECT. User and time are passed as text.
        Return GetNextZaehler("UPDATE CODE_POS set CTPnum1 = CTPnum1 + 1, CTPaeuser = ?, CTPaeda = ? WHERE CTPcodename = 'RENRKREIS' and CTPindex = ?",
                              "SELECT CTPnum1 FROM CODE_POS WHERE CTPcodename = 'RENRKREIS' and CTPindex = ?", "" & GCON.syKonstanten.gWinUser, "" & Now, If(nIndex, ""))
    End Function

    ' Steps the invoice counter of a project and returns the new value.
    Private Shared Function GetARBelegnummerPJzaehlen(ByVal nProjektnr As Long) As Long
        ' Here the project number is both the single UPDATE value and the SELECT key. The Decimal
        ' result is narrowed to Long on return.
        Return GetNextZaehler("UPDATE PROJEKT set PJletztrenr = PJletztrenr + 1 WHERE PJprojektnr = ?", "SELECT PJletztrenr FROM PROJEKT WHERE PJprojektnr = ?", nProjektnr)
    End Function

    ' Steps a stored counter in the database and returns its new value: nUpdate adds one to it,
    ' with nWerte for its ? markers, and nSelect reads it back with the last of them (the key).
    ' The UPDATE holds the row until Commit, so users asking at the same moment each get their
    ' own number.
    Private Shared Function GetNextZaehler(ByVal nUpdate As String, ByVal nSelect As String, ByVal ParamArray nWerte() As Object) As Decimal
        Dim gCMDSYS As OleDbCommand
        ' The transaction is opened in every gDBsql mode and begins before the Try, so a failure
        ' to begin it reaches the caller without a rollback.
        Dim TRX As OleDbTransaction = GCON.syKonstanten.gCnn.BeginTransaction
        Try
            gCMDSYS = New OleDbCommand(nUpdate, GCON.syKonstanten.gCnn, TRX)
            ' OleDb binds ? markers by position and ignores the "@p" names, so the order of nWerte
            ' must match the order of the markers in nUpdate.
            For Each xWert In nWerte
                gCMDSYS.Parameters.AddWithValue("@p", xWert)
            Next
            gCMDSYS.ExecuteNonQuery()
            gCMDSYS = New OleDbCommand(nSelect, GCON.syKonstanten.gCnn, TRX)
            gCMDSYS.Parameters.AddWithValue("@p", nWerte(nWerte.Length - 1))
            ' When no row matches, ExecuteScalar gives Nothing and CDec turns it into 0, which is
            ' then committed and returned.
            GetNextZaehler = CDec(gCMDSYS.ExecuteScalar)
            TRX.Commit()
        Catch
            ' Unlike the older functions, no message box is shown: the work is rolled back and the
            ' original exception goes to the caller.
            TRX.Rollback()
            Throw
        End Try
    End Function


End Class
