' Builds small lookup tables from the shared code table gDTcodepos. Each function selects the rows
' of one CodeName, keeps only the CodeIndex values allowed for the caller's context, and copies
' them into a new table with the columns Code and CodeText; the MWST variant also carries
' CodeNum1. gDTcodepos must be filled before any of these functions is called. The BEREICH
' functions also depend on gBereichListe, and the ABRUFTYP function reads the global flag gTHpgm.
' Every function uses the same error handler, which lets the user retry, skip or abort a failing
' statement.
Imports System.Security.Cryptography

Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports GCON.syKonstanten

Partial Public Class A_BO

#Region "NEUE Funktionen fuer GOS2016"
    ''' <summary>
    ''' Returns the codes of group nCode that fit the model (nModell "1" or "2") and the order type
    ''' (nTyp). Any other nModell skips both loops and yields an empty table that still has both
    ''' columns. Example: nModell "1", nTyp "2" and nZA "X" keep every code except "ZAn", while the
    ''' same call with nZA "ZA" also keeps "ZAn".
    ''' </summary>
    Public Shared Function LadeCodetabelle_ABRUFTYP(nCode As String, nTyp As String, nZA As String, nModell As String) As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))

        ' From here on every runtime error jumps to the Fehler label. The label sits after Return,
        ' so it is only reached through an error.
        On Error GoTo Fehler

        ' nCode is placed inside single quotes of a DataTable filter expression, so it must be a
        ' plain code group name.
        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = '" & nCode & "'")

        ' Neuzugang
        If nModell = "1" Then
            For Each nCodeRow As DataRow In nCodeRows
                ' NewRow only creates a detached row with the result's columns. A row that fails
                ' the test below is never added and is simply dropped.
                Dim nRowNew As DataRow = nResult.NewRow
                ' je nach Auftragsart
                If nTyp = "1" Then
                    If nCodeRow("CodeIndex") = "ZA" Or nCodeRow("CodeIndex") = "MP" Or nCodeRow("CodeIndex") = "ZAb" Or nCodeRow("CodeIndex") = "AZ" Then
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)
                    End If
                Else
                    ' Abruftyp
                    If nZA = "ZA" Then
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)
                    Else
                        If nCodeRow("CodeIndex") <> "ZAn" Then
                            nRowNew("Code") = nCodeRow("CodeIndex")
                            nRowNew("CodeText") = nCodeRow("CodeText")
                            nResult.Rows.Add(nRowNew)
                        End If
                    End If
                End If
            Next
        End If
        ' This test is separate from the model 1 block, but nModell cannot equal both strings, so
        ' at most one loop fills the table.
        If nModell = "2" Then
            For Each nCodeRow As DataRow In nCodeRows
                Dim nRowNew As DataRow = nResult.NewRow
                ' je nach Auftragsart
                If gTHpgm = False Then
                    If nTyp = "1" Then
                        If nCodeRow("CodeIndex") = "ZA" Or nCodeRow("CodeIndex") = "MP" Or nCodeRow("CodeIndex") = "ZAb" Or
                    nCodeRow("CodeIndex") = "AZ" Or nCodeRow("CodeIndex") = "IR" Or nCodeRow("CodeIndex") = "GR" Or
                        nCodeRow("CodeIndex") = "TRV" Or nCodeRow("CodeIndex") = "SRV" Or nCodeRow("CodeIndex") = "ZAs" Then
                            nRowNew("Code") = nCodeRow("CodeIndex")
                            nRowNew("CodeText") = nCodeRow("CodeText")
                            nResult.Rows.Add(nRowNew)
                        End If
                    Else
                        ' Abruftyp
                        If nCodeRow("CodeIndex") <> "ZAn" Then
                            nRowNew("Code") = nCodeRow("CodeIndex")
                            nRowNew("CodeText") = nCodeRow("CodeText")
                            nResult.Rows.Add(nRowNew)
                        End If
                    End If
                Else ' handwerkerportal
                    ' With gTHpgm True only ZA, TRV and SRV are offered, whatever nTyp and nZA
                    ' contain.
                    If nCodeRow("CodeIndex") = "ZA" Or nCodeRow("CodeIndex") = "TRV" Or nCodeRow("CodeIndex") = "SRV" Then
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)
                    End If
                End If
            Next
        End If

        Return nResult
Fehler:
        ' Errors 5 and 13 show no message; execution simply continues at the statement after the
        ' one that failed.
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        ' Other errors show their number and text with Abort, Retry and Ignore. Retry runs the
        ' failing statement again and Ignore continues after it. Abort leaves the function without
        ' reaching Return, so the caller gets Nothing instead of a table.
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If
    End Function

    ''' <summary>
    ''' Returns the ABZUGSART codes for nBereich: "ER" gets the whole group, "WV" drops code "1",
    ''' and the empty string drops "1" and "Z". Any other value matches no Case, so the loop adds
    ''' nothing and the result is empty.
    ''' </summary>
    Public Shared Function LadeCodetabelle_ABZUGSART(nBereich As String) As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = 'ABZUGSART'")

        For Each nCodeRow As DataRow In nCodeRows
            ' The Select Case sits inside the loop, so nBereich is tested again for each code row,
            ' though the branch taken is the same for every row of one call.
            Select Case nBereich
                Case "ER"
                    Dim nRowNew As DataRow = nResult.NewRow
                    nRowNew("Code") = nCodeRow("CodeIndex")
                    nRowNew("CodeText") = nCodeRow("CodeText")
                    nResult.Rows.Add(nRowNew)
                Case "WV"
                    If nCodeRow("CodeIndex") <> "1" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)
                    End If
                Case ""
                    If nCodeRow("CodeIndex") <> "1" And nCodeRow("CodeIndex") <> "Z" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)
                    End If
            End Select
        Next

        Return nResult
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If
    End Function

    ''' <summary>
    ''' Returns the BERECHNUNGSBASIS codes allowed for the context named in nBereich, using a fixed
    ''' set per Case. A value that matches no Case label gives an empty table.
    ''' </summary>
    Public Shared Function LadeCodetabelle_BERECHNUNGSBASIS(nBereich As String) As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = 'BERECHNUNGSBASIS'")

        For Each nCodeRow As DataRow In nCodeRows
            Select Case nBereich
                Case ""
                    If nCodeRow("CodeIndex") = "1" Or nCodeRow("CodeIndex") = "3" Or nCodeRow("CodeIndex") = "7" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If
                Case "Abzug"
                    ' "Abzug" has the widest set: 1, 2, 3, 3a, 7 and X. "3a" is its own code and
                    ' is not matched by the test for "3".
                    If nCodeRow("CodeIndex") = "1" Or nCodeRow("CodeIndex") = "2" Or nCodeRow("CodeIndex") = "3" _
                        Or nCodeRow("CodeIndex") = "3a" Or nCodeRow("CodeIndex") = "7" Or nCodeRow("CodeIndex") = "X" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If
                Case "Rabatt"
                    If nCodeRow("CodeIndex") = "1" Or nCodeRow("CodeIndex") = "3" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If
                Case "Skonto"
                    ' "Skonto" uses a range instead of a list. When CodeIndex holds text, the
                    ' comparison with "3" and "9" runs character by character, so the codes 3 to 9
                    ' pass, "3a" also passes, and "X" or "10" fall outside.
                    If nCodeRow("CodeIndex") >= "3" And nCodeRow("CodeIndex") <= "9" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If
                Case "Haftrücklass"
                    If nCodeRow("CodeIndex") = "1" Or nCodeRow("CodeIndex") = "3" Or nCodeRow("CodeIndex") = "4" _
                        Or nCodeRow("CodeIndex") = "7" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If
                Case "Haftungsbetrag"
                    ' Only code "4" is offered for "Haftungsbetrag"; the same code also belongs to
                    ' the "Haftrücklass" set.
                    If nCodeRow("CodeIndex") = "4" Then
                        Dim nRowNew As DataRow = nResult.NewRow
                        nRowNew("Code") = nCodeRow("CodeIndex")
                        nRowNew("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nRowNew)

                    End If

            End Select

        Next

        Return nResult
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If
    End Function
    ''' <summary>
    ''' Returns areas from group BEREICH. "ALL" lists every area except "0" and "ALL0" lists them
    ''' all. "USR" lists only areas found in gBereichListe, and "USR0" also keeps "0" when that list
    ''' lacks it. The variants ending in "o" select like "ALL0" and "USR" and then append an
    ''' "(ohne)" entry.
    ''' </summary>
    Public Shared Function LadeCodetabelle_BEREICH(nBereich As String) As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = 'BEREICH'")
        Dim nBereichRows() As DataRow
        Dim nBereichRow As DataRow

        For Each nCodeRow As DataRow In nCodeRows
            Select Case nBereich
                Case "ALL"
                    If nCodeRow("CodeIndex") <> "0" Then
                        nBereichRow = nResult.NewRow
                        nBereichRow("Code") = nCodeRow("CodeIndex")
                        nBereichRow("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nBereichRow)
                    End If
                Case "ALL0", "ALL0o"
                    nBereichRow = nResult.NewRow
                    nBereichRow("Code") = nCodeRow("CodeIndex")
                    nBereichRow("CodeText") = nCodeRow("CodeText")
                    nResult.Rows.Add(nBereichRow)
                Case "USR", "USR0", "USRo"
                    ' CodeIndex is inserted without quotes, so the filter reads it as a literal in
                    ' DataTable expression syntax. Any match means the area appears in
                    ' gBereichListe.
                    nBereichRows = gBereichListe.Select("Bereich = " & nCodeRow("CodeIndex"))
                    ' Only "USR0" keeps area "0" without a match. For "USR" and "USRo", area "0"
                    ' needs a match in gBereichListe like every other area.
                    If nBereichRows.Length > 0 Or (nBereich = "USR0" And nCodeRow("CodeIndex") = "0") Then
                        nBereichRow = nResult.NewRow
                        nBereichRow("Code") = nCodeRow("CodeIndex")
                        nBereichRow("CodeText") = nCodeRow("CodeText")
                        nResult.Rows.Add(nBereichRow)
                    End If

            End Select

        Next

        ' The entry is appended after the loop, so "(ohne)" with Code "NUL" comes last. It is
        ' added even when the group has no rows.
        If nBereich = "ALL0o" Or nBereich = "USRo" Then
            nBereichRow = nResult.NewRow
            nBereichRow("Code") = "NUL"
            nBereichRow("CodeText") = "(ohne)"
            nResult.Rows.Add(nBereichRow)
        End If


        Return nResult
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If

    End Function
    ''' <summary>
    ''' Portal variant of the area list. Only "USR" and "USR0" produce rows, using the same
    ''' gBereichListe test, and each area also needs LadeCodeNum1 to return 1 for it. Any other
    ''' value, such as "ALL" or "USRo", gives an empty table, and no "(ohne)" row is added here.
    ''' </summary>
    Public Shared Function LadeCodetabelle_BEREICH_Portal(nBereich As String) As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = 'BEREICH'")
        Dim nBereichRows() As DataRow
        Dim nBereichRow As DataRow

        For Each nCodeRow As DataRow In nCodeRows
            Select Case nBereich
                Case "USR", "USR0"
                    nBereichRows = gBereichListe.Select("Bereich = " & nCodeRow("CodeIndex"))
                    If nBereichRows.Length > 0 Or (nBereich = "USR0" And nCodeRow("CodeIndex") = "0") Then
                        ' "Codeindex" differs in case from the spelling used elsewhere. DataRow
                        ' looks up a column name case-insensitively when there is no exact match,
                        ' so this reads the same column.
                        If LadeCodeNum1("BEREICH", nCodeRow("Codeindex")) = 1 Then
                            nBereichRow = nResult.NewRow
                            nBereichRow("Code") = nCodeRow("CodeIndex")
                            nBereichRow("CodeText") = nCodeRow("CodeText")
                            nResult.Rows.Add(nBereichRow)
                        End If

                    End If

            End Select

        Next

        Return nResult
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If

    End Function
    ''' <summary>
    ''' Returns every code of group MWST without filtering, and copies CodeNum1 into a Decimal
    ''' column.
    ''' </summary>
    Public Shared Function LadeCodetabelle_MWST() As DataTable
        Dim nResult As New DataTable
        nResult.Columns.Add("Code", GetType(String))
        nResult.Columns.Add("CodeText", GetType(String))
        nResult.Columns.Add("CodeNum1", GetType(Decimal))

        On Error GoTo Fehler

        Dim nCodeRows() As DataRow = gDTcodepos.Select("CodeName = 'MWST'")

        For Each nCodeRow As DataRow In nCodeRows
            Dim nRowNew As DataRow = nResult.NewRow
            nRowNew("Code") = nCodeRow("CodeIndex")
            nRowNew("CodeText") = nCodeRow("CodeText")
            ' The value is converted to Decimal when it is assigned, and a DBNull value is stored
            ' as null.
            nRowNew("CodeNum1") = nCodeRow("CodeNum1")
            nResult.Rows.Add(nRowNew)
        Next

        Return nResult
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then
            Resume
        End If
        If rC = vbIgnore Then
            Resume Next
        End If
    End Function

#End Region

End Class
