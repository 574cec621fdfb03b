' Builds one e-mail attachment entry for a stored document, converting it to PDF when that is
' asked for, and appends the entry to the caller's list. GFdok2Mail reads the SYSTORE record, then
' takes one of three paths. It can attach the stored file as it is, convert a Word or Excel file
' through Doc2PdfSave, or, for .msg/.msgx files with PDF requested, print through the PDF printer
' chosen by gUSRpdf ("pd2", "pdf", "bio" or "bull"). A printing route then waits for the output in
' the user's temp folder. The printing routes switch the Windows default printer through
' WScript.Network and set it back to Pr when they finish. At most one entry is added per call.
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Diagnostics

Partial Public Class A_BO

    ''' <summary>
    ''' nATT is both input and output: entries are appended to the list passed in, and that same
    ''' list is returned at the end, so callers can gather attachments over several calls. nFile,
    ''' when not empty, replaces the base name of a generated PDF and the title of its entry.
    ''' nFormat only matters when it equals "PDF" exactly.
    ''' </summary>
    Public Shared Function GFdok2Mail(ByVal nStoreid As Long, ByVal nFormat As String, ByVal nATT As System.Collections.ArrayList, Optional ByVal nOutlook As Boolean = True, Optional ByVal nFile As String = "") As System.Collections.ArrayList

        Dim gSYSTORE As New SYSTORE
        ' Pr is filled by GetPrinters and is the name that each printing route, and the outer
        ' Catch, passes back to SetDefaultPrinter when it is done.
        Dim Pr As String
        Dim pdfFile As String
        Dim objPDFCreator As Object
        ' Ends the wait loops of the "pdf" route; it is set True by a Cancel answer, by a finished
        ' conversion, or before the PDFCreator object is closed.
        Dim cApp_Active As Boolean

        ' With nOutlook True and CHeckOutlook reporting no usable Outlook, the list goes back
        ' untouched before any record is read.
        If nOutlook Then
            If Not GCON.syFunktionen.CHeckOutlook(False) Then Return nATT
        End If

        Try
            Dim objWshNetwork
            objWshNetwork = CreateObject("WScript.Network")
            GCON.syFunktionen.GetPrinters(Pr)

            ' Read_SYSTORE replaces the empty instance created above; if no record is found, Exit
            ' Try skips to the Return with nothing added.
            gSYSTORE = gSYSTORE.Read_SYSTORE(nStoreid)

            If gSYSTORE Is Nothing Then
                Exit Try
            End If

            ''- Umwandlung ist hier nicht unterstützt ...
            If (nFormat = "PDF") And ((gSYSTORE.STfilename.EndsWith(".doc")) Or (gSYSTORE.STfilename.EndsWith(".docx")) Or (gSYSTORE.STfilename.EndsWith(".xls")) Or (gSYSTORE.STfilename.EndsWith(".xlsx")) Or (gSYSTORE.STfilename.EndsWith(".msg")) Or (gSYSTORE.STfilename.EndsWith(".msgx"))) Then
            Else
                ' Reached when nFormat is not "PDF" or the name does not end in one of the six
                ' lower-case extensions. EndsWith is case-sensitive, so "X.DOC" also lands here.
                ' The stored file is then attached unchanged.
                Dim gSYSTORE_mail As New SYSTORE
                gSYSTORE_mail.STstoreid = -1
                gSYSTORE_mail.STtitel = gSYSTORE.STtitel
                gSYSTORE_mail.STdescription = gSYSTORE.STdescription
                ' Both path fields point at the stored file under gFilePath. Every entry this
                ' function builds gets STstoreid -1.
                gSYSTORE_mail.STfileorig = GCON.syFunktionen.xFilePath(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename)
                gSYSTORE_mail.STfilename = GCON.syFunktionen.xFilePath(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename)
                nATT.Add(gSYSTORE_mail)
                ' Skips all conversion code and the PDFCreator cleanup and goes straight to Return
                ' nATT.
                Exit Try
            End If


            '' - get here only if type is doc, but export dest. is PDF
            If (nFormat = "PDF") And ((gSYSTORE.STfilename.EndsWith(".doc")) Or (gSYSTORE.STfilename.EndsWith(".docx")) Or (gSYSTORE.STfilename.EndsWith(".xls")) Or (gSYSTORE.STfilename.EndsWith(".xlsx"))) Then
                ' Past the first test, PDF was requested and the name has one of the six
                ' extensions. This test leaves out .msg and .msgx, so Word and Excel files go
                ' through Doc2PdfSave here, and only .msg/.msgx files reach the printer routes in
                ' the Else branch.
                Dim Filename As String
                Dim DocPos As Long
                Dim DocExt As Long
                If Not nFile = "" Then
                    Filename = nFile
                Else
                    ' DocExt is the extension length. The Substring keeps the text after the last
                    ' backslash minus the extension, still ending in the dot. For
                    ' "abc\report.docx", LastIndexOf("\") is 3 and DocExt is 4, so Substring(4, 15
                    ' - 3 - 4 - 1) gives "report.". Without a backslash the start is 0 and the
                    ' formula still works.
                    DocPos = gSYSTORE.STfilename.LastIndexOf(".") + 1
                    DocExt = gSYSTORE.STfilename.Substring(DocPos).Length
                    Filename = gSYSTORE.STfilename.Substring((gSYSTORE.STfilename.LastIndexOf("\") + 1), (gSYSTORE.STfilename.Length - gSYSTORE.STfilename.LastIndexOf("\") - DocExt - 1))
                    ' Strips the trailing dot left by the Substring, plus any further ones, so
                    ' "report." becomes "report".
                    Do While Filename.EndsWith(".")
                        Filename = Filename.Substring(0, Filename.Length - 1)
                    Loop
                End If
                ' A name given in nFile is used as it is, so nFile "Offer." yields "Offer..pdf".
                ' The next line turns that into "offer.pdf", lowercasing the whole path along with
                ' it.
                pdfFile = GCON.syKonstanten.gUserApplPath & "\temp\" & Filename & ".pdf"
                If pdfFile.ToLower.EndsWith("..pdf") Then pdfFile = pdfFile.ToLower.Replace("..pdf", ".pdf")
                ' Deleting an older PDF of the same name first means the file used afterwards
                ' comes from this conversion; File.Delete does not fail when the file is absent.
                File.Delete(pdfFile)
                ' If Doc2PdfSave reports failure, Exit Try returns the list without an entry.
                If Not Doc2PdfSave(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename, pdfFile) Then
                    Exit Try
                End If

                ' The title becomes nFile when one is given, otherwise it keeps the stored title;
                ' both path fields point at the generated PDF.
                Dim gSYSTORE_mail As New SYSTORE
                gSYSTORE_mail.STstoreid = -1
                gSYSTORE_mail.STtitel = gSYSTORE.STtitel
                If Not nFile = "" Then
                    gSYSTORE_mail.STtitel = nFile
                End If
                gSYSTORE_mail.STdescription = gSYSTORE.STdescription
                gSYSTORE_mail.STfileorig = pdfFile
                gSYSTORE_mail.STfilename = pdfFile
                nATT.Add(gSYSTORE_mail)

            Else
                ' PDFCreator 2.x route through its JobQueue COM object: print with Doc2Pdf, wait
                ' for the job, then convert it into pdfFile.
                If GCON.syKonstanten.gUSRpdf = "pd2" Then
                    Try
                        Try
                            objPDFCreator = CreateObject("PDFcreator.JobQueue")
                        Catch ex As Exception
                            ' A missing COM class shows this message and jumps to Ende, which
                            ' returns the list without an entry; the default printer has not been
                            ' changed yet.
                            MsgBox("Fehler beim Laden von PDFCreator 2.x - wurde der Druckertreiber installiert?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "PDF-Versand")
                            GoTo Ende
                        End Try

                        ' From here on, each exit from this block, including its Catch, sets the
                        ' default printer back to Pr.
                        objWshNetwork.SetDefaultPrinter("PDFCreator")


                        ' now start the PDFCreator (if necessary):
                        objPDFCreator.Initialize()

                        Dim Filename As String
                        Dim DocPos As Long
                        Dim DocExt As Long
                        If Not nFile = "" Then
                            Filename = nFile
                        Else
                            DocPos = gSYSTORE.STfilename.LastIndexOf(".") + 1
                            DocExt = gSYSTORE.STfilename.Substring(DocPos).Length
                            Filename = gSYSTORE.STfilename.Substring((gSYSTORE.STfilename.LastIndexOf("\") + 1), (gSYSTORE.STfilename.Length - gSYSTORE.STfilename.LastIndexOf("\") - DocExt - 1))
                            Do While Filename.EndsWith(".")
                                Filename = Filename.Substring(0, Filename.Length - 1)
                            Loop
                        End If

                        pdfFile = GCON.syKonstanten.gUserApplPath & "\temp\" & Filename & ".pdf"
                        If pdfFile.ToLower.EndsWith("..pdf") Then pdfFile = pdfFile.ToLower.Replace("..pdf", ".pdf")
                        File.Delete(pdfFile)

                        ' Doc2Pdf is given the stored file and the printer name "PDFCreator". On
                        ' failure the queue is released and Exit Function leaves at once.
                        If Not Doc2Pdf(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename, "PDFCreator") Then
                            objPDFCreator.ReleaseCom()
                            objWshNetwork.SetDefaultPrinter(Pr)
                            Exit Function
                        End If


                        Dim objNJ As Object
                        ' WaitForJob(20) gives the print job up to 20 seconds to reach the queue
                        ' before the route gives up.
                        If Not objPDFCreator.WaitForJob(20) Then
                            MsgBox("Abbruch: PDF-Konvertierung nach 20 Sekunden noch nicht abgeschlossen.")
                            ' PDFCreator freigeben und Standarddrucker 
                            ' wiederherstellen:
                            objPDFCreator.ReleaseCom()
                            objWshNetwork.SetDefaultPrinter(Pr)
                            Exit Function
                        End If
                        ' convert to PDF:

                        ' get the next job from queue and set it to a new object
                        objNJ = objPDFCreator.NextJob()

                        ' set JobGuid
                        objNJ.SetProfileByGuid("DefaultGuid")

                        ' do the convertion und write to the file
                        objNJ.ConvertTo(pdfFile)

                        ' now save all temporary data and free the PDFCreator
                        ' so that other users can get access via terminalserver.

                        If Not objNJ.IsFinished Or Not objNJ.IsSuccessful Then
                            ' hier wurde nichts gemacht
                            MsgBox("Abbruch: PDF-Konvertierung fehlgeschlagen.")
                            ' Reached when the job did not finish or did not succeed; no entry is
                            ' added.
                            objPDFCreator.ReleaseCom()
                            objWshNetwork.SetDefaultPrinter(Pr)
                            Exit Function
                        End If

                        ' Only a successful conversion gets here; the printer is restored before
                        ' the entry for pdfFile is appended and the queue released.
                        objWshNetwork.SetDefaultPrinter(Pr)

                        Dim gSYSTORE_mail As New SYSTORE
                        gSYSTORE_mail.STstoreid = -1
                        gSYSTORE_mail.STtitel = gSYSTORE.STtitel
                        If Not nFile = "" Then
                            gSYSTORE_mail.STtitel = nFile
                        End If
                        gSYSTORE_mail.STdescription = gSYSTORE.STdescription
                        gSYSTORE_mail.STfileorig = pdfFile
                        gSYSTORE_mail.STfilename = pdfFile
                        nATT.Add(gSYSTORE_mail)
                        objPDFCreator.ReleaseCom()

                    Catch ex As Exception
                        ' An exception in this route only restores the printer. No entry is added,
                        ' no message is shown, and execution passes the remaining gUSRpdf tests to
                        ' Ende.
                        objWshNetwork.SetDefaultPrinter(Pr)
                    End Try

                End If

                ' PDFCreator 1.x route: autosave options tell the printer where to write, and the
                ' code then polls the COM object until it reports the output file.
                If GCON.syKonstanten.gUSRpdf = "pdf" Then
                    If objPDFCreator Is Nothing Then
                        Try
                            objPDFCreator = CreateObject("PDFCreator.clsPDFCreator")
                        Catch ex As Exception
                            MsgBox("Fehler beim Laden von PDFCreator - wurde der Druckertreiber installiert?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "PDF-Versand")
                            GoTo Ende
                        End Try
                    End If
                    objWshNetwork.SetDefaultPrinter("PDFCreator")

                    Dim Filename As String

                    If Not nFile = "" Then
                        Filename = nFile
                    Else
                        Dim DocPos As Long
                        Dim DocExt As Long

                        DocPos = gSYSTORE.STfilename.LastIndexOf(".") + 1
                        DocExt = gSYSTORE.STfilename.Substring(DocPos).Length
                        Filename = gSYSTORE.STfilename.Substring((gSYSTORE.STfilename.LastIndexOf("\") + 1), (gSYSTORE.STfilename.Length - gSYSTORE.STfilename.LastIndexOf("\") - DocExt - 1))
                        Do While Filename.EndsWith(".")
                            Filename = Filename.Substring(0, Filename.Length - 1)
                        Loop
                    End If

                    ' Filename carries the ".pdf" suffix itself here because it is handed to
                    ' PDFCreator as AutosaveFilename.
                    Filename &= ".pdf"

                    '''''''''''''''''''' PDF-Ausdruck wird generiert

                    objPDFCreator.cStart("/NoProcessingAtStartup", True)
                    ' A fixed autosave name and directory let PDFCreator write without a save
                    ' dialog; the directory is the same temp folder used to build pdfFile below.
                    objPDFCreator.cClearCache()
                    objPDFCreator.cPrinterStop = False
                    objPDFCreator.cOption("UseAutosave") = 1
                    objPDFCreator.cOption("AutosaveFilename") = Filename
                    objPDFCreator.cOption("UseAutosaveDirectory") = 1
                    objPDFCreator.cOption("AutosaveDirectory") = GCON.syKonstanten.gUserApplPath & "\temp"

                    cApp_Active = False

                    Dim cWasErstellt As Boolean = False
                    Dim cAbbruch As Boolean = False

                    ' Reset so that the loop below only sees the flag set by this print job.
                    objPDFCreator.cIsConverted = False
                    'do some events and wait briefly
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(100)

                    ' pdfFile is only a first value here; it is replaced by cOutputFilename once
                    ' PDFCreator reports the conversion.
                    pdfFile = GCON.syKonstanten.gUserApplPath & "\temp\" & Filename
                    If pdfFile.ToLower.EndsWith("..pdf") Then pdfFile = pdfFile.ToLower.Replace("..pdf", ".pdf")
                    File.Delete(pdfFile)

                    ' On a failed print, PDFCreator is closed and released, the printer restored,
                    ' and the function left directly.
                    If Not Doc2Pdf(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename, "PDFCreator") Then
                        objPDFCreator.cClose()
                        Marshal.ReleaseComObject(objPDFCreator)
                        cApp_Active = True
                        GC.Collect()
                        objWshNetwork.SetDefaultPrinter(Pr)
                        Exit Function
                    End If

                    ' m counts 100 ms sleeps and mm counts Retry answers; m starts at 0 because VB
                    ' initialises Long locals.
                    Dim m As Long
                    Dim mm As Long = 0


                    ' Polls every 100 ms while PDFCreator reports neither an output name nor a
                    ' finished conversion. At m = 100, about 10 seconds, the user picks Retry or
                    ' Cancel. The shown time is (mm + 1) * m / 10, so the first prompt says 10
                    ' seconds and the one after a Retry says 20.
                    Do While (objPDFCreator.cOutputFilename = "") And (objPDFCreator.cIsConverted = False) And (Not cApp_Active)
                        'do some events and wait briefly
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(100)
                        m = m + 1
                        If m = 100 Then
                            GCON.syKonstanten.rC = MessageBox.Show("PDF-Konvertierung nach " & CStr(((mm + 1) * m) / 10) & " Sekunden noch nicht abgeschlossen ...", "Warten auf PDFCreator (isCreated)", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
                            If GCON.syKonstanten.rC = vbCancel Then
                                ' Cancel sets both flags, which ends this loop and the next one
                                ' and leads to the abort branch below.
                                cApp_Active = True
                                cAbbruch = True
                            Else
                                m = 0
                                mm = mm + 1
                            End If
                        End If
                    Loop

                    ' The file counts as made only when both the output name and the converted
                    ' flag are set; pdfFile then takes the name PDFCreator actually used.
                    If (objPDFCreator.cOutputFilename <> "") And (objPDFCreator.cIsConverted = True) Then
                        pdfFile = objPDFCreator.cOutputFilename
                        cWasErstellt = True
                    End If

                    ' If the file was found, this loop ends on its first pass. Otherwise nothing
                    ' inside reads PDFCreator again, so it prompts every 100 sleeps until Cancel.
                    ' m and mm carry over from the first loop, so the first prompt here can come
                    ' sooner.
                    Do While Not cApp_Active
                        If cWasErstellt Then
                            cApp_Active = True
                        End If
                        If Not cWasErstellt Then
                            'do some events and wait briefly
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                            m = m + 1
                            If m = 100 Then
                                GCON.syKonstanten.rC = MessageBox.Show("PDF-Konvertierung nach " & CStr(((mm + 1) * m) / 10) & " Sekunden noch nicht abgeschlossen ...", "Warten auf PDFCreator (eReady)", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
                                If GCON.syKonstanten.rC = vbCancel Then
                                    cApp_Active = True
                                    cAbbruch = True
                                Else
                                    m = 0
                                    mm = mm + 1
                                End If
                            End If
                        End If
                    Loop

                    ''' Wenn bis hier noch nicht erstellt, geht nichts mehr ...
                    If cAbbruch Then
                        ' Abort path: PDFCreator is closed, released and set to Nothing here, and
                        ' Exit Try skips the later cleanup block.
                        objPDFCreator.cClose()
                        Marshal.ReleaseComObject(objPDFCreator)
                        cApp_Active = True
                        objPDFCreator = Nothing
                        GC.Collect()
                        objWshNetwork.SetDefaultPrinter(Pr)
                        Exit Try
                    End If

                    objWshNetwork.SetDefaultPrinter(Pr)

                    Dim gSYSTORE_mail As New SYSTORE
                    gSYSTORE_mail.STstoreid = -1
                    gSYSTORE_mail.STtitel = gSYSTORE.STtitel
                    If Not nFile = "" Then
                        gSYSTORE_mail.STtitel = nFile
                    End If
                    gSYSTORE_mail.STdescription = gSYSTORE.STdescription
                    gSYSTORE_mail.STfileorig = pdfFile
                    gSYSTORE_mail.STfilename = pdfFile
                    nATT.Add(gSYSTORE_mail)
                End If

                ' bioPDF or Bullzip route: a settings object writes a settings file for the next
                ' print, then the code waits for that file to vanish and for the PDF to become
                ' available.
                If GCON.syKonstanten.gUSRpdf = "bio" Or GCON.syKonstanten.gUSRpdf = "bull" Then
                    Try
                        Dim DocPos As Long
                        Dim DocExt As Long

                        ' No dot stripping here: the Substring already ends in the dot, so
                        ' "report." & "pdf" gives "report.pdf", while nFile gets ".pdf" added. The
                        ' Output value set below is built the same way, so both paths match.
                        If Not nFile = "" Then
                            pdfFile = GCON.syKonstanten.gUserApplPath & "\temp\" & nFile & ".pdf"
                        Else
                            DocPos = gSYSTORE.STfilename.LastIndexOf(".") + 1
                            DocExt = gSYSTORE.STfilename.Substring(DocPos).Length
                            pdfFile = GCON.syKonstanten.gUserApplPath & "\temp\" & gSYSTORE.STfilename.Substring((gSYSTORE.STfilename.LastIndexOf("\") + 1), (gSYSTORE.STfilename.Length - gSYSTORE.STfilename.LastIndexOf("\") - DocExt - 1)) & "pdf"
                        End If

                        File.Delete(pdfFile)

                        Dim bPrinter As String
                        Dim settingsDOC

                        Try
                            ' Which COM class is created depends on gUSRpdf; a failure jumps to
                            ' Ende before the default printer is touched.
                            If GCON.syKonstanten.gUSRpdf = "bio" Then settingsDOC = CreateObject("bioPDF.PDFPrinterSettings")
                            If GCON.syKonstanten.gUSRpdf = "bull" Then settingsDOC = CreateObject("Bullzip.PDFSettings")
                        Catch ex As Exception
                            MsgBox("Fehler beim Laden des PDF-Druckers!" & vbCrLf & "Wurde der Druckertreiber installiert?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "PDF-Versand")
                            GoTo Ende
                        End Try
                        If GCON.syKonstanten.gUSRpdf = "bio" Then
                            ' The same printer name is used for the default-printer check and for
                            ' Doc2Pdf.
                            bPrinter = settingsDOC.GetPrinterName
                        Else
                            bPrinter = "Bullzip PDF Printer"
                        End If


                        If Not nFile = "" Then
                            settingsDOC.SetValue("Output", GCON.syKonstanten.gUserApplPath & "\temp\" & nFile & ".pdf")
                        Else
                            settingsDOC.SetValue("Output", GCON.syKonstanten.gUserApplPath & "\temp\" & gSYSTORE.STfilename.Substring((gSYSTORE.STfilename.LastIndexOf("\") + 1), (gSYSTORE.STfilename.Length - gSYSTORE.STfilename.LastIndexOf("\") - DocExt - 1)) & "pdf")
                        End If

                        ' Werte anpassen und ins Register übertragen
                        settingsDOC.SetValue("ConfirmOverwrite", "no")
                        ' These values turn off the save dialog, settings dialog, overwrite prompt
                        ' and viewer, so output goes straight to the Output path;
                        ' WriteSettings(True) stores them before printing.
                        settingsDOC.SetValue("ShowSaveAS", "never")
                        settingsDOC.SetValue("ShowSettings", "never")
                        settingsDOC.SetValue("ShowPDF", "no")
                        settingsDOC.SetValue("RememberLastFileName", "no")
                        settingsDOC.SetValue("RememberLastFolderName", "no")
                        settingsDOC.WriteSettings(True)

do1:
                        ' The default printer is set again on each Retry, and DoEvents with a 300
                        ' ms pause gives Windows time to apply it before the check.
                        objWshNetwork.SetDefaultPrinter(bPrinter)
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(300)

                        ' Standarddrucker kontrollieren
                        Dim StandardPrinter As New PrinterSettings
                        ' A new PrinterSettings starts on the Windows default printer, so its
                        ' PrinterName shows whether the switch took effect.
                        Trace.WriteLine(StandardPrinter.PrinterName & ", isDefault=" & StandardPrinter.IsDefaultPrinter)

                        ' Retry goes back to do1; Cancel leaves this route's Try with no entry
                        ' added.
                        If Not StandardPrinter.PrinterName = bPrinter Then
                            If (MsgBox("Standarddrucker konnte nicht gesetzt werden", MsgBoxStyle.RetryCancel, "cmdPDFsend") = MsgBoxResult.Retry) Then
                                GoTo do1
                            Else
                                Exit Try
                            End If
                        End If

                        ' Both wait loops below share m and mm, so the 10-second prompt and its
                        ' elapsed time continue across them.
                        Dim m As Long = 0
                        Dim mm As Long = 0

                        If Not Doc2Pdf(GCON.syKonstanten.gFilePath & gSYSTORE.STfilename, bPrinter) Then
                            objWshNetwork.SetDefaultPrinter(Pr)
                            Exit Try
                        End If
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(200)

                        Dim bioFP As String
                        If GCON.syKonstanten.gUSRpdf = "bio" Then
                            ' The settings file path is queried with a different method for each
                            ' product; the next loop watches that path.
                            bioFP = settingsDOC.GetSettingsFileName(True)
                        Else
                            bioFP = settingsDOC.GetSettingsFilePath(True)
                        End If

                        Trace.WriteLine("RunOnce = " & bioFP)
                        ' Dir returns an empty string once the settings file is gone. Until then
                        ' the code waits in 100 ms steps, taking the file's removal as the sign
                        ' that the printer took the job. Cancel restores the printer and leaves
                        ' with no entry.
                        Do While (Dir(bioFP, FileAttribute.Normal) <> "")
                            'do some events and wait briefly
                            Trace.WriteLine("RunOnce - warten ")
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                            m = m + 1
                            If m = 100 Then
                                GCON.syKonstanten.rC = MessageBox.Show("PDF-Konvertierung nach " & CStr(((mm + 1) * m) / 10) & " Sekunden noch nicht abgeschlossen ...", "Warten auf bioPDF", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
                                If GCON.syKonstanten.rC = vbCancel Then
                                    objWshNetwork.SetDefaultPrinter(Pr)
                                    Exit Try
                                Else
                                    m = 0
                                    mm = mm + 1
                                End If
                            End If
                        Loop

                        Application.DoEvents()
                        System.Threading.Thread.Sleep(200)

                        ' Then it waits until FileExistsExclusive reports the PDF at pdfFile, with
                        ' the same Retry/Cancel prompt every 100 sleeps.
                        Do While Not GCON.syFunktionen.FileExistsExclusive(pdfFile)
                            'do some events and wait briefly
                            Trace.WriteLine("FileExist - warten ")
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                            m = m + 1

                            If m = 100 Then
                                GCON.syKonstanten.rC = MessageBox.Show("PDF-Konvertierung nach " & CStr(((mm + 1) * m) / 10) & " Sekunden noch nicht abgeschlossen ...", "Warten auf bioPDF", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
                                If GCON.syKonstanten.rC = vbCancel Then
                                    objWshNetwork.SetDefaultPrinter(Pr)
                                    Exit Try
                                Else
                                    m = 0
                                    mm = mm + 1
                                End If
                            End If
                        Loop

                        ' Standarddrucker wiederherstellen:
                        objWshNetwork.SetDefaultPrinter(Pr)

                        Dim gSYSTORE_mail As New SYSTORE
                        gSYSTORE_mail.STstoreid = -1
                        gSYSTORE_mail.STtitel = gSYSTORE.STtitel
                        If Not nFile = "" Then
                            gSYSTORE_mail.STtitel = nFile
                        End If
                        gSYSTORE_mail.STdescription = gSYSTORE.STdescription
                        gSYSTORE_mail.STfileorig = pdfFile
                        gSYSTORE_mail.STfilename = pdfFile
                        nATT.Add(gSYSTORE_mail)
                        Try
                            ' Releasing the settings object has its own empty Catch, so a failure
                            ' there cannot reach the outer Catch after the entry was added.
                            Marshal.ReleaseComObject(settingsDOC)
                            GC.Collect()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' Any other error in this route is shown in full and the printer restored
                        ' before Exit Try leaves the route.
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: bioPDF")
                        objWshNetwork.SetDefaultPrinter(Pr)
                        Exit Try
                    End Try
                End If
            End If

            ' Final cleanup for the PDFCreator 1.x route after a normal finish. It also runs for
            ' Word/Excel files converted by Doc2PdfSave when gUSRpdf is "pdf"; objPDFCreator is
            ' then Nothing, and the empty Catch absorbs the failed call.
            If GCON.syKonstanten.gUSRpdf = "pdf" Then

                Try

                    cApp_Active = True
                    objPDFCreator.cClose()
                    Marshal.ReleaseComObject(objPDFCreator)
                    GC.Collect()
                Catch ex As Exception

                End Try


            End If
' Target of the GoTo jumps taken when a PDF printer's COM class cannot be created; Exit Try leads
' on to Return nATT.
Ende:
            Exit Try
        Catch ex As Exception
            ' Unexpected errors end here, and any entry already added stays in nATT.
            ' The default printer is set back to Pr in case a route had switched it.
            Try
                ' objWshNetwork is declared inside the Try and is out of scope here, so a new
                ' WScript.Network object is created. The inner Try keeps a failed restore from
                ' hiding the original error.
                If Pr <> "" Then CreateObject("WScript.Network").SetDefaultPrinter(Pr)
            Catch exPr As Exception

            End Try
            ' Shows the full exception text; the list is then returned as it stands.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Dokumentbereitstellung")
        End Try
        Return nATT

    End Function

End Class
