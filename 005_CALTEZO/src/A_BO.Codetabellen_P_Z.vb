' Builds small lookup tables for selection lists from the shared code table
' syKonstanten.gDTcodepos. Each function selects the rows of one CodeName, keeps or drops rows by
' a rule keyed on its parameter, and copies CodeIndex and CodeText into a new DataTable with
' columns Code and CodeText, plus CodeNum1 for invoice types. The functions share no state apart
' from that global table and the error-dialog result. Almost all of them use the same On Error
' handler: errors 5 and 13 are skipped silently, and other errors show an Abort/Retry/Ignore
' prompt.
Imports GCON
Imports Infragistics.Win.UltraWinGrid

Imports System.Windows.Forms

Imports System.Drawing
Imports System.Drawing.Printing

Imports System
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Imports System.Windows.Forms.ToolTip
Imports s2industries.ZUGFeRD
Imports s2industries.ZUGFeRD.XMLTransform

Partial Public Class A_BO

    ''' <summary>
    ''' For contract type "GU" only positions V and M are offered. Any other value, including an
    ''' empty string, returns every POSITIONSART row in the order Select gives them.
    ''' </summary>
    Public Shared Function LadeCodetabelle_POSITIONSART(nVertragsart As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        ' The comparisons on dr.Item below are late-bound Object comparisons, so a DBNull
        ' CodeIndex raises a cast error that the handler's error 13 branch passes over.
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'POSITIONSART'")
        For Each dr As DataRow In drsel
            If nVertragsart = "GU" Then
                If dr.Item("CodeIndex") = "V" Or dr.Item("CodeIndex") = "M" Then
                    Dim drneu As DataRow
                    drneu = DTRet.NewRow
                    drneu.Item("Code") = dr.Item("CodeIndex")
                    drneu.Item("CodeText") = dr.Item("CodeText")
                    DTRet.Rows.Add(drneu)
                End If
            Else
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
' Errors 5 and 13 resume after the failing statement without any message. For other errors, Retry
' runs the same statement again and Ignore continues after it. Abort leaves the function without
' reaching Return, so the caller gets Nothing instead of a table.
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' With nOpt "ER" only ER, RR, GS, GK and HR are offered. Otherwise every type except GK is
    ''' offered, so GK appears only in ER mode. For example, rows ER, AR, GK give ER, GK in ER mode
    ''' and ER, AR in the other mode.
    ''' </summary>
    Public Shared Function LadeCodetabelle_RECHNUNGSART(nOpt As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))
        ' CodeNum1 is typed Decimal, so the copied value must convert to Decimal. A failed
        ' conversion is one of the errors the handler skips silently.
        DTRet.Columns.Add("CodeNum1", GetType(Decimal))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'RECHNUNGSART'")
        For Each dr As DataRow In drsel
            If nOpt = "ER" Then
                If dr.Item("CodeIndex") = "ER" Or dr.Item("CodeIndex") = "RR" _
                    Or dr.Item("CodeIndex") = "GS" _
                    Or dr.Item("CodeIndex") = "GK" Or dr.Item("CodeIndex") = "HR" Then
                    Dim drneu As DataRow
                    drneu = DTRet.NewRow
                    drneu.Item("Code") = dr.Item("CodeIndex")
                    drneu.Item("CodeText") = dr.Item("CodeText")
                    drneu.Item("CodeNum1") = dr.Item("CodeNum1")
                    DTRet.Rows.Add(drneu)
                End If
            Else
                If dr.Item("CodeIndex") <> "GK" Then
                    Dim drneu As DataRow
                    drneu = DTRet.NewRow
                    drneu.Item("Code") = dr.Item("CodeIndex")
                    drneu.Item("CodeText") = dr.Item("CodeText")
                    drneu.Item("CodeNum1") = dr.Item("CodeNum1")
                    DTRet.Rows.Add(drneu)
                End If
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle_RCHNUNGSART")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' Only nCtl "ALL" is handled. Any other value still returns a table with both columns but no
    ''' rows.
    ''' </summary>
    Public Shared Function LadeCodetabelle_REGION(nCtl As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        Dim drneu As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'REGION'")
        For Each dr As DataRow In drsel
            Select Case nCtl
                Case "ALL"
                    ' Code "0" is always left out, even in "ALL" mode.
                    If dr.Item("CodeIndex") <> "0" Then
                        drneu = DTRet.NewRow
                        drneu.Item("Code") = dr.Item("CodeIndex")
                        drneu.Item("CodeText") = dr.Item("CodeText")
                        DTRet.Rows.Add(drneu)
                    End If
            End Select
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' The two modes return separate sets: nBereich "2" gives only tax type 2, and any other value
    ''' gives only types 1 and 3. A row with any other CodeIndex never appears in either mode.
    ''' </summary>
    Public Shared Function LadeCodetabelle_STEUERTYP(nBereich As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'STEUERTYP'")
        For Each dr As DataRow In drsel
            If nBereich = "2" Then
                If dr.Item("CodeIndex") = "2" Then
                    Dim drneu As DataRow
                    drneu = DTRet.NewRow
                    drneu.Item("Code") = dr.Item("CodeIndex")
                    drneu.Item("CodeText") = dr.Item("CodeText")
                    DTRet.Rows.Add(drneu)
                End If
            Else
                If dr.Item("CodeIndex") = "1" Or dr.Item("CodeIndex") = "3" Then
                    Dim drneu As DataRow
                    drneu = DTRet.NewRow
                    drneu.Item("Code") = dr.Item("CodeIndex")
                    drneu.Item("CodeText") = dr.Item("CodeText")
                    DTRet.Rows.Add(drneu)
                End If
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' nCode names the code group to load, so this also serves groups other than VKSTATUS. Entry
    ''' "4" is always removed; LadeCodetabelle_VKSTATUS_Verteiler expands that entry instead.
    ''' </summary>
    Public Shared Function LadeCodetabelle_VKSTATUS(nCode As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        ' nCode is placed inside a quoted filter literal, so it must not contain an apostrophe.
        ' Otherwise the Select expression fails to parse and the handler is entered.
        drsel = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")
        For Each dr As DataRow In drsel
            If dr.Item("CodeIndex") <> "4" Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' Entry "4" is replaced by three rows with fixed texts: "4" for each contract, "4*" for single
    ''' contacts and "4+" for units. The text stored in the code table for "4" is not used. The
    ''' three rows sit where "4" was, so rows 1, 4, 5 become 1, 4, 4*, 4+, 5. Every other status is
    ''' copied unchanged.
    ''' </summary>
    Public Shared Function LadeCodetabelle_VKSTATUS_Verteiler() As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'VKSTATUS'")
        For Each dr As DataRow In drsel
            If dr.Item("CodeIndex") = "4" Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = "Käufer (pro Vertrag)"
                DTRet.Rows.Add(drneu)

                drneu = DTRet.NewRow
                drneu.Item("Code") = "4*"
                drneu.Item("CodeText") = "Käufer (Einzelkontakte)"
                DTRet.Rows.Add(drneu)

                drneu = DTRet.NewRow
                drneu.Item("Code") = "4+"
                drneu.Item("CodeText") = "Käufer (Einheiten)"
                DTRet.Rows.Add(drneu)
            Else
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)

            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' An empty nLand returns every index. Otherwise only rows whose CodeText2 equals nLand are
    ''' kept. A DBNull CodeText2 becomes "" through ToString, so that row matches no country.
    ''' </summary>
    Public Shared Function LadeCodetabelle_MVINDEX(nLand As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'MVINDEX'")
        For Each dr As DataRow In drsel
            ' VB's string "=" treats Nothing like "", so passing Nothing also returns every index.
            If nLand = "" Or (nLand <> "" And dr.Item("CodeText2").ToString() = nLand) Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' The loaded group comes from nCode, and only indexes that fall between "WV0" and "WV9" by
    ''' string comparison are kept. Because this is a character-by-character compare, "WV3" and also
    ''' "WV10" are kept, while "WV9A" and "WX1" are not.
    ''' </summary>
    Public Shared Function LadeCodetabelle_WVVORLAGE(nCode As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = '" & nCode & "'")
        For Each dr As DataRow In drsel
            If dr.Item("CodeIndex") >= "WV0" And dr.Item("CodeIndex") <= "WV9" Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                ' Unlike the other loaders, this one shifts the columns: Code gets CodeText and
                ' the display text gets CodeText2, so CodeIndex is used only for filtering.
                drneu.Item("Code") = dr.Item("CodeText")
                drneu.Item("CodeText") = dr.Item("CodeText2")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function
    ''' <summary>
    ''' With nTyp "P" only P, 2 and C are offered. For any other type everything except "2" is
    ''' offered, so "2" appears only for "P". VB's And and Or evaluate both sides, so every
    ''' comparison runs for each row.
    ''' </summary>
    Public Shared Function LadeCodetabelle_ZUSENDEKENNZEICHEN(nTyp As String) As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'ZUSENDEKENNZEICHEN'")
        For Each dr As DataRow In drsel
            ' With nTyp "X" and rows P, 2, C, E, the result is P, C, E. With nTyp "P" the same
            ' rows give P, 2, C.
            If (nTyp = "P" And (dr.Item("CodeIndex") = "P" Or dr.Item("CodeIndex") = "2" Or dr.Item("CodeIndex") = "C")) _
                    Or (nTyp <> "P" And dr.Item("CodeIndex") <> "2") Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
Fehler:
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function

    ''' <summary>
    ''' Only barcode codes that gUSR.USRbererbuch contains are offered, so the list depends on the
    ''' current user's setting. When that setting contains none of the codes, an empty table is
    ''' returned.
    ''' </summary>
    Public Shared Function LadeCodetabelle_ER_BARCODE() As DataTable
        Dim DTRet As New DataTable
        DTRet.Columns.Add("Code", GetType(String))
        DTRet.Columns.Add("CodeText", GetType(String))

        On Error GoTo Fehler

        Dim drsel() As DataRow
        drsel = syKonstanten.gDTcodepos.Select("CodeName = 'ER_BARCODE'")
        For Each dr As DataRow In drsel
            ' CStr on a DBNull CodeIndex raises an error. This handler has no silent branch for
            ' errors 5 and 13, so that error reaches the Abort/Retry/Ignore prompt.
            If gUSR.USRbererbuch.Contains(CStr(dr.Item("CodeIndex"))) Then
                Dim drneu As DataRow
                drneu = DTRet.NewRow
                drneu.Item("Code") = dr.Item("CodeIndex")
                drneu.Item("CodeText") = dr.Item("CodeText")
                DTRet.Rows.Add(drneu)
            End If
        Next
        Return DTRet
' Every error here is shown to the user. Ignore skips the failing statement, Retry runs it again
' (the prompt returns while the cause persists), and Abort returns Nothing.
Fehler:
        rC = MsgBox(Err.Number & " - " & ErrorToString, vbAbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = vbRetry Then Resume
        If rC = vbIgnore Then Resume Next
    End Function

End Class
