' Writes selected groups of columns of one ER row back to the database, each method addressing the
' row by its ERwvnr and ERposnr pair. Each method builds an UPDATE statement that mixes values
' concatenated between gAZ with positional ? parameters. Update_ER_GF and Update_ER_FB also keep
' the matching FIBU record of kind "E" (same invoice and position numbers) in step when option
' PARFB1.x4 is "J", updating it if Read_FIBU finds it and inserting it otherwise. Update_ER_EB and
' Update_ER_bezahlt read the stored row before writing, so they can detect a first payment and
' call Summieren_ER_bezahlt. Errors are shown in a message box and reported to the caller as
' False.
Imports System.Data.OleDb
Imports GCON
Imports GCON.general
Imports Vintasoft.Imaging.Pdf.Tree

Partial Public Class ER

    ''' <summary>
    ''' Derives ERfbStatus and possibly ERbuchkz from program options and the project type, writes
    ''' the reference and status columns, then syncs FIBU. The status must be settled before the
    ''' UPDATE because it is both written and used to set FIBgebucht.
    ''' </summary>
    Function Update_ER_GF(mER As ER) As Boolean

        Dim aER As New ER

        ' Any runtime error from here on jumps to Err_EXIT. An error in the FIBU step therefore
        ' yields False even though the ER row has already been written.
        On Error GoTo Err_EXIT
        ' Any deletion mark other than "*" becomes a single space. ERloek is not part of this
        ' UPDATE, so the change only affects the object passed in.
        If mER.ERloek <> "*" Then mER.ERloek = " "

        ' "N" gives status "2" directly. "J" gives "1", raised to "2" once ERfbDatum is after
        ' 1900. "2" or "1" start at "0", rise to "1" with ERfbDatum2 and to "2" with ERfbDatum.
        ' Example: option "1", ERfbDatum2 set, ERfbDatum not after 1900 gives "1". Any other
        ' option value leaves ERfbStatus as passed in.
        Select Case programmoptionen.PARKM6.x4
            Case "N"
                mER.ERfbStatus = "2"
            Case "J"
                mER.ERfbStatus = "1"
                If mER.ERfbDatum > #1/1/1900# Then mER.ERfbStatus = "2"
            Case "2", "1"
                mER.ERfbStatus = "0"
                If mER.ERfbDatum2 > #1/1/1900# Then mER.ERfbStatus = "1"
                ' The ERfbDatum test comes last, so with both dates set the status ends at "2".
                If mER.ERfbDatum > #1/1/1900# Then mER.ERfbStatus = "2"
        End Select

        'zusätzliche Bestimmung aus der Codetabelle PROJEKTART
        Dim pruefen As String = LadeCodebezeichnung_2("PROJEKTART", PROJEKT.GetF_PJprojektart(mER.ERprojektnr), "A")
        If Len(pruefen) = 2 Then
            ' The first character is kept in p_ERpruf and applied with the same rules as above.
            ' Any other first character, including "1", leaves the status from the option step.
            p_ERpruf = pruefen.Substring(0, 1)
            Select Case p_ERpruf
                Case "N"
                    mER.ERfbStatus = "2"
                Case "J"
                    mER.ERfbStatus = "1"
                    If mER.ERfbDatum > #1/1/1900# Then mER.ERfbStatus = "2"
                Case "2"
                    mER.ERfbStatus = "0"
                    If mER.ERfbDatum2 > #1/1/1900# Then mER.ERfbStatus = "1"
                    If mER.ERfbDatum > #1/1/1900# Then mER.ERfbStatus = "2"
            End Select
            ' A second character "N" forces ERbuchkz to "9". For example, "JN" gives status "1" or
            ' "2" and booking mark "9"; with "9", neither FIBU block below runs.
            If pruefen.Substring(1, 1) = "N" Then mER.ERbuchkz = "9"
        End If

        Dim sql As String

        ' Values wrapped in gAZ are concatenated into the text, while the ? columns are bound
        ' below. The key pair ERwvnr/ERposnr is inserted unquoted.
        sql = "UPDATE ER set " _
            & "ERprojektlfd = " & gAZ & mER.ERprojektlfd & gAZ & ", " _
            & "ERfreidat = " & gAZ & mER.ERfreidat & gAZ & ", " _
            & "ERfreivon = ?, " _
            & "ERdgnrchk = ?, " _
            & "ERebStatus = ?, " _
            & "ERgfnummer = " & gAZ & mER.ERgfnummer & gAZ & ", " _
            & "ERgfnrpos = " & gAZ & mER.ERgfnrpos & gAZ & ", " _
            & "ERstoreid = " & gAZ & mER.ERstoreid & gAZ & ", " _
            & "ERgfnummer2 = " & gAZ & mER.ERgfnummer2 & gAZ & ", " _
            & "ERgfnrpos2 = " & gAZ & mER.ERgfnrpos2 & gAZ & ", " _
            & "ERbuchkz = ?, " _
            & "ERfbStatus = ?, " _
            & "ERstoreid2 = " & gAZ & mER.ERstoreid2 & gAZ & " " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must stay
        ' in the order of the ? marks. If(x, "") replaces Nothing before binding.
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        cmd.Parameters.AddWithValue("@ERfreivon", If(mER.ERfreivon, ""))
        cmd.Parameters.AddWithValue("@ERdgnrchk", If(mER.ERdgnrchk, ""))
        cmd.Parameters.AddWithValue("@ERebStatus", If(mER.ERebStatus, ""))
        cmd.Parameters.AddWithValue("@ERbuchkz", If(mER.ERbuchkz, ""))
        cmd.Parameters.AddWithValue("@ERfbStatus", If(mER.ERfbStatus, ""))
        ' When OleCommand reports failure, the method returns before any FIBU record is read or
        ' written.
        If OleCommand(cmd, "ER") = False Then Return False
        ' For booking marks below "2" (string comparison), the FIBU record for this invoice and
        ' position is fetched and updated, or created when Read_FIBU returns Nothing.
        If programmoptionen.PARFB1.x4 = "J" And mER.ERbuchkz < "2" Then
            Dim neuREC As New FIBU
            With neuREC
                .FIBkzEA = "E"
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
            End With
            neuREC = neuREC.Read_FIBU(neuREC)
            If Not neuREC Is Nothing Then
                neuREC.FIBprojektnr = mER.ERprojektnr

                If mER.ERfbStatus = "2" Then
                    neuREC.FIBgebucht = "1"
                End If

                ' Checked after the status rule so it wins: status "2" with ERgfnummer 0 gives
                ' FIBgebucht "0".
                If mER.ERgfnummer = 0 Then neuREC.FIBgebucht = "0"
                neuREC.Update_FIBU(neuREC)

            Else
                neuREC = New FIBU
                With neuREC
                    ' A new record gets its key from GetNewRecordID("FIB") and takes ERzahlbetrag
                    ' as FIBsaldo. FIBvertragsnr, FIBarechnungsnr and FIBadnr2 are set to 0.
                    .FIBid = GetNewRecordID("FIB")
                    .FIBkzEA = "E"
                    .FIBprojektnr = mER.ERprojektnr
                    .FIBvertragsnr = 0
                    .FIBarechnungsnr = 0
                    .FIBrechnungsnr = mER.ERwvnr
                    .FIBposnr = mER.ERposnr
                    .FIBadnr = mER.ERadnr
                    .FIBadnr2 = 0
                    If mER.ERfbStatus = "2" Then
                        .FIBgebucht = "1"
                    End If
                    If mER.ERgfnummer = 0 Then .FIBgebucht = "0"
                    .FIBsaldo = mER.ERzahlbetrag
                    neuREC.Insert_FIBU(neuREC)
                End With
            End If
        End If

        ' Mark "2" runs the same read-then-update-or-insert logic as the block above. The two
        ' conditions exclude each other, so at most one block runs per call.
        If programmoptionen.PARFB1.x4 = "J" And mER.ERbuchkz = "2" Then
            Dim neuREC As New FIBU
            With neuREC
                .FIBkzEA = "E"
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
            End With
            neuREC = neuREC.Read_FIBU(neuREC)
            If Not neuREC Is Nothing Then
                neuREC.FIBprojektnr = mER.ERprojektnr
                If mER.ERfbStatus = "2" Then
                    neuREC.FIBgebucht = "1"
                End If
                If mER.ERgfnummer = 0 Then neuREC.FIBgebucht = "0"
                neuREC.Update_FIBU(neuREC)

            Else
                neuREC = New FIBU
                With neuREC
                    .FIBid = GetNewRecordID("FIB")
                    .FIBkzEA = "E"
                    .FIBprojektnr = mER.ERprojektnr
                    .FIBvertragsnr = 0
                    .FIBarechnungsnr = 0
                    .FIBrechnungsnr = mER.ERwvnr
                    .FIBposnr = mER.ERposnr
                    .FIBadnr = mER.ERadnr
                    .FIBadnr2 = 0
                    If mER.ERfbStatus = "2" Then
                        .FIBgebucht = "1"
                    End If
                    If mER.ERgfnummer = 0 Then .FIBgebucht = "0"
                    .FIBsaldo = mER.ERzahlbetrag
                    neuREC.Insert_FIBU(neuREC)
                End With
            End If
        End If

        Return True
        Exit Function
Err_EXIT:
        ' Reached only through On Error. The caller gets False, and the message box is the only
        ' report of the error number and description.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_GF")

        Return False
    End Function

    ''' <summary>
    ''' Writes ERerechnungsnr and the second reference set (ERgfnummer2, ERgfnrpos2, ERstoreid2),
    ''' stamping ERaeda with the current time and ERaeuser with gWinUser. No status derivation or
    ''' FIBU step happens here.
    ''' </summary>
    Function Update_ER_GF2(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERerechnungsnr = ?, " _
            & "ERgfnummer2 = " & gAZ & mER.ERgfnummer2 & gAZ & ", " _
            & "ERgfnrpos2 = " & gAZ & mER.ERgfnrpos2 & gAZ & ", " _
            & "ERstoreid2 = " & gAZ & mER.ERstoreid2 & gAZ & ", " _
            & "ERaeda = " & gAZ & Now() & gAZ & ", " _
            & "ERaeuser = ? " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        ' Two positional parameters, bound in order: ERerechnungsnr first, then the user name.
        cmd.Parameters.AddWithValue("@ERerechnungsnr", If(mER.ERerechnungsnr, ""))
        cmd.Parameters.AddWithValue("@ERaeuser", If(gWinUser, ""))
        If OleCommand(cmd, "ER") = False Then Return False

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_GF")

        Return False
    End Function

    ''' <summary>
    ''' Clears the first reference set to 0 and writes both review dates. Unlike the other methods,
    ''' it runs ExecuteNonQuery directly and reports exception text instead of Err values.
    ''' </summary>
    Function Update_ER_GF_only(mER As ER) As Boolean

        Dim aER As New ER

        Dim sql As String

        ' The outer Try covers building the statement and command; the inner one covers executing
        ' it.
        Try
            sql = "UPDATE ER set  " _
              & "ERgfnummer = 0, " _
              & "ERgfnrpos = 0, " _
              & "ERstoreid = 0,  " _
              & "ERfbDatum = " & gAZ & mER.ERfbDatum & gAZ & ",  " _
              & "ERfbDatum2 = " & gAZ & mER.ERfbDatum2 & gAZ & "  " _
              & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
            Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
            ' A failing statement is reported and the method returns False.
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Update ER_GF_only")
                Return False
            End Try


            Return True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Update ER_GF_only")
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Writes ERnetto5, ERust5 and ERbrutto5 together, each passed through StrFld before being
    ''' enclosed in gAZ.
    ''' </summary>
    Function Update_ER_brutto5(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERnetto5 = " & gAZ & StrFld(mER.ERnetto5) & gAZ & ", " _
            & "ERust5 = " & gAZ & StrFld(mER.ERust5) & gAZ & ", " _
            & "ERbrutto5 = " & gAZ & StrFld(mER.ERbrutto5) & gAZ & "  " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        If OleCommand(cmd, "ER") = False Then Return False

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_brutto")

        Return False
    End Function


    ''' <summary>
    ''' Same pattern as Update_ER_brutto5 for ERnetto7, ERust7 and ERbrutto7.
    ''' </summary>
    Function Update_ER_brutto7(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERnetto7 = " & gAZ & StrFld(mER.ERnetto7) & gAZ & ", " _
            & "ERust7 = " & gAZ & StrFld(mER.ERust7) & gAZ & ", " _
            & "ERbrutto7 = " & gAZ & StrFld(mER.ERbrutto7) & gAZ & "  " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        If OleCommand(cmd, "ER") = False Then Return False

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_brutto")

        Return False
    End Function

    ''' <summary>
    ''' Stores Erbezahlt, ERebstatus and ERebdatum. The row is read first because the old Erbezahlt
    ''' is compared after the UPDATE to recognise a first payment.
    ''' </summary>
    Function Update_ER_EB(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT
        ' Must run before the UPDATE; afterwards the stored value would already be the new one.
        aER = aER.Read_ER(mER.ERwvnr, mER.ERposnr)

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERbezahlt = " & gAZ & mER.Erbezahlt & gAZ & ", " _
            & "ERebstatus = ?, " _
            & "ERebdatum = " & gAZ & mER.ERebDatum & gAZ & " " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        cmd.Parameters.AddWithValue("@ERebstatus", If(mER.ERebStatus, ""))
        If OleCommand(cmd, "ER") = False Then Return False
        ' Summing runs only on the change from 0 to non-zero and only when PARKM1.x6 is "2". Old 0
        ' and new 150 runs it; old 100 and new 150 does not. Here the new record mER is passed.
        If aER.Erbezahlt = 0 And mER.Erbezahlt <> 0 Then
            If programmoptionen.PARKM1.x6 = "2" Then Call Summieren_ER_bezahlt(mER)
        End If

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_EB")

        Return False
    End Function
    ''' <summary>
    ''' Writes only ERebdatum, with no read-back or follow-up step.
    ''' </summary>
    Function Update_ER_EBdatum(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERebdatum = " & gAZ & mER.ERebDatum & gAZ & " " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        If OleCommand(cmd, "ER") = False Then Return False

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_EBdatum")

        Return False
    End Function


    ''' <summary>
    ''' Writes review, booking and payment fields with both review users and dates, taking
    ''' ERfbStatus as passed in rather than deriving it. It then syncs FIBU; KZmanIgnore matters
    ''' only in the mark "9" branch.
    ''' </summary>
    Function Update_ER_FB(mER As ER, Optional KZmanIgnore As Boolean = False) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERebStatus = ?, " _
            & "ERgeprueftam = " & gAZ & mER.ERgeprueftam & gAZ & ", " _
            & "ERbuchkz = ?, " _
            & "ERfbStatus = ?, " _
            & "ERzavis = ?, " _
            & "ERbezahlt = " & gAZ & mER.Erbezahlt & gAZ & ", " _
            & "ERfbUser = ?, " _
            & "ERfbDatum = " & gAZ & mER.ERfbDatum & gAZ & ", " _
            & "ERfbUser2 = ?, " _
            & "ERfbDatum2 = " & gAZ & mER.ERfbDatum2 & gAZ & " " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        ' Six positional parameters whose order must match the ? marks: ERebStatus, ERbuchkz,
        ' ERfbStatus, ERzavis, ERfbUser, ERfbUser2.
        cmd.Parameters.AddWithValue("@ERebStatus", If(mER.ERebStatus, ""))
        cmd.Parameters.AddWithValue("@ERbuchkz", If(mER.ERbuchkz, ""))
        cmd.Parameters.AddWithValue("@ERfbStatus", If(mER.ERfbStatus, ""))
        cmd.Parameters.AddWithValue("@ERzavis", If(mER.ERzavis, ""))
        cmd.Parameters.AddWithValue("@ERfbUser", If(mER.ERfbUser, ""))
        cmd.Parameters.AddWithValue("@ERfbUser2", If(mER.ERfbUser2, ""))
        If OleCommand(cmd, "ER") = False Then Return False

        ' Same FIBU read-then-update-or-insert as in Update_ER_GF for marks below "2". Mark "2"
        ' gets no FIBU step in this method.
        If programmoptionen.PARFB1.x4 = "J" And mER.ERbuchkz < "2" Then
            Dim neuREC As New FIBU
            With neuREC
                .FIBkzEA = "E"
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
            End With
            neuREC = neuREC.Read_FIBU(neuREC)
            If Not neuREC Is Nothing Then
                neuREC.FIBprojektnr = mER.ERprojektnr
                If mER.ERfbStatus = "2" Then
                    neuREC.FIBgebucht = "1"
                End If
                If mER.ERgfnummer = 0 Then neuREC.FIBgebucht = "0"
                neuREC.Update_FIBU(neuREC)

            Else
                neuREC = New FIBU
                With neuREC
                    .FIBid = GetNewRecordID("FIB")
                    .FIBkzEA = "E"
                    .FIBprojektnr = mER.ERprojektnr
                    .FIBvertragsnr = 0
                    .FIBarechnungsnr = 0
                    .FIBrechnungsnr = mER.ERwvnr
                    .FIBposnr = mER.ERposnr
                    .FIBadnr = mER.ERadnr
                    .FIBadnr2 = 0
                    If mER.ERfbStatus = "2" Then
                        .FIBgebucht = "1"
                    End If
                    If mER.ERgfnummer = 0 Then .FIBgebucht = "0"
                    .FIBsaldo = mER.ERzahlbetrag
                    neuREC.Insert_FIBU(neuREC)
                End With
            End If
        End If

        ' Mark "9" only updates an existing FIBU record, setting FIBgebucht to "9" and stamping
        ' gWinUser and the current time. When no record exists, nothing is inserted.
        If programmoptionen.PARFB1.x4 = "J" And mER.ERbuchkz = "9" Then
            Dim neuREC As New FIBU
            With neuREC
                .FIBkzEA = "E"
                .FIBrechnungsnr = mER.ERwvnr
                .FIBposnr = mER.ERposnr
            End With
            neuREC = neuREC.Read_FIBU(neuREC)
            If Not neuREC Is Nothing Then
                neuREC.FIBprojektnr = mER.ERprojektnr
                neuREC.FIBgebucht = "9"
                neuREC.FIBuser = gWinUser
                neuREC.FIBdatum = Now()
                ' FIBkzman is only set here, never cleared; with KZmanIgnore False the value read
                ' from FIBU stays.
                If KZmanIgnore = True Then neuREC.FIBkzman = "J"
                neuREC.Update_FIBU(neuREC)
            End If
        End If

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_EB")

        Return False
    End Function
    ''' <summary>
    ''' Writes ERprfrist, ERfaellig and ERfaellig2 together for the row.
    ''' </summary>
    Function Update_ER_faellig2(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERprfrist = " & gAZ & mER.ERprfrist & gAZ & ", " _
            & "ERfaellig = " & gAZ & mER.ERfaellig & gAZ & ", " _
            & "ERfaellig2 = " & gAZ & mER.ERfaellig2 & gAZ & "  " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        If OleCommand(cmd, "ER") = False Then Return False

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_brutto")

        Return False
    End Function

    ''' <summary>
    ''' Writes only Erbezahlt. Like Update_ER_EB, it reads the row first to detect the move from 0
    ''' to a non-zero amount.
    ''' </summary>
    Function Update_ER_bezahlt(mER As ER) As Boolean

        Dim aER As New ER

        On Error GoTo Err_EXIT
        aER = aER.Read_ER(mER.ERwvnr, mER.ERposnr)

        Dim sql As String

        sql = "UPDATE ER set " _
            & "ERbezahlt = " & gAZ & mER.Erbezahlt & gAZ & "  " _
            & "WHERE ERwvnr = " & mER.ERwvnr & " AND ERposnr = " & mER.ERposnr
        Dim cmd As OleDbCommand = New OleDbCommand(sql, gCnn)
        If OleCommand(cmd, "ER") = False Then Return False
        If aER.Erbezahlt = 0 And mER.Erbezahlt <> 0 Then
            ' Passes aER, the record read before the UPDATE, whose Erbezahlt still holds the old
            ' value.
            If programmoptionen.PARKM1.x6 = "2" Then Call Summieren_ER_bezahlt(aER)
        End If

        Return True

        Exit Function
Err_EXIT:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_bezahlt")

        Return False
    End Function


End Class
