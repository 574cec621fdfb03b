' Keeps an in-memory copy of the CODE_POS code table in the shared DataTable
' syKonstanten.gDTcodepos and hands out filtered copies of it. InitCodetabelle fills the cache
' from the connection syKonstanten.gCnn and must run before LadeCodetabelle or LadeCodetabelle2
' read from it. RefreshCodetabelle later replaces the rows of a single code name. The two loaders
' never query the database; they copy matching cache rows into a new table with fixed columns. All
' four methods share one error pattern: errors 5 and 13 are skipped silently, and any other error
' asks the user to choose Abort, Retry or Ignore.
Imports GCON

Partial Public Class A_BO

    ''' <summary>
    ''' Returns the cached rows of one code name as a new table, mapping CodeIndex to Code. Changing
    ''' the result does not touch the cache. An unknown code name gives an empty table.
    ''' </summary>
    Public Shared Function LadeCodetabelle(ByVal nCode As String, Optional ByVal nLand As String = "A") As DataTable
        ' --------------------------------------------------------
        ' Parameter:
        '  nCode    - Name des Codes (z. B. Zahlung)
        '  nLand    - Land für länderabhängige Codes
        ' --------------------------------------------------------

        Dim lDT As DataTable = New DataTable()
        ' The column names match the cache's own names, so rows can be copied field by field under
        ' the same names; only CodeIndex is renamed to Code.
        lDT.Columns.Add("Code", GetType(String))
        lDT.Columns.Add("CodeText", GetType(String))
        lDT.Columns.Add("CodeSort", GetType(Long))
        lDT.Columns.Add("CodeText2", GetType(String))

        lDT.Columns.Add("CodeText3", GetType(String))
        lDT.Columns.Add("CodeText4", GetType(String))
        lDT.Columns.Add("CodeText5", GetType(String))
        lDT.Columns.Add("CodeText6", GetType(String))

        On Error GoTo ERR_LadeCodetabelle

        Dim TmpRow As DataRow
        Dim DRCodes() As DataRow

        ' ARBEITEN rows are kept per country as ARBEITEN_<Land>. Only the value
        ' Programmoptionen.PARSY8.x4 reads the plain ARBEITEN entry, and neither case falls back
        ' to the other.
        If nCode = "ARBEITEN" Then
            If nLand <> Programmoptionen.PARSY8.x4 Then       ' länderabhängiges Arbeitenverzeichnis
                ' The result is sorted by text here, whereas the other branches use the cache's
                ' row order.
                DRCodes = syKonstanten.gDTcodepos.Select("CodeName = 'ARBEITEN_" & nLand & "'", "Codetext")
            Else
                DRCodes = syKonstanten.gDTcodepos.Select("CodeName = 'ARBEITEN'", "Codetext")
            End If
        Else
            ' Example: nCode GEWGRUPPE with nLand D first looks for GEWGRUPPE_D. If the cache
            ' holds no such rows, it uses the general GEWGRUPPE list instead.
            If (nCode = "ZAHLUNGSTERMIN" Or nCode = "GEWGRUPPE" Or nCode = "GEWSUMME") And nLand <> Programmoptionen.PARSY8.x4 Then ' länderabhängige Codes
                DRCodes = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "_" & nLand & "'")
                If DRCodes.Length = 0 Then
                    DRCodes = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")
                End If

            Else
                DRCodes = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")
            End If
        End If

        ' Every selected row becomes one output row unless the RENRKREIS filter below drops it.
        For Each TmpRow In DRCodes
            ' normale 0/1 Zuordnung Codes bei RENRKREIS übergehen
            If nCode = "RENRKREIS" And Len(TmpRow.Item("CodeIndex")) > 1 Then
                ' The second character is compared as a string, so indexes such as A1 through A8
                ' are skipped. A0, A9, AB and one-character indexes are kept.
                If TmpRow.Item("CodeIndex").ToString.Substring(1, 1) > "0" And TmpRow.Item("CodeIndex").ToString.Substring(1, 1) < "9" Then
                    Continue For
                End If
            End If

            Dim lDRow As DataRow = lDT.NewRow
            lDRow.Item("Code") = TmpRow.Item("CodeIndex")
            lDRow.Item("CodeSort") = TmpRow.Item("CodeSort")
            ' Example: index 3 with text Rohbau is shown as "3. Rohbau". StartsWith also matches
            ' code names passed in with a suffix.
            If nCode.StartsWith("GEWGRUPPE") Then    'Index voranstellen bei Gewerkegruppen
                lDRow.Item("CodeText") = TmpRow.Item("CodeIndex") & ". " & TmpRow.Item("CodeText")
            ElseIf nCode = "MANDANT" Then
                ' The display text joins CodeText and CodeText2 with two spaces between them.
                lDRow.Item("CodeText") = TmpRow.Item("CodeText") & "  " & TmpRow.Item("CodeText2")
            Else
                lDRow.Item("CodeText") = TmpRow.Item("CodeText")
            End If
            lDRow.Item("CodeText2") = TmpRow.Item("CodeText2")
            lDRow.Item("CodeText3") = TmpRow.Item("CodeText3")
            lDRow.Item("CodeText4") = TmpRow.Item("CodeText4")
            lDRow.Item("CodeText5") = TmpRow.Item("CodeText5")
            lDRow.Item("CodeText6") = TmpRow.Item("CodeText6")
            lDT.Rows.Add(lDRow)
        Next

        Return lDT

ERR_LadeCodetabelle:
        ' Resume Next goes on at the statement after the failing one. A value that cannot be
        ' converted therefore leaves only that cell empty, and the loop carries on.
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in LadeCodetabelle")
        ' Retry runs the failing statement again, and Ignore skips it.
        ' Abort falls through, so the function returns Nothing.
        If rC = MsgBoxResult.Retry Then
            Resume
        End If
        If rC = MsgBoxResult.Ignore Then Resume Next

    End Function

    ''' <summary>
    ''' Same copy as LadeCodetabelle but without the CodeSort column, country lookup, text
    ''' formatting or RENRKREIS filter. Rows keep the order that Select returns.
    ''' </summary>
    Public Shared Function LadeCodetabelle2(ByVal nCode As String) As DataTable
        ' --------------------------------------------------------
        ' Beschreibung:
        ' programmspezifische Codetabelle laden
        ' --------------------------------------------------------

        Dim lDT As DataTable = New DataTable()
        lDT.Columns.Add("Code", GetType(String))
        lDT.Columns.Add("CodeText", GetType(String))

        lDT.Columns.Add("CodeText2", GetType(String))
        lDT.Columns.Add("CodeText3", GetType(String))
        lDT.Columns.Add("CodeText4", GetType(String))
        lDT.Columns.Add("CodeText5", GetType(String))
        lDT.Columns.Add("CodeText6", GetType(String))

        On Error GoTo ERR_LadeCodetabelle

        Dim TmpRow As DataRow
        Dim DRCodes() As DataRow

        ' No sort expression is given, and an unknown name yields an empty table.
        DRCodes = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")
        For Each TmpRow In DRCodes

            Dim lDRow As DataRow = lDT.NewRow
            lDRow.Item("Code") = TmpRow.Item("CodeIndex")
            lDRow.Item("CodeText") = TmpRow.Item("CodeText")

            lDRow.Item("CodeText2") = TmpRow.Item("CodeText2")
            lDRow.Item("CodeText3") = TmpRow.Item("CodeText3")
            lDRow.Item("CodeText4") = TmpRow.Item("CodeText4")
            lDRow.Item("CodeText5") = TmpRow.Item("CodeText5")
            lDRow.Item("CodeText6") = TmpRow.Item("CodeText6")
            lDT.Rows.Add(lDRow)
        Next

        Return lDT

ERR_LadeCodetabelle:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = MsgBoxResult.Retry Then
            Resume
        End If
        If rC = MsgBoxResult.Ignore Then Resume Next

    End Function

    ''' <summary>
    ''' Rebuilds the whole cache from CODE_POS in two queries and returns True once both have
    ''' loaded. If the user picks Abort in the error prompt, the function ends without setting the
    ''' result and so returns False.
    ''' </summary>
    Public Shared Function InitCodetabelle(ByVal nBereich As String) As Boolean
        ' --------------------------------------------------------
        ' Beschreibung:
        '   Lädt die Codes in ein globales Dataset, so dass der Index zur Verfügung steht
        ' --------------------------------------------------------

        Dim lCmd As OleDb.OleDbCommand
        Dim lReader As OleDb.OleDbDataReader
        Dim lColumns(4) As DataColumn

        On Error GoTo ERR_InitCodetabelle
        ' The add-in only loads the fixed list of code names below, plus the ARBEITEN lists from
        ' the second query.
        If nBereich = "OutlookAddIn" Then
            lCmd = New OleDb.OleDbCommand("SELECT * FROM CODE_POS WHERE CTPcodename = 'ANREDE' or CTPcodename = 'TITEL' or CTPcodename = 'TITELB' or CTPcodename = 'SPRACHE' or CTPcodename = 'LAND' or CTPcodename = 'ZUSENDEKENNZEICHEN' or CTPcodename = 'FUNKTION' or CTPcodename = 'HAUPTGRUPPE' or CTPcodename = 'ADRESSHERKUNFT' or CTPcodename = 'FAMILIENSTAND' or CTPcodename = 'STAATSBÜRGERSCH' or CTPcodename = 'KONTAKTART' or CTPcodename = 'KATEGORIE' or CTPcodename = 'VKSTATUS' or CTPcodename = 'EINHEITENART' or CTPcodename = 'EHSTATUS' or CTPcodename = 'BEREICH' or CTPcodename = 'PROJEKTSTATUS' or CTPcodename = 'PROJEKTART' or CTPcodename = 'FINANZIERUNG' or CTPcodename = 'MÄNGELART' or CTPcodename = 'MÄNGELSTATUS' or CTPcodename = 'DOKUMENTKLASSE' or CTPcodename = 'MÄNGELZUSTÄNDIG' or CTPcodename = 'GESCHOSS' or CTPcodename = 'RAUM' or CTPcodename = 'VERTRAULICH' or CTPcodename = 'GFALLKLASSE' ORDER BY CTPcodename, CTPsort, CTPtxt1, CTPindex", syKonstanten.gCnn)
        Else
            ' This loads every code except the country-specific ARBEITEN lists. ARBEITEN_GRUPPE is
            ' still loaded here, and the second query excludes it, so it is never read twice.
            lCmd = New OleDb.OleDbCommand("SELECT * FROM CODE_POS WHERE (CTPcodename not like 'ARBEITEN%' or CTPcodename = 'ARBEITEN_GRUPPE') ORDER BY CTPcodename, CTPsort, CTPtxt1, CTPindex", syKonstanten.gCnn)
        End If

        lReader = lCmd.ExecuteReader
        With syKonstanten.gDTcodepos

            ' Clearing first means a second call replaces the cache instead of adding duplicates.
            ' The columns are created only on the first call and kept afterwards.
            .Clear()
            If .Columns.Count = 0 Then
                .Columns.Add("CodeName", GetType(String))
                .Columns.Add("CodeSort", GetType(Long))

                .Columns.Add("CodeIndex", GetType(String))
                .Columns.Add("CodeText", GetType(String))

                .Columns.Add("CodeText2", GetType(String))
                .Columns.Add("CodeText3", GetType(String))
                .Columns.Add("CodeText4", GetType(String))
                .Columns.Add("CodeText5", GetType(String))
                .Columns.Add("CodeText6", GetType(String))

                .Columns.Add("Codememo", GetType(String))
                .Columns.Add("CodeNum1", GetType(Decimal))
                .Columns.Add("CodeNum2", GetType(Decimal))

                ' The key is CodeName, CodeSort, CodeText and CodeIndex, in that order. Two active
                ' rows that match in all four values cannot both be held in the cache.
                lColumns(0) = .Columns(0)
                lColumns(1) = .Columns(1)
                lColumns(2) = .Columns(3)
                lColumns(3) = .Columns(2)
                .PrimaryKey = lColumns
            End If
            While lReader.Read

                ' Rows marked with * in CTPloek are left out of the cache entirely.
                If CheckDBNull(lReader("CTPloek")) <> "*" Then
                    Dim lDRow As DataRow = .NewRow
                    lDRow.Item("CodeName") = CheckDBNull(lReader("CTPcodename"))
                    ' The extra argument passes a type hint to CheckDBNull for the numeric
                    ' columns; text columns are read without one.
                    lDRow.Item("CodeSort") = CheckDBNull(lReader("CTPsort"), enumObjectType.TypeLong)
                    lDRow.Item("CodeIndex") = CheckDBNull(lReader("CTPindex"))

                    lDRow.Item("CodeText") = CheckDBNull(lReader("CTPtxt1"))
                    lDRow.Item("CodeText2") = CheckDBNull(lReader("CTPtxt2"))
                    lDRow.Item("CodeText3") = CheckDBNull(lReader("CTPtxt3"))
                    lDRow.Item("CodeText4") = CheckDBNull(lReader("CTPtxt4"))
                    lDRow.Item("CodeText5") = CheckDBNull(lReader("CTPtxt5"))
                    lDRow.Item("CodeText6") = CheckDBNull(lReader("CTPtxt6"))

                    lDRow.Item("Codememo") = CheckDBNull(lReader("CTPmemo1"))
                    lDRow.Item("CodeNum1") = CheckDBNull(lReader("CTPnum1"), enumObjectType.TypeDecimal)
                    lDRow.Item("CodeNum2") = CheckDBNull(lReader("CTPnum2"), enumObjectType.TypeDecimal)
                    .Rows.Add(lDRow)
                End If
            End While
        End With
        lReader.Close()

        ' This runs in both branches, so the ARBEITEN lists are appended after all other codes.
        lCmd = New OleDb.OleDbCommand("SELECT * FROM CODE_POS WHERE (CTPcodename like 'ARBEITEN%' and CTPcodename <> 'ARBEITEN_GRUPPE') ORDER BY CTPcodename, CTPsort, CTPtxt1, CTPindex", syKonstanten.gCnn)
        lReader = lCmd.ExecuteReader
        With syKonstanten.gDTcodepos

            While lReader.Read

                If CheckDBNull(lReader("CTPloek")) <> "*" Then
                    Dim lDRow As DataRow = .NewRow
                    lDRow.Item("CodeName") = CheckDBNull(lReader("CTPcodename"))
                    lDRow.Item("CodeSort") = CheckDBNull(lReader("CTPsort"), enumObjectType.TypeLong)
                    lDRow.Item("CodeIndex") = CheckDBNull(lReader("CTPindex"))

                    lDRow.Item("CodeText") = CheckDBNull(lReader("CTPtxt1"))
                    lDRow.Item("CodeText2") = CheckDBNull(lReader("CTPtxt2"))
                    lDRow.Item("CodeText3") = CheckDBNull(lReader("CTPtxt3"))
                    lDRow.Item("CodeText4") = CheckDBNull(lReader("CTPtxt4"))
                    lDRow.Item("CodeText5") = CheckDBNull(lReader("CTPtxt5"))
                    lDRow.Item("CodeText6") = CheckDBNull(lReader("CTPtxt6"))
                    lDRow.Item("Codememo") = CheckDBNull(lReader("CTPmemo1"))
                    lDRow.Item("CodeNum1") = CheckDBNull(lReader("CTPnum1"), enumObjectType.TypeDecimal)
                    lDRow.Item("CodeNum2") = CheckDBNull(lReader("CTPnum2"), enumObjectType.TypeDecimal)
                    .Rows.Add(lDRow)
                End If
            End While
        End With


        lReader.Close()

        ' InitZusatzfelder is only reached after both readers have been read and closed.
        InitZusatzfelder()
        InitCodetabelle = True
        Exit Function
ERR_InitCodetabelle:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in CodeTabelle")
        If rC = MsgBoxResult.Retry Then
            Resume
        End If
        If rC = MsgBoxResult.Ignore Then Resume Next

    End Function

    ''' <summary>
    ''' Removes every cached row of one code name and reloads them from the database. It has no
    ''' declared return type and never sets a result, so it returns Nothing.
    ''' </summary>
    Public Shared Function RefreshCodetabelle(ByVal nCode As String)
        ' --------------------------------------------------------
        ' Beschreibung:
        '   Lädt die Codes in ein globales Dataset, so dass der Index zur Verfügung steht
        ' --------------------------------------------------------

        Dim lCmd As OleDb.OleDbCommand
        Dim lReader As OleDb.OleDbDataReader

        On Error GoTo ERR_RefreshCodetabelle

        Dim TmpRow As DataRow
        Dim DRCodes() As DataRow
        ' Select returns a separate array, so rows can be removed from the table while looping
        ' over that array.
        DRCodes = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")

        For Each TmpRow In DRCodes
            syKonstanten.gDTcodepos.Rows.Remove(TmpRow)
        Next

        ' ARBEITEN lists are ordered by text and index only, without CTPsort.
        If nCode.StartsWith("ARBEITEN") Then
            lCmd = New OleDb.OleDbCommand("SELECT * FROM CODE_POS WHERE CTPcodename = ? ORDER BY CTPcodename, CTPtxt1, CTPindex", syKonstanten.gCnn)
        Else
            lCmd = New OleDb.OleDbCommand("SELECT * FROM CODE_POS WHERE CTPcodename = ? ORDER BY CTPcodename, CTPsort, CTPtxt1, CTPindex", syKonstanten.gCnn)
        End If
        ' OLE DB fills ? placeholders by position, so the parameter name is not used for matching.
        lCmd.Parameters.AddWithValue("@CTPcodename", nCode)

        lReader = lCmd.ExecuteReader
        With syKonstanten.gDTcodepos

            While lReader.Read

                If CheckDBNull(lReader("CTPloek")) <> "*" Then
                    Dim lDRow As DataRow = .NewRow
                    lDRow.Item("CodeName") = CheckDBNull(lReader("CTPcodename"))
                    lDRow.Item("CodeSort") = CheckDBNull(lReader("CTPsort"), enumObjectType.TypeLong)
                    lDRow.Item("CodeIndex") = CheckDBNull(lReader("CTPindex"))

                    lDRow.Item("CodeText") = CheckDBNull(lReader("CTPtxt1"))
                    lDRow.Item("CodeText2") = CheckDBNull(lReader("CTPtxt2"))
                    lDRow.Item("CodeText3") = CheckDBNull(lReader("CTPtxt3"))
                    lDRow.Item("CodeText4") = CheckDBNull(lReader("CTPtxt4"))
                    lDRow.Item("CodeText5") = CheckDBNull(lReader("CTPtxt5"))
                    lDRow.Item("CodeText6") = CheckDBNull(lReader("CTPtxt6"))

                    lDRow.Item("Codememo") = CheckDBNull(lReader("CTPmemo1"))

                    lDRow.Item("CodeNum1") = CheckDBNull(lReader("CTPnum1"), enumObjectType.TypeDecimal)
                    lDRow.Item("CodeNum2") = CheckDBNull(lReader("CTPnum2"), enumObjectType.TypeDecimal)

                    ' Reloaded rows go to the end of the cache table, after rows of other code
                    ' names.
                    .Rows.Add(lDRow)
                End If
            End While
        End With
        lReader.Close()

        Exit Function

ERR_RefreshCodetabelle:
        ' The same skip rule as in the other methods applies: a failed assignment leaves only that
        ' cell empty.
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in RefreshCodetabelle")
        If rC = MsgBoxResult.Retry Then
            Resume
        End If
        If rC = MsgBoxResult.Ignore Then Resume Next

    End Function

End Class
