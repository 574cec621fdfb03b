' Turns Office files into PDFs and merges up to two invoice PDFs into one temporary file. Doc2Pdf
' loads a Word, Excel or Outlook file through late-bound COM automation and sends it to a named
' printer. Doc2PdfSave instead exports Word or Excel files straight to a given PDF path.
' ERdocs2pdf names an output file in gTempPath from the ER record's fields and appends the pages
' of both inputs with Vintasoft. When gCustOpt51 is "2" it hands the job to ERdocs2pdf_new, which
' does the same with PdfSharp.
Imports System.Threading
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Partial Public Class A_BO

    ''' <summary>
    ''' für Word; Excel; Outlook doc/docx xls/xlsx msg/msgx
    ''' </summary>
    ''' <param name="nFile"></param>
    ''' <returns></returns>
    ''' <remarks>in eine PDF-Datei umwandeln und weiteren Parametern</remarks>
    Private Shared Function Doc2Pdf(ByVal nFile As String, ByVal PDFprinter As String) As Boolean

        ' Declared as Object so every Office call is late-bound and resolved at run time through
        ' COM.
        Dim Word As Object
        Dim WordDoc As Object
        Dim Excel As Object
        Dim ExcelDoc As Object
        Dim Outlook As Object
        Dim OutlookMail As Object
        Dim OutlookNamespace As Object
        Dim Started As Boolean

        ' The extension tests run on the value returned by xFilePath and are case-sensitive, so a
        ' name ending ".DOC" matches no branch and nothing is printed.
        nFile = xFilePath(nFile)

        ' Word-Doc drucken
        If nFile.EndsWith(".doc") Or nFile.EndsWith(".docx") Then
            Try
                If Word Is Nothing Then
                    ' If Word cannot be started, a message is shown and False is returned before
                    ' any document is touched.
                    Word = CreateObject("Word.Application")
                    Started = False
                Else
                    Started = True
                End If
            Catch ex As Exception
                MsgBox("Word kann nicht gestartet werden", MsgBoxStyle.Critical, "PDF-Konvertierung")
                Return False
            End Try

            ' kurze Pause
            Thread.Sleep(300)
            ' Dokument öffnen und drucken

            Try
                ' If opening, printing or closing fails, Word is quit before the exception is
                ' rethrown, so the caller gets the exception rather than False.
                WordDoc = Word.Documents.Open(nFile)

                ' The printer is set on the application before PrintOut, so the output goes to
                ' PDFprinter and not to the default printer.
                Word.ActivePrinter = PDFprinter
                ' The third positional argument is Range, and 0 is wdPrintAllDocument.
                WordDoc.PrintOut(, , 0)
                ' Close(False) discards changes, so no save prompt blocks the hidden instance.
                WordDoc.Close(False)
            Catch
                Word.Quit()
                Throw
            End Try
            WordDoc = Nothing
            Word.Quit()
            Word = Nothing

        End If

        ' Excel-Workbook drucken
        If nFile.EndsWith(".xls") Or nFile.EndsWith(".xlsx") Then
            Try
                If Excel Is Nothing Then
                    Excel = CreateObject("Excel.Application")
                    Started = False
                Else
                    Started = True
                End If
            Catch ex As Exception
                MsgBox("Excel kann nicht gestartet werden", MsgBoxStyle.Critical, "PDF-Konvertierung")
                Return False
            End Try

            ' kurze Pause
            Thread.Sleep(300)

            ' Dokument öffnen und drucken
            Try
                ExcelDoc = Excel.Workbooks.Open(nFile)

                ' The fifth positional argument of Excel's PrintOut is ActivePrinter, so the
                ' printer is chosen per call instead of on the application.
                ExcelDoc.PrintOut(, , , , PDFprinter)

                ExcelDoc.Close(False)
            Catch
                Excel.Quit()
                Throw
            End Try
            ExcelDoc = Nothing
            Excel.Quit()
            Excel = Nothing

        End If

        ' Outlook-Mail drucken
        If nFile.EndsWith(".msg") Or nFile.EndsWith(".msgx") Then
            Try
                ' GetObject with no path attaches to a running Outlook, and a new instance is
                ' created only if that fails. Outlook is never quit afterwards.
                Outlook = GetObject(, "Outlook.Application")
            Catch
                Try
                    Outlook = CreateObject("Outlook.Application")
                Catch ex As Exception
                    MsgBox("Outlook kann nicht gestartet werden", MsgBoxStyle.Critical, "PDF-Konvertierung")
                    Return False
                End Try
            End Try
            ' Namespace holen
            OutlookNamespace = Outlook.GetNamespace("MAPI")
            ' The MAPI session is logged on before the .msg is loaded and logged off after
            ' printing.
            OutlookNamespace.Logon()

            ' CreateItemFromTemplate loads the .msg file as a new, unsent item.
            OutlookMail = Outlook.CreateItemFromTemplate(nFile)
            ' Schutz vor VBA-Sicherheitswarnungen
            Try
                Dim i As Long
                ' The count is read once and index 1 is removed each pass, so 3 user properties
                ' give three removals of the first item. Errors are swallowed so printing still
                ' happens.
                For i = 1 To OutlookMail.Userproperties.Count
                    OutlookMail.Userproperties.Remove(1)
                Next
            Catch ex As Exception

            End Try

            OutlookMail.PrintOut()

            ' 1 is olDiscard, so the item closes without saving.
            OutlookMail.Close(1)
            OutlookMail = Nothing
            OutlookNamespace.logoff()
            OutlookNamespace = Nothing

        End If

        ' Also reached when the extension matches none of the branches.
        Return True

    End Function


    ''' <summary>
    ''' wandel Files als PDF um und Spiecher sie
    ''' </summary>
    ''' <param name="nFile"></param>
    ''' <param name="nOutput"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Doc2PdfSave(ByVal nFile As String, ByVal nOutput As String) As Boolean

        Dim Word As Object
        Dim WordDoc As Object
        Dim Excel As Object
        Dim ExcelDoc As Object
        Dim Started As Boolean

        nFile = xFilePath(nFile)

        ' Any failure after an application has started lands in the outer Catch. It shows the
        ' exception, quits the started applications and ends with the function's default False.
        Try
            ' Word-Doc drucken
            If nFile.EndsWith(".doc") Or nFile.EndsWith(".docx") Then
                Try
                    If Word Is Nothing Then
                        Word = CreateObject("Word.Application")
                        Started = False
                    Else
                        Started = True
                    End If
                Catch ex As Exception
                    MsgBox("Word kann nicht gestartet werden", MsgBoxStyle.Critical, "PDF-Konvertierung")
                    Return False
                End Try

                ' Keeps the automation instance hidden while it exports.
                Word.Visible = False

                ' kurze Pause
                Thread.Sleep(300)

                ' Dokument öffnen und drucken
                WordDoc = Word.Documents.Open(nFile)
                Try
                    ' Switching to print layout is best effort, and a document without an active
                    ' window still exports.
                    WordDoc.ActiveWindow.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdPrintView
                Catch
                End Try

                ' Arguments are OutputFileName, PDF format and OpenAfterExport False. The
                ' fourteenth, UseISO19005_1, is True, so the output is PDF/A-1.
                WordDoc.ExportAsFixedFormat(nOutput, Microsoft.Office.Interop.Word.WdExportFormat.wdExportFormatPDF, False, , , , , , , , , , , True)

                WordDoc.Close(False)
                WordDoc = Nothing
                Word.Quit()
                Word = Nothing

            End If

            ' Excel-Workbook drucken
            If nFile.EndsWith(".xls") Or nFile.EndsWith(".xlsx") Then
                Try
                    If Excel Is Nothing Then
                        Excel = CreateObject("Excel.Application")
                        Started = False
                    Else
                        Started = True
                    End If
                Catch ex As Exception
                    MsgBox("Excel kann nicht gestartet werden", MsgBoxStyle.Critical, "PDF-Konvertierung")
                    Return False
                End Try

                Excel.Visible = False

                ' kurze Pause
                Thread.Sleep(300)

                ' Dokument öffnen und drucken
                ExcelDoc = Excel.Workbooks.Open(nFile)

                ' 0 is xlTypePDF, and the eighth argument is OpenAfterPublish, here False.
                ExcelDoc.ExportAsFixedFormat(0, nOutput, , , , , , False)

                ExcelDoc.Close(False)
                ExcelDoc = Nothing
                Excel.Quit()
                Excel = Nothing

            End If

            ' Reached only if the matching branch ran without an exception. Unmatched extensions
            ' also return True.
            Return True

        Catch ex As Exception
            MsgBox("Fehler beim Speichern als PDF." & vbNewLine & ex.ToString,
                           MsgBoxStyle.Critical,
                           "Dokument als PDF speichern")
            If Word IsNot Nothing Then Word.Quit()
            If Excel IsNot Nothing Then Excel.Quit()
        End Try

    End Function


    ''' <summary>
    ''' bereitet die Dateien für die Faktura
    ''' </summary>
    ''' <param name="nER"></param>
    ''' <param name="nFile1"></param>
    ''' <param name="nFile2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ERdocs2pdf(ByVal nER As ER, ByVal nFile1 As String, ByVal nFile2 As String) As String

        ' The PdfSharp variant skips files that do not exist and returns an empty string on
        ' failure. This path returns a single space.
        If gCustOpt51 = "2" Then Return ERdocs2pdf_new(nER, nFile1, nFile2)


        Try
            Dim pFile As String
            ' With ERprojektlfd 1234567, ERwvnr 2 and ERposnr 5, the name is "ER 123-4567
            ' (2-5).pdf". With ERwvnr 0 it is "ER 123-4567 (5).pdf".
            pFile = gTempPath & "\ER " & Format(nER.ERprojektlfd, "000-0000") & " "
            If nER.ERwvnr <> 0 Then
                pFile &= "(" & nER.ERwvnr & "-" & nER.ERposnr & ").pdf"
            Else
                pFile &= "(" & nER.ERposnr & ").pdf"
            End If

            ' FileMode.Create replaces any earlier file with the same name, and the document is
            ' written as PDF version 1.6.
            Dim aDoc As New Vintasoft.Imaging.Pdf.PdfDocument(pFile,
                                                              IO.FileMode.Create,
                                                              New Vintasoft.Imaging.Pdf.PdfFormat("1.6",
                                                                                                  True,
                                                                                                  True))
            Dim oDoc As Vintasoft.Imaging.Pdf.PdfDocument = Nothing

            Try
                ' Len returns 0 for Nothing as well as "", so a missing input is simply skipped.
                If Len(nFile1) > 0 Then
                    oDoc = New Vintasoft.Imaging.Pdf.PdfDocument(nFile1, True)
                    ' Pages are copied into aDoc before the source document is disposed.
                    aDoc.Pages.AddRange(oDoc.Pages.ToArray())
                    oDoc.Dispose()
                End If

                If Len(nFile2) > 0 Then
                    oDoc = New Vintasoft.Imaging.Pdf.PdfDocument(nFile2, True)
                    aDoc.Pages.AddRange(oDoc.Pages.ToArray())
                    oDoc.Dispose()
                End If

                aDoc.SaveChanges()
            Catch
                ' Both documents are released before the exception is rethrown to the outer
                ' handler, which shows the message box.
                If oDoc IsNot Nothing Then oDoc.Dispose()
                aDoc.Dispose()
                Throw
            End Try
            aDoc.Dispose()

            Return pFile

        Catch ex As Exception
            MsgBox("Fehler in Aufbereitung für Rechnung " & Format(nER.ERprojektlfd, "000-0000"),
                   MsgBoxStyle.OkCancel,
                   "PDF-Erstellung")
        End Try

        ' On any failure a single space is returned instead of the path.
        Return " "

    End Function


    Public Shared Function ERdocs2pdf_new(nER As ER, nFile1 As String, nFile2 As String) As String
        Try
            ' Uses the same naming scheme as ERdocs2pdf, joined to gTempPath with Path.Combine.
            Dim pFile As String = IO.Path.Combine(gTempPath, "ER " & Format(nER.ERprojektlfd, "000-0000") & " ")
            If nER.ERwvnr <> 0 Then
                pFile &= "(" & nER.ERwvnr & "-" & nER.ERposnr & ").pdf"
            Else
                pFile &= "(" & nER.ERposnr & ").pdf"
            End If

            Dim outputPdf As New PdfSharp.Pdf.PdfDocument()

            ' Each input is handled in order, so pages of nFile1 come before those of nFile2.
            ' Nothing, empty or nonexistent paths are skipped silently.
            For Each pdfFile In {nFile1, nFile2}
                If Not String.IsNullOrEmpty(pdfFile) AndAlso IO.File.Exists(pdfFile) Then
                    ' PdfSharp only allows pages to be added to another document when their source
                    ' is opened in Import mode.
                    Using pdfDoc = PdfSharp.Pdf.IO.PdfReader.Open(pdfFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                        For j As Integer = 0 To pdfDoc.PageCount - 1
                            Dim page = pdfDoc.Pages(j)
                            outputPdf.AddPage(page)
                        Next
                    End Using
                End If
            Next

            ' If neither input gave any pages, no file is written and an empty string is returned.
            If Not outputPdf.PageCount > 0 Then
                Return String.Empty
            End If

            outputPdf.Save(pFile)
            outputPdf.Close()

            Return pFile
        Catch ex As Exception
            MsgBox("Fehler in Aufbereitung für Rechnung " & Format(nER.ERprojektlfd, "000-0000") & vbCrLf & ex.Message,
                   MsgBoxStyle.OkCancel,
                   "PDF-Erstellung")
            ' Errors also return an empty string, so the caller sees the same result as for no
            ' input. Only the message box tells the two apart.
            Return String.Empty
        End Try
    End Function


End Class
