' Provides lookups on code tables and builds small DataTables from the database and from in-memory
' tables. CODE_POS_GetNextIndex finds the next free three-digit index for a code name. The two
' ByText functions search the shared in-memory table gDTcodepos by code name and text.
' InitZusatzfelder fills the shared gDTfldref, which LadeZusatzfelder then filters, so
' InitZusatzfelder has to run first. The other Lade functions query through gCnn (LadeFirmen
' through gCnnM or an XML file); several of them skip errors 5 and 13 with Resume Next, so one bad
' value does not stop the list.
Imports System.Data
Imports System.Data.OleDb

Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class A_BO

    'Codetabelle CODE_POS-------------------------------------------------
    Public Shared Function CODE_POS_GetNextIndex(ByVal xCodename As String) As Long
        Dim rOleDbCommand As New OleDbCommand
        On Error GoTo L_ERR
        Dim rOleDbDataReader As OleDbDataReader
        With rOleDbCommand
            ' TOP 1 with descending order returns only the highest stored index for this code
            ' name, and the new index is derived from it.
            .CommandText = "SELECT TOP 1 CTPindex FROM CODE_POS WHERE CTPcodename = ? ORDER BY CTPindex DESC"
            ' OleDb parameters are matched by position, not by name, so this value fills the
            ' single question mark. A null code name is sent as an empty string.
            .Parameters.AddWithValue("@CTPcodename", If(xCodename, ""))
            .Connection = gCnn
        End With
        rOleDbDataReader = rOleDbCommand.ExecuteReader()
        rOleDbDataReader.Read()
        Dim xIndex As String
        Dim nxIndex As Long
        nxIndex = 0
        ' With no rows the result stays 0.
        If rOleDbDataReader.HasRows Then
            xIndex = CheckDBNull(rOleDbDataReader.Item("CTPindex"), enumObjectType.StrType)
            ' The bounds are string comparisons, so only three-character values strictly between
            ' "000" and "999" are incremented. For example, "041" becomes 42 through implicit
            ' conversion. "000", "999" and values such as "1234" leave the result at 0.
            If Len(xIndex) = 3 And xIndex > "000" And xIndex < "999" Then
                nxIndex = xIndex + 1
                If nxIndex > 999 Then
                    nxIndex = 0
                End If
            End If
            ' An index stored as the single character "0" gives 1 instead of 0.
            If nxIndex = 0 And xIndex = "0" Then
                nxIndex = 1
            End If
        End If
        rOleDbDataReader.Close()
        Return nxIndex
L_ERR:
        ' After the message box the function ends without a Return, so the caller receives the
        ' Long default 0, the same value as the no-rows case.
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in CODE_POS_GetIndex")
    End Function

    Public Shared Function CODE_POS_GetIndexByText(ByVal nCode As String, ByVal nText As String) As String
        On Error GoTo L_ERR
        Dim xIndex As String = "0"
        Dim xRows() As DataRow
        ' The text's single quotes are doubled so the DataTable.Select filter expression stays
        ' valid. For example, O'Neil becomes O''Neil.
        xRows = gDTcodepos.Select("CodeName = '" & nCode & "' and CodeText = '" & Replace(nText, "'", "''") & "'")
        ' If several rows match, the last one wins. With no match the initial "0" is returned, and
        ' on an error the result is an empty string.
        For Each xRow As DataRow In xRows
            xIndex = CStr(xRow("CodeIndex"))
        Next
        Return xIndex
L_ERR:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in CODE_POS_GetIndexByText")
        Return ""
    End Function

    Public Shared Function CODE_POS_GetObjectByText(ByVal nCode As String, ByVal nText As String) As CODE_POS
        Dim rObj As New CODE_POS
        On Error GoTo L_ERR
        Dim xRows() As DataRow
        xRows = gDTcodepos.Select("CodeName = '" & nCode & "' and CodeText = '" & Replace(nText, "'", "''") & "'")
        ' The result is rebuilt through Read_CODE_POS from the last matching index. With no match
        ' the caller gets a new, unread CODE_POS, and on an error the caller gets Nothing.
        For Each xRow As DataRow In xRows
            rObj = rObj.Read_CODE_POS(nCode, CStr(xRow("CodeIndex")))
        Next
        Return rObj
L_ERR:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in CODE_POS_GetObjectByText")
        Return Nothing
    End Function

    'Zusatzfelder------------------------------------------
    Public Shared Function InitZusatzfelder() As Boolean
        Dim rLIST As New FLDREFListe
        Dim rObj As New FLDREF
        On Error GoTo L_ERR
        Dim x As Long
        ' Only the rows are cleared; the column schema is added just on the first call, while the
        ' table has no columns yet.
        gDTfldref.Clear()
        If gDTfldref.Columns.Count = 0 Then
            gDTfldref.Columns.Add("FLDnr", GetType(System.Int64))
            gDTfldref.Columns.Add("FLDname", GetType(System.String))
            gDTfldref.Columns.Add("FLDsort", GetType(System.String))
            gDTfldref.Columns.Add("FLDtyp", GetType(System.String))
            gDTfldref.Columns.Add("FLDcodeart", GetType(System.String))
            gDTfldref.Columns.Add("FLDformat", GetType(System.String))
            gDTfldref.Columns.Add("FLDlaenge", GetType(System.Int64))
            gDTfldref.Columns.Add("FLDdez", GetType(System.Int64))
        End If
        ' Empty filter arguments are passed, and the list is then read with 1-based positions up
        ' to Count_FLDREF.
        rLIST.Load_FLDREF_Liste("", "")
        For x = 1 To rLIST.Count_FLDREF
            rObj = rLIST.Get_FLDREF(x)
            Dim xRow As DataRow
            xRow = gDTfldref.NewRow
            xRow("FLDnr") = rObj.FLDnr
            xRow("FLDname") = rObj.FLDname
            xRow("FLDsort") = rObj.FLDsort
            xRow("FLDtyp") = rObj.FLDtyp
            xRow("FLDcodeart") = rObj.FLDcodeart
            xRow("FLDformat") = rObj.FLDformat
            xRow("FLDlaenge") = rObj.FLDlaenge
            xRow("FLDdez") = rObj.FLDdez
            gDTfldref.Rows.Add(xRow)
        Next
        Return True
L_ERR:
        ' Errors 5 and 13 resume at the next statement. A field that fails to convert is left
        ' empty, and the row is still added. Retry runs the failing statement again and Ignore
        ' continues after it. Abort ends the function with the Boolean default False.
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in InitZusatzfelder")
        If rC = MsgBoxResult.Retry Then Resume
        If rC = MsgBoxResult.Ignore Then Resume Next
    End Function

    Public Shared Function LadeZusatzfelder() As DataTable
        Dim rDT As New DataTable
        rDT.Columns.Add("Code", GetType(System.String))
        rDT.Columns.Add("CodeText", GetType(System.String))
        On Error GoTo L_ERR
        Dim xRows() As DataRow
        ' This reads gDTfldref as filled by InitZusatzfelder. Only fields with a number above 0
        ' are returned, sorted by FLDsort and then by name. The numeric FLDnr is stored in the
        ' string column Code.
        xRows = gDTfldref.Select("FLDnr > 0", "FLDsort, FLDname")
        For Each xRow As DataRow In xRows
            Dim nRow As DataRow = rDT.NewRow
            nRow.Item("Code") = xRow.Item("FLDnr")
            nRow.Item("CodeText") = xRow.Item("FLDname")
            rDT.Rows.Add(nRow)
        Next
        Return rDT
L_ERR:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in LadeZusatzfelder")
        If rC = MsgBoxResult.Retry Then Resume
        If rC = MsgBoxResult.Ignore Then Resume Next
    End Function

    Public Shared Function LadeArbeitenGewerke(ByVal nPJ As PROJEKT) As DataTable
        Dim rOleDbCommand As New OleDbCommand
        Dim rOleDbDataReader As OleDbDataReader
        Dim rDT As New DataTable
        rDT.Columns.Add("Code", GetType(System.String))
        rDT.Columns.Add("CodeText", GetType(System.String))
        rDT.Columns.Add("CodeSort", GetType(System.Int64))
        rDT.Columns.Add("CodeText2", GetType(System.String))
        rDT.Columns.Add("CodeText3", GetType(System.String))
        rDT.Columns.Add("CodeText4", GetType(System.String))
        rDT.Columns.Add("CodeText5", GetType(System.String))
        rDT.Columns.Add("CodeText6", GetType(System.String))
        On Error GoTo L_ERR
        Dim xRows() As DataRow
        ' If the project's country is neither the PARSY8 option value nor "bt", the
        ' country-specific code table "ARBEITEN_<country>" is used. Otherwise the plain "ARBEITEN"
        ' table is used.
        If nPJ.PJland <> Programmoptionen.PARSY8.x4 And nPJ.PJland <> "bt" Then
            xRows = gDTcodepos.Select("CodeName = 'ARBEITEN_" & nPJ.PJland & "'", "Codetext")
        Else
            xRows = gDTcodepos.Select("CodeName = 'ARBEITEN'", "Codetext")
        End If
        For Each xRow As DataRow In xRows
            Dim nRow As DataRow = rDT.NewRow
            nRow.Item("Code") = xRow.Item("CodeIndex")
            nRow.Item("CodeSort") = xRow.Item("CodeSort")
            nRow.Item("CodeText") = xRow.Item("CodeText")
            nRow.Item("CodeText2") = xRow.Item("CodeText2")
            nRow.Item("CodeText3") = xRow.Item("CodeText3")
            nRow.Item("CodeText4") = xRow.Item("CodeText4")
            nRow.Item("CodeText5") = xRow.Item("CodeText5")
            nRow.Item("CodeText6") = xRow.Item("CodeText6")
            rDT.Rows.Add(nRow)
        Next
        With rOleDbCommand
            ' The trade rows are appended after the code rows in the same table. Only type '2'
            ' trades of this project are loaded, groups VVK and XBE are excluded, and rows are
            ' ordered by group and trade number.
            .CommandText = "SELECT * FROM GEWERKE WHERE GEWprojektnr = " & CStr(nPJ.PJprojektnr) & " AND GEWart = '2' AND GEWgewgruppe <> 'VVK' AND GEWgewgruppe <> 'XBE'  ORDER BY GEWgewgruppe, GEWgewerknr"
            .Connection = gCnn
        End With
        rOleDbDataReader = rOleDbCommand.ExecuteReader()
        Do While rOleDbDataReader.Read()
            Dim nRow As DataRow = rDT.NewRow
            ' The code combines group and trade number with a pipe, so group "A" and trade "12"
            ' give "A|12". CodeSort and CodeText2 to CodeText6 stay DBNull for these rows.
            nRow.Item("Code") = CheckDBNull(rOleDbDataReader.Item("GEWgewgruppe"), enumObjectType.StrType) & "|" & CheckDBNull(rOleDbDataReader.Item("GEWgewerknr"), enumObjectType.StrType)
            ' "Codetext" resolves to the CodeText column because DataTable column lookup falls
            ' back to a case-insensitive match.
            nRow.Item("Codetext") = CheckDBNull(rOleDbDataReader.Item("GEWnummer"), enumObjectType.StrType) & " - " & CheckDBNull(rOleDbDataReader.Item("GEWbezeichnung"), enumObjectType.StrType)
            rDT.Rows.Add(nRow)
        Loop
        rOleDbDataReader.Close()
        Return rDT
L_ERR:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in LadeCodetabelle")
        If rC = MsgBoxResult.Retry Then Resume
        If rC = MsgBoxResult.Ignore Then Resume Next
    End Function

    Public Shared Function LadeDokvl(ByVal nProjekt As Long, ByVal nBereich As String) As DataTable
        Dim rOleDbCommand As New OleDbCommand
        On Error GoTo L_ERR
        Dim rOleDbDataReader As OleDbDataReader
        With rOleDbCommand
            ' The area is matched as a prefix through LIKE with an appended %. An empty area
            ' matches every area of the project.
            .CommandText = "SELECT * FROM DOKVL WHERE DVLprojektnr = " & CStr(nProjekt) & " AND DVLbereich like ? ORDER BY DVLbereich, DVLlfdnr"
            .Parameters.AddWithValue("@DVLbereich", nBereich & "%")
            .Connection = gCnn
        End With
        rOleDbDataReader = rOleDbCommand.ExecuteReader()
        Dim rC As String
        Dim rDT As New DataTable
        rDT.Columns.Add("DVLbereich", GetType(System.String))
        rDT.Columns.Add("DVLbezeichnung", GetType(System.String))
        Do While rOleDbDataReader.Read()
            Dim nRow As DataRow = rDT.NewRow
            ' Area and running number are joined into one key, with the number padded to six
            ' digits. Area "AB" with number 7 gives "AB000007".
            nRow.Item("DVLbereich") = CheckDBNull(rOleDbDataReader.Item("DVLbereich"), enumObjectType.StrType) & Format(CheckDBNull(rOleDbDataReader.Item("DVLlfdnr"), enumObjectType.LngType), "000000")
            nRow.Item("DVLbezeichnung") = CheckDBNull(rOleDbDataReader.Item("DVLbezeichnung"), enumObjectType.StrType)
            rDT.Rows.Add(nRow)
        Loop
        rOleDbDataReader.Close()
        Return rDT
L_ERR:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        ' Errors other than 5 and 13 show a message and return Nothing instead of a table.
        rC = CStr(MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeDokvl"))
        Return Nothing
    End Function

    Public Shared Function LadeGeschäftsfälle(ByVal nKzAlle As String, ByVal nKategorie As String) As DataTable
        Dim rOleDbCommand As New OleDbCommand
        On Error GoTo L_ERR
        ' The mode selects the query: "ALLE" returns all templates, "PROG" returns one category,
        ' and "NOTIZ" returns templates joined with their action rows of type 'N'. Any other value
        ' leaves the command text empty.
        If nKzAlle = "ALLE" Then
            rOleDbCommand.CommandText = "SELECT * FROM GFALL_VORLAGE ORDER BY GVLsort, GVLbezeichnung"
        End If
        If nKzAlle = "PROG" Then
            rOleDbCommand.CommandText = "SELECT * FROM GFALL_VORLAGE WHERE GVLkategorie = ? ORDER BY GVLsort, GVLbezeichnung"
            rOleDbCommand.Parameters.AddWithValue("@GVLkategorie", If(nKategorie, ""))
        End If
        If nKzAlle = "NOTIZ" Then
            rOleDbCommand.CommandText = "SELECT GFALL_VORLAGE.* FROM GFALL_VORLAGE LEFT JOIN GFALL_VORLAGE_AKT on GFALL_VORLAGE.GVLgfvorlagenr = GFALL_VORLAGE_AKT.GVAgfvorlagenr WHERE GVAart = 'N' ORDER BY GVLsort, GVLbezeichnung"
        End If
        rOleDbCommand.Connection = gCnn
        Dim rOleDbDataReader As OleDbDataReader = rOleDbCommand.ExecuteReader()
        Dim rC As String
        Dim rDT As New DataTable
        rDT.Columns.Add("Vorlage", GetType(System.Int64))
        rDT.Columns.Add("Bezeichnung", GetType(System.String))
        Do While rOleDbDataReader.Read()
            ' Templates whose GVLloek is "*" are left out in every mode.
            If CheckDBNull(rOleDbDataReader.Item("GVLloek"), enumObjectType.StrType) <> "*" Then
                If nKzAlle = "PROG" Then
                    ' In PROG mode only templates with a false GVLkzprog are kept, and their name
                    ' is left unchanged.
                    If CheckDBNull(rOleDbDataReader.Item("GVLkzprog"), enumObjectType.BooType) = False Then
                        Dim nRow As DataRow = rDT.NewRow
                        nRow.Item("Vorlage") = CheckDBNull(rOleDbDataReader.Item("GVLgfvorlagenr"), enumObjectType.LngType)
                        nRow.Item("Bezeichnung") = CheckDBNull(rOleDbDataReader.Item("GVLbezeichnung"), enumObjectType.StrType)
                        rDT.Rows.Add(nRow)
                    End If
                Else
                    Dim nRow As DataRow = rDT.NewRow
                    nRow.Item("Vorlage") = CheckDBNull(rOleDbDataReader.Item("GVLgfvorlagenr"), enumObjectType.LngType)
                    Dim xText As String = CheckDBNull(rOleDbDataReader.Item("GVLbezeichnung"), enumObjectType.StrType)
                    ' In the other modes a two-character prefix M:, V:, H: or R: is cut off, so
                    ' "M:Mahnung" is listed as "Mahnung".
                    If xText.StartsWith("M:") Or xText.StartsWith("V:") Or xText.StartsWith("H:") Or xText.StartsWith("R:") Then
                        xText = xText.Substring(2)
                    End If
                    nRow.Item("Bezeichnung") = xText
                    rDT.Rows.Add(nRow)
                End If
            End If
        Loop
        rOleDbDataReader.Close()
        Return rDT
L_ERR:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        rC = CStr(MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeGeschäftsfälle"))
        Return Nothing
    End Function

    Public Shared Function LadeGeschäftsfälle_Kontextmenü(ByVal nPGM As String, ByVal nProjektnr As Long, ByVal nPJbereich As String) As DataTable
        Dim rOleDbCommand As New OleDbCommand
        On Error GoTo L_ERR
        ' A given project number overrides the passed area with that project's own area.
        If nProjektnr <> 0 Then nPJbereich = PROJEKT.GetF_PJbereich(nProjektnr)
        ' Templates for the action type are selected if they are general (project 0, area '0'),
        ' belong to this project, or have project 0 and the project's area. With project number 0
        ' the middle condition matches every project-0 template, whatever its area.
        rOleDbCommand.CommandText = "SELECT * FROM GFALL_VORLAGE LEFT JOIN GFALL_VORLAGE_AKT on GFALL_VORLAGE.GVLgfvorlagenr = GFALL_VORLAGE_AKT.GVAgfvorlagenr " &
                                    " WHERE GVAart = ?" &
                                    " AND (     (GVLprojektnr = 0 AND GVLbereich = '0')" &
                                    String.Format("  OR (GVLprojektnr = {0})", nProjektnr) &
                                    "  OR (GVLprojektnr = 0 and GVLbereich = ?)" &
                                    "     ) ORDER BY GVLsort, GVLgfvorlagenr"
        ' The parameters are added in the order of the question marks, action type first and area
        ' second, because OleDb binds them by position.
        rOleDbCommand.Parameters.AddWithValue("@GVAart", If(nPGM, ""))
        rOleDbCommand.Parameters.AddWithValue("@GVLbereich", If(nPJbereich, ""))
        rOleDbCommand.Connection = gCnn
        Dim rOleDbDataReader As OleDbDataReader = rOleDbCommand.ExecuteReader()
        Dim rC As String
        Dim rDT As New DataTable
        rDT.Columns.Add("Kategorie", GetType(System.String))
        rDT.Columns.Add("Vorlage", GetType(System.Int64))
        rDT.Columns.Add("Bezeichnung", GetType(System.String))
        rDT.Columns.Add("Vorlagedokument", GetType(System.String))
        Do While rOleDbDataReader.Read()
            If CheckDBNull(rOleDbDataReader.Item("GVLloek"), enumObjectType.StrType) <> "*" Then
                ' When gTHpgm is set, templates whose document name ends in "lbx" (ignoring case)
                ' are skipped. When it is not set, all templates are kept.
                If Not gTHpgm Or (gTHpgm And Not CheckDBNull(rOleDbDataReader.Item("GVAvorlagedok"), enumObjectType.StrType).ToString.ToLower.EndsWith("lbx")) Then
                    Dim nRow As DataRow = rDT.NewRow
                    ' The category is read as a Long and stored in the string column Kategorie.
                    nRow.Item("Kategorie") = CheckDBNull(rOleDbDataReader.Item("GVLkategorie"), enumObjectType.LngType)
                    nRow.Item("Vorlage") = CheckDBNull(rOleDbDataReader.Item("GVLgfvorlagenr"), enumObjectType.LngType)
                    nRow.Item("Bezeichnung") = CheckDBNull(rOleDbDataReader.Item("GVLbezeichnung"), enumObjectType.StrType)
                    nRow.Item("Vorlagedokument") = CheckDBNull(rOleDbDataReader.Item("GVAvorlagedok"), enumObjectType.StrType)
                    rDT.Rows.Add(nRow)
                End If
            End If
        Loop
        rOleDbDataReader.Close()
        Return rDT
L_ERR:
        If Err.Number = 5 Or Err.Number = 13 Then Resume Next
        rC = CStr(MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeGeschäftsfälle"))
        Return Nothing
    End Function

    Public Shared Function LadeFirmen() As DataTable
        Dim rDT As New DataTable
        rDT.Columns.Add("Firma", GetType(System.Int64))
        rDT.Columns.Add("Bezeichnung", GetType(System.String))
        ' For a non-XML main database the companies come from FIRMA through gCnnM, ordered by id.
        ' Otherwise they are read from PelvetorMain.xml in gPath.
        If gMainDbType <> "XML" Then
            Dim rOleDbCommand As New OleDbCommand
            ' The error handler is armed only on this branch, so errors while reading the XML file
            ' go to the caller.
            On Error GoTo L_ERR
            With rOleDbCommand
                .CommandText = "SELECT * FROM FIRMA ORDER BY FIRrid"
                .Connection = gCnnM
            End With
            Dim rOleDbDataReader As OleDbDataReader = rOleDbCommand.ExecuteReader()
            Dim rC As String
            Do While rOleDbDataReader.Read()
                Dim nRow As DataRow = rDT.NewRow
                nRow("Firma") = rOleDbDataReader.Item("FIRRid")
                nRow("Bezeichnung") = rOleDbDataReader.Item("FIRname1")
                rDT.Rows.Add(nRow)
            Loop
            rOleDbDataReader.Close()
            Return rDT
L_ERR:
            If Err.Number = 5 Or Err.Number = 13 Then Resume Next
            rC = CStr(MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.OkOnly, "Fehler in LadeFirmen"))
            Return Nothing
        Else
            Dim i As Integer
            Dim rDS As New DataSet
            rDS.ReadXml(gPath & "\PelvetorMain.xml")
            ' The rows are visited with 1-based counting and read at i - 1, so every row of the
            ' XML table FIRMA is copied.
            For i = 1 To rDS.Tables.Item("FIRMA").Rows.Count
                Dim xRow As DataRow = rDS.Tables.Item("FIRMA").Rows.Item(i - 1)
                Dim nRow As DataRow = rDT.NewRow
                nRow("Firma") = xRow("FIRRid")
                nRow("Bezeichnung") = xRow("FIRname1")
                rDT.Rows.Add(nRow)
            Next i
            Return rDT
        End If
    End Function


End Class
