' Reads descriptive fields of one code entry from the shared in-memory code table gDTcodepos and
' clears contract links in the GFALL table through the shared connection gCnn. Each lookup builds
' a DataTable.Select filter from code name and code index. Several first try a country-specific
' name ("NAME_" & land) for a fixed set of code names when the land differs from PARSY8.x4, and
' fall back to the plain name. Every lookup keeps the value of the last matching row, so
' duplicates resolve to the last match and no match returns the variable's default. Most lookups
' catch errors, show a message box and return an empty string or zero.
Imports System.Net.Mail
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.S_paras
Imports GCON.Z_funk
Imports GCON.globalVBG

Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Public Class A_BO

    ''' <summary>
    ''' Resets the contract number column chosen by xGFlink to 0 and GFlink to '' in every GFALL row
    ''' still linked with that code. Only KV, MV, WV and ER assign a statement. The numbers are
    ''' concatenated straight into the SQL text.
    ''' </summary>
    Private Shared Sub Zugeordnete_GF_entlinken(ByVal xGFlink As String, ByVal xNummer1 As Long, Optional ByVal xNummer2 As Long = 0)

        Dim crecSQL As String
        Select Case xGFlink
            Case "KV" : crecSQL = "UPDATE GFALL set GFkvertragsnr=0, GFlink='' where GFkvertragsnr = " & xNummer1 & " AND GFlink = '" & xGFlink & "'"
            Case "MV" : crecSQL = "UPDATE GFALL set GFmvertragsnr=0, GFlink='' where GFmvertragsnr = " & xNummer1 & " AND GFlink = '" & xGFlink & "'"
            Case "WV" : crecSQL = "UPDATE GFALL set GFwvertragsnr=0, GFlink='' where GFwvertragsnr = " & xNummer1 & " AND GFlink = '" & xGFlink & "'"
            ' ER also matches the position number, e.g. xNummer1=12, xNummer2=3 gives "where
            ' GFwvertragsnr = 12 AND GFerposnr = 3 AND GFlink = 'ER'", and clears both numbers.
            Case "ER" : crecSQL = "UPDATE GFALL set GFwvertragsnr=0, GFerposnr=0, GFlink='' where GFwvertragsnr = " & xNummer1 & " AND " & "GFerposnr = " & xNummer2 & " AND " & "GFlink = '" & xGFlink & "'"
        End Select

        ' Runs on the global connection gCnn, which must already be open. The affected row count
        ' is discarded, so zero matches pass silently.
        Dim cComm = New OleDbCommand(crecSQL, gCnn)
        cComm.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Codebezeichnung laden aus dem Code-Datatable
    ''' </summary>
    Public Shared Function LadeCodebezeichnung(nCodeName As String, nCodeIndex As String, Optional ByVal nLand As String = "A") As String
        ' Returns CodeText of the entry. nLand defaults to "A". Example: "GESCHOSS" with nLand "D"
        ' and PARSY8.x4 not "D" first searches CodeName 'GESCHOSS_D', then 'GESCHOSS' if that
        ' gives no row.
        Dim cCodeName As String

        ''20.07.23
        On Error GoTo Fehler
        Dim aPos() As DataRow

        '### Standard: Kopie von allen Codes in das Betriebsland kopieren, anderes Länder-Code wird immer geholt ####
        If (nCodeName = "ZAHLUNGSTERMIN" Or  ' Zahlungstermin
                   nCodeName = "GESCHOSS" Or
                   nCodeName = "STAATSBÜRGERSCH" Or
                   nCodeName = "GEWGRUPPE" Or         'Gewerkgruppe
                   nCodeName = "GEWSUMME" Or          'Gewerk
                   nCodeName = "FAMILIENSTAND" Or
                   nCodeName = "ARBEITEN") And
                  nLand <> PARSY8.x4 Then
            ' The country variant is tried only for the seven listed names. Every other name, or
            ' the land equal to PARSY8.x4, goes straight to the plain name.
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "_" & nLand & "' and CodeIndex = '" & nCodeIndex & "'")
            If aPos.Length = 0 Then
                aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
            End If
        Else
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
        End If

        ' Each matching row overwrites the result, so the last row wins. With no row, cCodeName
        ' stays Nothing.
        For Each pRow As DataRow In aPos
            cCodeName = pRow!CodeText
        Next
        ' StartsWith also covers names passed as "GEWGRUPPE_…". Since Nothing compares equal to ""
        ' in VB, a missing row also gets the placeholder, e.g. index "07" yields "Gewerkgruppe 07
        ' ?".
        If nCodeName.StartsWith("GEWGRUPPE") Then
            If cCodeName = "" Or cCodeName = " " Then
                cCodeName = "Gewerkgruppe " & nCodeIndex & " ?"
            End If
        End If
        Return cCodeName
' Reached through On Error, for example when a DBNull cell cannot be converted to String. The user
' sees the error number and text, and the caller gets "".
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung")
        Return ""

    End Function

    ''' <summary>
    ''' Codebezeichnung laden aus dem Code-Datatable
    ''' </summary>
    Public Shared Function LadeCodebezeichnung_2(nCodeName As String, nCodeIndex As String, Optional ByVal nLand As String = "A") As String
        ' Same country fallback as LadeCodebezeichnung but returns CodeText2 and has no
        ' placeholder. No match returns Nothing, not "". The error dialog carries the first
        ' function's title.
        Dim cCodeName2 As String

        ''20.07.23
        On Error GoTo Fehler
        Dim aPos() As DataRow

        '### Standard: Kopie von allen Codes in das Betriebsland kopieren, anderes Länder-Code wird immer geholt ####
        If (nCodeName = "ZAHLUNGSTERMIN" Or  ' Zahlungstermin
                   nCodeName = "GESCHOSS" Or
                   nCodeName = "STAATSBÜRGERSCH" Or
                   nCodeName = "GEWGRUPPE" Or         'Gewerkgruppe
                   nCodeName = "GEWSUMME" Or          'Gewerk
                   nCodeName = "FAMILIENSTAND" Or
                   nCodeName = "ARBEITEN") And
                   nLand <> PARSY8.x4 Then
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "_" & nLand & "' and CodeIndex = '" & nCodeIndex & "'")
            If aPos.Length = 0 Then
                aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
            End If
        Else
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
        End If


        For Each pRow As DataRow In aPos
            cCodeName2 = pRow!CodeText2
        Next
        Return cCodeName2
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung")
        Return ""

    End Function
    ''' <summary>
    ''' Codebezeichnung laden aus dem Code-Datatable
    ''' </summary>
    Public Shared Function LadeCodebezeichnung_3(nCodeName As String, nCodeIndex As String, Optional ByVal nLand As String = "A") As String
        ' Identical lookup returning CodeText3. No match returns Nothing.
        Dim cCodeName3 As String

        ''20.07.23
        On Error GoTo Fehler
        Dim aPos() As DataRow

        '### Standard: Kopie von allen Codes in das Betriebsland kopieren, anderes Länder-Code wird immer geholt ####
        If (nCodeName = "ZAHLUNGSTERMIN" Or  ' Zahlungstermin
                   nCodeName = "GESCHOSS" Or
                   nCodeName = "STAATSBÜRGERSCH" Or
                   nCodeName = "GEWGRUPPE" Or         'Gewerkgruppe
                   nCodeName = "GEWSUMME" Or          'Gewerk
                   nCodeName = "FAMILIENSTAND" Or
                   nCodeName = "ARBEITEN") And
                  nLand <> PARSY8.x4 Then
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "_" & nLand & "' and CodeIndex = '" & nCodeIndex & "'")
            If aPos.Length = 0 Then
                aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
            End If
        Else
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
        End If

        For Each pRow As DataRow In aPos
            cCodeName3 = pRow!CodeText3
        Next
        Return cCodeName3
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung")
        Return ""

    End Function
    Public Shared Function LadeCodebezeichnung_4(nCodeName As String, nCodeIndex As String, Optional ByVal nLand As String = "A") As String
        ' Identical lookup returning CodeText4. No match returns Nothing.
        Dim cCodeName4 As String

        ''20.07.23
        On Error GoTo Fehler
        Dim aPos() As DataRow

        '### Standard: Kopie von allen Codes in das Betriebsland kopieren, anderes Länder-Code wird immer geholt ####
        If (nCodeName = "ZAHLUNGSTERMIN" Or  ' Zahlungstermin
                   nCodeName = "GESCHOSS" Or
                   nCodeName = "STAATSBÜRGERSCH" Or
                   nCodeName = "GEWGRUPPE" Or         'Gewerkgruppe
                   nCodeName = "GEWSUMME" Or          'Gewerk
                   nCodeName = "FAMILIENSTAND" Or
                   nCodeName = "ARBEITEN") And
                   nLand <> PARSY8.x4 Then
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "_" & nLand & "' and CodeIndex = '" & nCodeIndex & "'")
            If aPos.Length = 0 Then
                aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
            End If
        Else
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
        End If

        For Each pRow As DataRow In aPos
            cCodeName4 = pRow!CodeText4
        Next
        Return cCodeName4
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung")
        Return ""

    End Function
    ''' <summary>
    ''' Looks up only the plain code name, with no country variant, and returns CodeText5.
    ''' </summary>
    Public Shared Function LadeCodebezeichnung_5(nCodeName As String, nCodeIndex As String) As String
        Dim cCodeName5 As String

        ''20.07.23
        On Error GoTo Fehler

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            cCodeName5 = pRow!CodeText5
        Next
        Return cCodeName5
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung_5")
        Return ""

    End Function
    ''' <summary>
    ''' Plain-name lookup returning CodeText6. The structure matches LadeCodebezeichnung_5.
    ''' </summary>
    Public Shared Function LadeCodebezeichnung_6(nCodeName As String, nCodeIndex As String) As String
        Dim cCodeName6 As String

        ''20.07.23
        On Error GoTo Fehler

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            cCodeName6 = pRow!CodeText6
        Next
        Return cCodeName6
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodebezeichnung_6")
        Return ""

    End Function

    ''' <summary>
    ''' Sortierung laden aus dem Code-Datatable
    ''' </summary>
    Public Shared Function LadeCodeSort(nCodeName As String, nCodeIndex As String, Optional ByVal nLand As String = "A") As Integer
        ' Returns CodeSort. The country variant applies to only four names: ZAHLUNGSTERMIN,
        ' GEWGRUPPE, GEWSUMME and ARBEITEN. Starting at 0 makes a missing entry sort as 0.
        Dim iCodeSort As Integer = 0

        ''20.07.23
        On Error GoTo Fehler

        Dim aPos() As DataRow

        '### Standard: Kopie von allen Codes in das Betriebsland kopieren, anderes Länder-Code wird immer geholt ####
        If (nCodeName = "ZAHLUNGSTERMIN" Or  ' Zahlungstermin
                 nCodeName = "GEWGRUPPE" Or         'Gewerkgruppe
                 nCodeName = "GEWSUMME" Or      'Gewerk
                 nCodeName = "ARBEITEN") And
            PARSY8.x4 <> nLand Then
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "_" & nLand & "' and CodeIndex = '" & nCodeIndex & "'")
            If aPos.Length = 0 Then
                aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
            End If
        Else
            aPos = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")
        End If

        For Each pRow As DataRow In aPos
            ' CodeSort is converted implicitly to Integer. A non-numeric or null cell jumps to the
            ' handler, which also returns 0.
            iCodeSort = pRow!CodeSort
        Next
        Return iCodeSort
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodeSort")
        Return 0

    End Function

    ''' <summary>
    ''' CodeMemo laden aus dem Code-Datatable
    ''' </summary>
    Public Shared Function LadeCodeMemo(nCodeName As String, nCodeIndex As String) As String
        ' Returns the full CodeMemo. There is no error handler here, so exceptions reach the
        ' caller.
        Dim cCodeMemo As String

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            cCodeMemo = pRow!CodeMemo
        Next
        Return cCodeMemo

    End Function

    Public Shared Function LadeCodeMemo1(nCodeName As String, nCodeIndex As String) As String
        Dim cCodeMemo As String

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            Try
                ' Takes the part before the first "|". For "abc|def" that is "abc", and a memo
                ' without "|" comes back whole. If the late-bound Split throws, the raw memo is
                ' assigned instead.
                cCodeMemo = pRow!CodeMemo.split("|")(0)
            Catch
                cCodeMemo = pRow!CodeMemo
            End Try
        Next
        Return cCodeMemo

    End Function
    Public Shared Function LadeCodeMemo2(nCodeName As String, nCodeIndex As String) As String
        Dim cCodeMemo As String

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            Try
                ' Takes the part after the first "|", e.g. "def" from "abc|def". A memo without
                ' "|" makes index 1 out of range, and the Catch turns that into "".
                cCodeMemo = pRow!CodeMemo.split("|")(1)
            Catch
                cCodeMemo = ""
            End Try
        Next
        Return cCodeMemo

    End Function

    Public Shared Function LadeCodeNum1(nCodeName As String, nCodeIndex As String) As Decimal
        Dim dCodeNum1 As Decimal

        ''20.07.23
        On Error GoTo Fehler

        Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCodeName & "' and CodeIndex = '" & nCodeIndex & "'")

        For Each pRow As DataRow In aPos
            ' CodeNum1 is converted to Decimal. No matching row returns 0, and a conversion
            ' failure also returns 0 after the message box.
            dCodeNum1 = pRow!CodeNum1
        Next
        Return dCodeNum1
Fehler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in LadeCodeNum1")
        Return 0

    End Function

    ''' <summary>
    ''' Copies every row of code name nCode into a new eight-column table, leaving out rows that the
    ''' current user may not see. The columns are copied by name from the source rows, so the source
    ''' must have all eight columns.
    ''' </summary>
    Public Shared Function LadeDrucklisten(nCode As String) As DataTable
        Dim xDT2 As New DataTable

        '   ###############      Spalten befüllen      ##################
        xDT2.Columns.Add("CodeIndex", GetType(String))
        xDT2.Columns.Add("CodeText", GetType(String))
        xDT2.Columns.Add("Codetext2", GetType(String))
        xDT2.Columns.Add("Codetext3", GetType(String))
        xDT2.Columns.Add("Codetext4", GetType(String))
        xDT2.Columns.Add("Codememo", GetType(String))
        xDT2.Columns.Add("CodeNum1", GetType(Decimal))
        xDT2.Columns.Add("CodeNum2", GetType(Decimal))

        Try
            ' Filters by name only, so all indexes of the code are included, in the order Select
            ' returns them.
            Dim aPos() As DataRow = gDTcodepos.Select("CodeName = '" & nCode & "'")
            For Each aRow As DataRow In aPos
                Dim xRow As DataRow
                Try
                    ' Visibility is read from the 13th character (index 12) of CodeText3. Rows
                    ' with shorter text are always copied.
                    If Len(aRow!CodeText3) >= 13 Then
                        ' "V" rows are kept only when gUSR.USRberreport compares greater than "0"
                        ' as a string. The empty branch lets such rows fall through to the copy.
                        If aRow!CodeText3.substring(12, 1) = "V" And gUSR.USRberreport > "0" Then
                        ElseIf aRow!CodeText3.substring(12, 1) = "V" Then
                            Continue For
                        ElseIf aRow!CodeText3.substring(12, 1) <> "" And gUSRvertraulich < aRow!CodeText3.substring(12, 1) Then
                            Continue For
                        End If
                    End If
                Catch exFilter As Exception
                End Try
                xRow = xDT2.NewRow
                xRow("CodeIndex") = aRow!CodeIndex
                xRow("CodeText") = aRow!CodeText
                xRow("Codetext2") = aRow!CodeText2
                xRow("Codetext3") = aRow!CodeText3
                xRow("Codetext4") = aRow!CodeText4
                xRow("Codememo") = aRow!Codememo
                xRow("CodeNum1") = aRow!CodeNum1
                xRow("CodeNum2") = aRow!CodeNum2
                xDT2.Rows.Add(xRow)
            Next

            ' This return is reached only on success. After an error the message box shows and the
            ' function ends without a Return, giving Nothing to the caller.
            Return xDT2

        Catch ex As Exception
            MsgBox(ex.ToString, vbOKCancel, "Fehler in LadeDrucklisten")

        End Try
    End Function

End Class
