' ------------------------------------------------------------------------------
' syFunktionen: the helpers every part calls - reading database values, writing
' values into SQL text, running commands, files, window position and the Outlook
' items that follow-ups and appointments keep.
' ------------------------------------------------------------------------------
Imports System.Globalization

Public Module syFunktionen

    ''' <summary>Error messages of the helpers (imported by name only).</summary>
    Public Class syFehlermeldung
    End Class

    ''' <summary>
    ''' Returns the value of a reader or row column, or for a database null the empty value of the
    ''' requested kind: "" for text, 0 for numbers, False for flags, and the unset date
    ''' (#12:00:00 AM#, which callers test against #1/1/1900#). Without a kind, text.
    ''' </summary>
    Public Function CheckDBNull(ByVal nWert As Object, Optional ByVal nTyp As enumObjectType = enumObjectType.StrType) As Object
        If nWert IsNot Nothing AndAlso Not IsDBNull(nWert) Then Return nWert
        Select Case nTyp
            Case enumObjectType.LngType
                Return 0L
            Case enumObjectType.TYPEint
                Return 0
            Case enumObjectType.DecType
                Return 0D
            Case enumObjectType.DatType
                Return Nothing
            Case enumObjectType.BoolType
                Return False
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Writes a number for SQL text: decimal point, no thousands separators, whatever the culture
    ''' (12,5 becomes "12.5"). Text is taken as a number in the current culture where it is one.
    ''' </summary>
    Public Function StrFld(ByVal nWert As Object) As String
        If nWert Is Nothing OrElse IsDBNull(nWert) Then Return "0"
        If TypeOf nWert Is String Then
            Dim nZahl As Decimal
            If Decimal.TryParse(CStr(nWert), NumberStyles.Number, CultureInfo.CurrentCulture, nZahl) Then Return nZahl.ToString(CultureInfo.InvariantCulture)
            Return CStr(nWert)
        End If
        Return Convert.ToString(nWert, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Runs a command that returns no rows. True when it ran; otherwise the error is reported with
    ''' the table's name and False is returned. A message box is shown only while a Windows Forms
    ''' program runs its message loop; console programs get the report on the error output.
    ''' </summary>
    Public Function OleCommand(ByVal nCmd As OleDbCommand, ByVal nTabelle As String) As Boolean
        Try
            nCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Dim nText As String
            If DupKeyError(ex.Message) Then
                nText = "Satz mit diesem Schlüssel ist bereits vorhanden"
            Else
                nText = "Fehler: " & ex.Message
            End If
            nText = nText & vbNewLine & nCmd.CommandText
            If Application.MessageLoop Then
                MsgBox(nText, MsgBoxStyle.Critical, "Fehler in " & nTabelle)
            Else
                Console.Error.WriteLine("Fehler in " & nTabelle & ": " & nText)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rounds to nStellen decimals, halves away from zero (commercial rounding). The value is
    ''' rounded as a Decimal, so 2.675 gives 2.68 although the Double lies just below it.
    ''' </summary>
    Public Function MathRound(ByVal nWert As Double, ByVal nStellen As Integer) As Double
        Try
            Return CDbl(Math.Round(CDec(nWert), nStellen, MidpointRounding.AwayFromZero))
        Catch ex As OverflowException
            Return Math.Round(nWert, nStellen, MidpointRounding.AwayFromZero)
        End Try
    End Function

    ''' <summary>
    ''' True when an error text means a duplicate key: SQL Server ("Violation of PRIMARY KEY
    ''' constraint", "Cannot insert duplicate key"), Access ("duplicate values in the index") and
    ''' their German texts.
    ''' </summary>
    Public Function DupKeyError(ByVal nFehler As String) As Boolean
        If nFehler Is Nothing Then Return False
        Dim nText As String = nFehler.ToLowerInvariant()
        For Each nMuster As String In {"duplicate key", "violation of primary key", "violation of unique key",
                                       "duplicate values in the index", "doppelte werte", "doppelter schlüssel",
                                       "primary key-einschränkung", "unique key-einschränkung"}
            If nText.Contains(nMuster) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Optimistic lock before an update: True when the stored change stamp still equals the one the
    ''' caller loaded, compared to the whole second.
    ''' </summary>
    Public Function CheckAEDA(ByVal nAedaDB As Date, ByVal nAedaObjekt As Date) As Boolean
        Return nAedaDB.AddTicks(-(nAedaDB.Ticks Mod TimeSpan.TicksPerSecond)) = nAedaObjekt.AddTicks(-(nAedaObjekt.Ticks Mod TimeSpan.TicksPerSecond))
    End Function

    ''' <summary>Path on disk of a stored document path (the stored paths are used as they are).</summary>
    Public Function xFilePath(ByVal nPfad As String) As String
        Return nPfad
    End Function

    Public Function FileExists(ByVal nDatei As String) As Boolean
        Try
            Return File.Exists(nDatei)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Deletes a file; False instead of an error when that fails.</summary>
    Public Function FileDelete(ByVal nDatei As String) As Boolean
        Try
            File.Delete(nDatei)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Creates a folder if it is missing; errors are ignored.</summary>
    Public Sub CreateDirectory(ByVal nPfad As String)
        Try
            Directory.CreateDirectory(nPfad)
        Catch
        End Try
    End Sub

    ''' <summary>Replaces the characters a Windows file name must not hold with "_".</summary>
    Public Function CleanFileName(ByVal nName As String) As String
        Dim nErg As New System.Text.StringBuilder
        For Each c As Char In If(nName, "")
            If "\/:*?""<>|".IndexOf(c) >= 0 OrElse Char.IsControl(c) Then nErg.Append("_"c) Else nErg.Append(c)
        Next
        Return nErg.ToString.Trim
    End Function

    ''' <summary>
    ''' Store-relative name of a document: "\Projekt n\" (only for a project) then case number and
    ''' store id with 8 digits, type and title, e.g. "\Projekt 12\00001234_00000056_GF_Angebot".
    ''' It starts with "\" because callers write gFilePath &amp; name. With a source file the
    ''' name takes its extension; the project folder is created under gFilePath.
    ''' </summary>
    Public Function CreateFileName(ByVal nProjektnr As Long, ByVal nGFnummer As Long, ByVal nStoreid As Long,
                                   ByVal nDoktyp As String, ByVal nTitel As String, Optional ByVal nQuelle As String = "") As String
        Dim nOrdner As String = "\"
        If nProjektnr > 0 Then
            nOrdner = "\Projekt " & nProjektnr & "\"
            If gFilePath <> "" Then CreateDirectory(gFilePath & "\Projekt " & nProjektnr)
        End If
        Dim nName As String = CleanFileName(nTitel)
        If nName.Length > 100 Then nName = nName.Substring(0, 100).Trim
        nName = Format(nGFnummer, "00000000") & "_" & Format(nStoreid, "00000000") & "_" & CleanFileName(nDoktyp) & "_" & nName
        If nQuelle <> "" Then nName = nName & Path.GetExtension(nQuelle)
        Return nOrdner & nName
    End Function

    ''' <summary>
    ''' Phone number for the CTI lookup: digits only, a leading "+" as "00"; "" when there are none.
    ''' </summary>
    Public Function GetPhoneNumber(ByVal nTelefon As String) As String
        Dim nErg As New System.Text.StringBuilder
        Dim nText As String = If(nTelefon, "").Trim
        If nText.StartsWith("+") Then nErg.Append("00")
        For Each c As Char In nText
            If c >= "0"c AndAlso c <= "9"c Then nErg.Append(c)
        Next
        If nErg.ToString.Trim("0"c) = "" Then Return ""
        Return nErg.ToString
    End Function

    ''' <summary>
    ''' Start of the application after the company directory is open: the in-memory tables of a
    ''' previous company are emptied.
    ''' </summary>
    Public Sub InitApp()
        For Each nTabelle As DataTable In {gDTcodepos, gDTfldref, gDTwcd, gProjektListe, gBereichListe}
            nTabelle.Clear()
        Next
    End Sub

    ''' <summary>
    ''' Sets gMousePosX/gMousePosY to the mouse position, moved so that a window of the given size
    ''' stays inside the working area of that screen. Without a size, that of ValneRex's dialogs is
    ''' taken: a FormWindow with a pick list is 646 x 423 under Mono, the others up to 440 high.
    ''' </summary>
    Public Sub CalcWindowPos(Optional ByVal nHoehe As Integer = 440, Optional ByVal nBreite As Integer = 646)
        Dim nPos As Point = Cursor.Position
        Dim nBereich As Rectangle = Screen.FromPoint(nPos).WorkingArea
        Dim x As Integer = nPos.X
        Dim y As Integer = nPos.Y
        If x + nBreite > nBereich.Right Then x = nBereich.Right - nBreite
        If y + nHoehe > nBereich.Bottom Then y = nBereich.Bottom - nHoehe
        gMousePosX = Math.Max(x, nBereich.Left)
        gMousePosY = Math.Max(y, nBereich.Top)
    End Sub

    ''' <summary>True when a file exists and no other program holds it open.</summary>
    Public Function FileExistsExclusive(ByVal nDatei As String) As Boolean
        Try
            Using fs As New FileStream(nDatei, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Returns the name of the default printer.</summary>
    Public Sub GetPrinters(ByRef nStandard As String)
        Try
            nStandard = New Drawing.Printing.PrinterSettings().PrinterName
        Catch
            nStandard = ""
        End Try
    End Sub

    ''' <summary>Opens a document with its application ("VIEW"; "PRINT" prints it).</summary>
    Public Sub P_OpenFile(ByVal nDatei As String, ByVal nModus As String)
        Try
            Dim psi As New ProcessStartInfo(nDatei) With {.UseShellExecute = True}
            If nModus = "PRINT" Then psi.Verb = "print"
            Process.Start(psi)
        Catch ex As Exception
            MsgBox("Dokument " & nDatei & " kann nicht geöffnet werden." & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Dokument öffnen")
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the user's mail-merge rows (table MISCHEN, miUSER = gWinUser) to a Word document:
    ''' they are written to a tab-separated file in gTempPath, which becomes the document's data
    ''' source, and the document is saved. The signature and option arguments are not used here.
    ''' </summary>
    Public Sub SetDataSource(ByVal nDatei As String, ByVal nP2 As String, ByVal nUnterschrift As String, ByVal nUnterschriftFuer As String,
                             ByVal nOption As String, ByVal nP6 As String, ByVal nP7 As String, ByVal nP8 As String)
        Dim wApp As Object = Nothing
        Try
            Dim nDaten As String = Path.Combine(gTempPath, "Mischen_" & CleanFileName(gWinUser).Replace("*", "_") & ".txt")
            Using nCmd As New OleDbCommand("SELECT * FROM MISCHEN WHERE miUSER = ?", gCnn)
                nCmd.Parameters.AddWithValue("?", gWinUser)
                Using nReader As OleDbDataReader = nCmd.ExecuteReader(), nAus As New StreamWriter(nDaten, False, System.Text.Encoding.UTF8)
                    Dim nFelder(nReader.FieldCount - 1) As String
                    For i As Integer = 0 To nReader.FieldCount - 1
                        nFelder(i) = nReader.GetName(i)
                    Next
                    nAus.WriteLine(String.Join(vbTab, nFelder))
                    While nReader.Read()
                        For i As Integer = 0 To nReader.FieldCount - 1
                            nFelder(i) = CStr(CheckDBNull(nReader.GetValue(i))).Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                        Next
                        nAus.WriteLine(String.Join(vbTab, nFelder))
                    End While
                End Using
            End Using
            wApp = CreateObject("Word.Application")
            Dim wDoc As Object = wApp.Documents.Open(nDatei)
            wDoc.MailMerge.OpenDataSource(nDaten)
            wDoc.Save()
            wDoc.Close()
        Catch ex As Exception
            MsgBox("Serienbrief-Daten für " & nDatei & " können nicht gesetzt werden." & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Serienbrief")
        Finally
            If wApp IsNot Nothing Then
                Try
                    wApp.Quit()
                Catch
                End Try
            End If
        End Try
    End Sub

    ' ---- Outlook: tasks of the follow-ups and appointments of business cases ----------------
    Private Const olFolderCalendar As Integer = 9
    Private Const olTaskItem As Integer = 3

    ''' <summary>True when Outlook can be used; with nMeldung a message says when it cannot.</summary>
    Public Function CHeckOutlook(ByVal nMeldung As Boolean) As Boolean
        Try
            Return CreateObject("Outlook.Application") IsNot Nothing
        Catch ex As Exception
            If nMeldung Then MsgBox("Outlook ist nicht verfügbar." & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Outlook")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the Outlook task of a follow-up and returns its EntryID; "" when that fails.
    ''' </summary>
    Public Function CreateTaskItem(ByVal nTMNid As Long, ByVal nDatum As Date, ByVal nSubject As String, ByVal nText As String) As String
        Try
            Dim olApp As Object = CreateObject("Outlook.Application")
            Dim olTask As Object = olApp.CreateItem(olTaskItem)
            olTask.Subject = nSubject
            olTask.Body = nText
            olTask.DueDate = nDatum
            olTask.Save()
            Return CStr(olTask.EntryID)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Changes ("A") or deletes ("L") the Outlook task of a follow-up (a WIEDERVORLAGE with
    ''' TMNentryid, TMNsubject, TMNtext and TMNdatum).
    ''' </summary>
    Public Sub UpdDelTaskItem(ByVal nWV As Object, ByVal nModus As String)
        Try
            Dim olApp As Object = CreateObject("Outlook.Application")
            Dim olTask As Object = olApp.GetNamespace("MAPI").GetItemFromID(nWV.TMNentryid)
            If nModus = "A" Then
                olTask.Subject = nWV.TMNsubject
                olTask.Body = nWV.TMNtext
                olTask.DueDate = nWV.TMNdatum
                olTask.Save()
            ElseIf nModus = "L" Then
                olTask.Delete()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the Outlook appointment of a business case. The add-in marks such an appointment
    ''' with BillingInformation "*company|case number".
    ''' </summary>
    Public Sub DeleteAppointmentItem(ByVal nGFnummer As Long)
        Try
            Dim olApp As Object = CreateObject("Outlook.Application")
            Dim olItems As Object = olApp.GetNamespace("MAPI").GetDefaultFolder(olFolderCalendar).Items
            For i As Integer = olItems.Count To 1 Step -1
                Dim nTeile() As String = CStr(olItems.Item(i).BillingInformation).Split("|"c)
                If nTeile.Length = 2 AndAlso nTeile(0) = "*" & gFirma AndAlso nTeile(1) = CStr(nGFnummer) Then
                    olItems.Item(i).Delete()
                End If
            Next
        Catch
        End Try
    End Sub

End Module
