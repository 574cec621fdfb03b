' Reads address records to expose a few fields, and on the ELO side turns an incoming-invoice
' position (ER) and its linked ER_ELO record into XML spool and update files in the folder
' configured in Programmoptionen.PARELO.x1. Approval can first convert a stored Word check sheet
' to PDF and describe it in an attachment XML, then write index updates, and finally save the
' record with status "2". Cancel and running each write a one-index status update and move the
' record to status "9" or back to "1". All writers share the same ISO-8859-1 settings, the
' test-folder rename and the helper that writes one index element.
Imports System.Xml
Imports GCON
Imports GCON.syKonstanten

''' <summary>
''' Copies number, Sube and Zuskennz of one address; when the address cannot be read, the fields
''' keep their defaults (0 and Nothing).
''' </summary>
Public Class Adresse_lesen
    Public aaAdnr As Long
    Public aaSube As String
    Public aaZuskennz As String
    Sub New(nADNR As Long)
        Dim ba As New ADRESSE
        ' Read_ADRESSE returns the record as a new object, so the instance created above only
        ' serves to make the call.
        ba = ba.Read_ADRESSE(nADNR, False)
        If ba Is Nothing Then
            Exit Sub
        End If
        aaAdnr = ba.ADadnr
        aaSube = ba.ADsube
        aaZuskennz = ba.ADzuskennz
    End Sub
End Class
''' <summary>
''' Builds display strings for private and company phone numbers plus the e-mail address of one
''' address record.
''' </summary>
Public Class Telefon_aufbereitet
    Public aaEmail As String
    Public aaTelefon As String
    Public aaTelefonFirma As String
    Sub New(nADNR As Long)
        Dim ba As New ADRESSE
        Dim zw As New ADRESSE
        Dim bt As New CODE_POS
        Dim zt As New CODE_POS
        Dim nant(8) As String
        Dim i, l2 As Integer
        Dim nk As Boolean = False

        ba = ba.Read_ADRESSE(nADNR, False)
        If ba Is Nothing Then
            Exit Sub
        End If
        If ba.ADadtype = "F" Then
            nk = True
        End If
        aaEmail = ba.ADemail
        ' Landline and mobile are joined with " | " when both are present, e.g. ADtelp " 0711 "
        ' and ADmobil1 "0170" give "0711 | 0170". A missing landline falls back to the mobile
        ' alone. Trim and Len treat Nothing as empty, so a Nothing mobile appends nothing.
        aaTelefon = Trim(ba.ADtelp)
        If aaTelefon = "" Then
            aaTelefon = Trim(ba.ADmobil1)
        Else
            If Len(ba.ADmobil1) > 0 Then
                aaTelefon += " | " & Trim(ba.ADmobil1)
            End If
        End If
        ' Same joining rule for the company number, using the second mobile field.
        aaTelefonFirma = Trim(ba.ADtelf)
        If aaTelefonFirma = "" Then
            aaTelefonFirma = Trim(ba.ADmobil2)
        Else
            If Len(ba.ADmobil2) > 0 Then
                aaTelefonFirma += " | " & Trim(ba.ADmobil2)
            End If
        End If
    End Sub
End Class
''' <summary>
''' Alle Funktionenn für den Zugriff auf den ELO-Server (DMS)
'''  ERtoELOapprove()
'''  ERtoELOcancel()
'''  ERtoELOrunning()
'''  WriteELOindex()
''' </summary>
Public Class ELO
    ''' <summary>
    ''' Writes a PDF of a Word check sheet with its attachment spool XML, optionally the approval
    ''' update files, and then marks the stored record as approved.
    ''' </summary>
    Public Shared Function ERtoELOapprove(nER As ER, nELO As ER_ELO, AllData As Boolean) As Boolean
        ' Log line prefix APP matches CNC and RUN in the other two status methods, so each action
        ' can be told apart in the ELO log.
        A_BO.PelvetorLog($"APP {nELO.ELOid} | {nER.ERwvnr}-{nER.ERposnr} | {gWinUser}", "ELO")
        Dim settings As New XmlWriterSettings
        settings.Indent = True
        ' All files written here are declared ISO-8859-1, and the declaration is kept so the
        ' reader sees that encoding.
        settings.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
        settings.OmitXmlDeclaration = False

        ' The upper-case GUID, kept in its parentheses, ties the PDF, the attachment XML, its guid
        ' attribute, the S_GUID index and the destination folder together.
        Dim attGuid As String = $"({Guid.NewGuid.ToString.ToUpper})"
        ' Only the time of day goes into file names, so uniqueness rests on the ELO id or the GUID
        ' in front of it.
        Dim timeStamp As String = Now.ToString("HHmmss")
        Dim ELOappresponse As String = $"{nELO.ELOid}_{timeStamp}.xml"
        Dim ELOattachment As String = $"Attachment_{attGuid}_{timeStamp}.xml"
        Dim pdfFilename As String = $"Attachment_{attGuid}_{timeStamp}.pdf"

        Dim pdfPath As String
        Dim pdfCreated As Boolean = False
        ' Trailing backslash lets file names be appended directly.
        Dim outPath As String = $"{Programmoptionen.PARELO.x1}\"
        If nELO.ELOtest = "J" Then
            ' Test records write to the TEST_ folder only when the configured path contains
            ' "Pelvetor2ELO". Replace is case-sensitive and changes every occurrence.
            outPath = outPath.Replace("Pelvetor2ELO", "TEST_Pelvetor2ELO")
        End If
        ' Without a stored document no PDF or attachment is produced, but the update files and the
        ' record update below still run.
        If nER.ERstoreid > 0 Then
            Dim nDS As New SYSTORE
            nDS = nDS.Read_SYSTORE(nER.ERstoreid)
            If nDS IsNot Nothing Then
                ' ToLower plus StartsWith accepts any extension beginning with "doc" in any case,
                ' such as "DOCX".
                If nDS.STfiletype.ToLower.StartsWith("doc") Then
                    pdfPath = $"{syKonstanten.gFilePath}{nDS.STfilename}"
                    'Abgleich, ob Dokument geöffnet ist
                    While True
                        Try
                            ' Opening with FileShare.None fails with an IOException while another
                            ' process still holds the file, which is how an open document is
                            ' detected; other exception types are not caught here.
                            Using fs = New System.IO.FileStream(pdfPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                            End Using
                            Exit While
                        Catch ex As System.IO.IOException
                            syKonstanten.rC = MsgBox("PDF-Konvertierung fehlgeschlagen" & vbCrLf & "Dokument ist noch geöffnet", MsgBoxStyle.RetryCancel + vbCritical, "Zahlungsfreigabe")
                            ' Any answer other than Retry aborts the approval before any file
                            ' is written.
                            If syKonstanten.rC = MsgBoxResult.Retry Then
                                'Wiederholen: erneut prüfen, ob das Dokument geschlossen ist
                                Continue While
                            Else
                                Return False
                            End If
                        End Try
                    End While
                    'PDF-Konvertierung anstossen
                    Dim wordApplication As Object = Nothing
                    Dim myword As Object = Nothing
                    Try
                        ' Word is driven late-bound through COM, so the member calls below are
                        ' resolved at run time and need Word installed.
                        wordApplication = CreateObject("Word.Application")
                        ' Zero turns off Word's alert dialogs so a hidden instance cannot wait on
                        ' a prompt.
                        wordApplication.DisplayAlerts = 0
                        Threading.Thread.Sleep(100)
                        ' The Word window is shown only for the Windows user "pelvetor". For
                        ' everyone else Word runs hidden.
                        If syKonstanten.gWinUser.ToLower = "pelvetor" Then
                            wordApplication.Visible = True
                        End If
                        Dim documents = wordApplication.Documents
                        myword = documents.Open(pdfPath)

                        Try
                            ' Switches to print layout before export. Documents that have no
                            ' active window throw here, and that error is deliberately ignored.
                            myword.ActiveWindow.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdPrintView
                        Catch
                        End Try
                        ' The PDF lands directly in the spool folder under the same GUID and time
                        ' stamp as the attachment XML.
                        myword.ExportAsFixedFormat(outPath & pdfFilename, Microsoft.Office.Interop.Word.WdExportFormat.wdExportFormatPDF, False, , , , , , , , , , , True)
                        ' Set only after the export call returns, which gates writing the
                        ' attachment XML.
                        pdfCreated = True
                        myword.Close(False)
                        myword = Nothing
                        ' After Quit the reference is dropped and a collection forced so the COM
                        ' object can be released.
                        wordApplication.Quit
                        Try
                            wordApplication = Nothing
                            GC.Collect()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' Each cleanup step has its own Try so a failing Close does not skip Quit;
                        ' returning False means no XML is written and the record is not updated.
                        MsgBox("PDF-Dokument konnte nicht erstellt werden" & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Zahlungsfreigabe")
                        Try
                            If myword IsNot Nothing Then myword.Close(False)
                        Catch
                        End Try
                        Try
                            If wordApplication IsNot Nothing Then wordApplication.Quit()
                        Catch
                        End Try
                        Return False
                    End Try
                Else
                    ' A non-Word stored file is only logged; pdfCreated stays False, so the
                    ' approval continues without an attachment.
                    A_BO.PelvetorLog($"{nER.ERwvnr} - {nER.ERposnr}: ERstoreid={nER.ERstoreid} kein Word-Dokument?", "ELO")
                End If
            End If

            ' The attachment names the PDF, so it is written only once the PDF exists.
            If pdfCreated Then
                'Spool-XML für ELO-Archivieren erstellen
                Dim f_Attachment As String = $"{outPath}{ELOattachment}"
                ' The attachment object carries a description, type, parent index values, target
                ' folder, version comment and the PDF file name.
                Using writer As XmlWriter = XmlWriter.Create(f_Attachment, settings)
                    writer.WriteStartDocument()
                    writer.WriteStartElement("eloobjlist")
                    writer.WriteAttributeString("ver", "1.0")

                    writer.WriteStartElement("obj")
                    writer.WriteAttributeString("mode", "")
                    writer.WriteAttributeString("dub", "")
                    writer.WriteAttributeString("guid", $"{attGuid}")

                    writer.WriteStartElement("desc")
                    writer.WriteAttributeString("value", $"Prüfblatt {Now.ToString("dd.MM.yyyy HH:mm")} {gWinUser}")
                    writer.WriteEndElement()

                    writer.WriteStartElement("type")
                    writer.WriteAttributeString("value", $"SpAttachment")
                    writer.WriteEndElement()

                    writer.WriteStartElement("indexlist")
                    ' Barcodes above 9000000 are sent as "DE" plus the excess, e.g. 9001234
                    ' becomes "DE1234"; 9000000 itself stays numeric.
                    WriteELOindex(writer, "S_PARENT_BARCODE", If(nELO.ELObarcode > 9000000, $"DE{nELO.ELObarcode - 9000000}", $"{nELO.ELObarcode}"))
                    WriteELOindex(writer, "S_PARENT_ID", $"{nELO.ELOid}")
                    WriteELOindex(writer, "S_GUID", attGuid)
                    WriteELOindex(writer, "S_ATT_STATUS", "12")
                    writer.WriteEndElement()

                    writer.WriteStartElement("destlist")
                    writer.WriteStartElement("destination")
                    writer.WriteAttributeString("type", "Ordner")
                    ' With the leading "(" at index 0, indexes 10 to 13 are the second GUID group,
                    ' so "(1A2B3C4D-5E6F-...)" yields the folder "[¶Attachments Tree¶5E¶6F]".
                    writer.WriteAttributeString("value", $"[¶Attachments Tree¶{attGuid.Substring(10, 2)}¶{attGuid.Substring(12, 2)}]")
                    writer.WriteEndElement()
                    writer.WriteEndElement()

                    writer.WriteStartElement("versioncomment")
                    ' ToLongDateString follows the current culture, so the comment text varies
                    ' with the user's regional settings.
                    writer.WriteString($"{nER.ERfbUser2} | {nER.ERgeprueftam.ToLongDateString}")
                    writer.WriteEndElement()

                    writer.WriteStartElement("docfile")
                    writer.WriteAttributeString("name", $"{pdfFilename}")
                    writer.WriteEndElement()
                    writer.WriteEndElement()

                    writer.WriteEndElement()

                    writer.WriteEndDocument()
                End Using
            End If
        End If
        ' Update files are written only when AllData is set and the stored status is exactly "not
        ' approved"; the comparison is case-sensitive.
        If AllData And nELO.ELOappstatus = "not approved" Then
            ' Named after the ELO id so the update targets the object given in the source element
            ' as "#" plus the id.
            Dim f_appResponse1 As String = $"{outPath}{ELOappresponse}"
            Using writer As XmlWriter = XmlWriter.Create(f_appResponse1, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("eloupdatelist")
                writer.WriteAttributeString("ver", "1.0")

                writer.WriteStartElement("obj")
                writer.WriteStartElement("source")
                writer.WriteAttributeString("value", $"#{nELO.ELOid}")
                writer.WriteEndElement()

                writer.WriteStartElement("indexlist")
                ' Invoice number and dates are sent only when they differ from the record, while
                ' both amounts are always sent.
                If nER.ERerechnungsnr <> nELO.ELOrenr Then
                    WriteELOindex(writer, "S_INCOMING_INV_NO", nER.ERerechnungsnr)
                End If
                If nER.ERdatum <> nELO.ELOredat Then
                    WriteELOindex(writer, "S_INVOICE_DATE", nER.ERdatum.ToString("yyyyMMdd"))
                End If
                If nER.EReindat <> nELO.ELOdatum Then
                    WriteELOindex(writer, "S_INVOICE_RECEIPT_DATE", nER.EReindat.ToString("yyyyMMdd"))
                End If
                If nER.ERfaellig <> nELO.ELOfällig Then
                    WriteELOindex(writer, "S_DUE_DATE", nER.ERfaellig.ToString("yyyyMMdd"))
                End If
                ' Invariant culture forces a decimal point, e.g. 1234.5 rather than "1234,5".
                WriteELOindex(writer, "S_INVOICE_NETTO_AMOUNT", nER.ERnetto6.ToString(Globalization.CultureInfo.InvariantCulture))
                WriteELOindex(writer, "S_AMOUNT_TO_BE_PAID", nER.ERzahlbetrag.ToString(Globalization.CultureInfo.InvariantCulture))
                ' Test records are reported as "pre approved" in the spool folder.
                If nELO.ELOtest = "J" Then
                    WriteELOindex(writer, "S_APPROVAL_STATUS", "pre approved")
                Else
                    WriteELOindex(writer, "S_APPROVAL_STATUS", "approved")
                End If
                writer.WriteEndElement()

                writer.WriteEndElement()
                writer.WriteEndElement()

                writer.WriteEndDocument()
            End Using

            ' Same content goes to the Archiv subfolder, except the status here is always
            ' "approved", even for test records. XmlWriter.Create throws if that subfolder does
            ' not exist.
            Dim f_appResponse2 As String = $"{outPath}Archiv\{ELOappresponse}"
            Using writer As XmlWriter = XmlWriter.Create(f_appResponse2, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("eloupdatelist")
                writer.WriteAttributeString("ver", "1.0")

                writer.WriteStartElement("obj")
                writer.WriteStartElement("source")
                writer.WriteAttributeString("value", $"#{nELO.ELOid}")
                writer.WriteEndElement()

                writer.WriteStartElement("indexlist")
                If nER.ERerechnungsnr <> nELO.ELOrenr Then
                    WriteELOindex(writer, "S_INCOMING_INV_NO", nER.ERerechnungsnr)
                End If
                If nER.ERdatum <> nELO.ELOredat Then
                    WriteELOindex(writer, "S_INVOICE_DATE", nER.ERdatum.ToString("yyyyMMdd"))
                End If
                If nER.EReindat <> nELO.ELOdatum Then
                    WriteELOindex(writer, "S_INVOICE_RECEIPT_DATE", nER.EReindat.ToString("yyyyMMdd"))
                End If
                If nER.ERfaellig <> nELO.ELOfällig Then
                    WriteELOindex(writer, "S_DUE_DATE", nER.ERfaellig.ToString("yyyyMMdd"))
                End If
                WriteELOindex(writer, "S_INVOICE_NETTO_AMOUNT", nER.ERnetto6.ToString(Globalization.CultureInfo.InvariantCulture))
                WriteELOindex(writer, "S_AMOUNT_TO_BE_PAID", nER.ERzahlbetrag.ToString(Globalization.CultureInfo.InvariantCulture))
                WriteELOindex(writer, "S_APPROVAL_STATUS", "approved")
                writer.WriteEndElement()

                writer.WriteEndElement()
                writer.WriteEndElement()

                writer.WriteEndDocument()
            End Using
        End If

        ' The record takes over the current invoice data whether or not a PDF or update files were
        ' written.
        With nELO
            .ELOprojektnr = nER.ERprojektnr
            .ELOwvnr = nER.ERwvnr
            .ELOposnr = nER.ERposnr
            .ELOrenr = nER.ERerechnungsnr
            .ELOredat = nER.ERdatum
            .ELOfällig = nER.ERfaellig
            .ELOkommentar = nER.ERbemerkung
            ' A record still at status "0" first gets a takeover remark, so it ends with two
            ' remark lines stamped with the same minute.
            If .ELOstatus = "0" Then
                .ELObemerkungen = $"{ .ELObemerkungen }{vbCrLf}{ Now.ToString("dd.MM.yyyy | HH:mm | ") } ER übernommen von {gWinUser}"
            End If
            .ELObemerkungen = $"{ .ELObemerkungen }{vbCrLf}{ Now.ToString("dd.MM.yyyy | HH:mm | ") } ER freigegeben von {gWinUser}"
            ' Status "2" is the value ERtoELOrunning checks before reverting an approval.
            .ELOstatus = "2"
            .Update_ER_ELO(nELO)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one update setting the approval status to cancelled, then detaches the record from
    ''' its ER position and marks it "9". Always returns True; exceptions from file writing
    ''' propagate instead.
    ''' </summary>
    Public Shared Function ERtoELOcancel(nELO As ER_ELO) As Boolean
        Dim ret As Boolean
        A_BO.PelvetorLog($"CNC {nELO.ELOid} | {nELO.ELOwvnr}-{nELO.ELOposnr} | {gWinUser}", "ELO")
        ' Here the test rename is applied to the full path including the file name, which is built
        ' from the id and time only.
        Dim outPath As String = $"{Programmoptionen.PARELO.x1}\{nELO.ELOid}_{Now.ToString("HHmmss")}.xml"
        If nELO.ELOtest = "J" Then
            outPath = outPath.Replace("Pelvetor2ELO", "TEST_Pelvetor2ELO")
        End If
        Dim settings As New XmlWriterSettings
        settings.Indent = True
        settings.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
        settings.OmitXmlDeclaration = False

        Using writer As XmlWriter = XmlWriter.Create(outPath, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("eloupdatelist")
            writer.WriteAttributeString("ver", "1.0")

            writer.WriteStartElement("obj")
            writer.WriteStartElement("source")
            writer.WriteAttributeString("value", $"#{nELO.ELOid}")
            writer.WriteEndElement()

            writer.WriteStartElement("indexlist")
            If nELO.ELOtest = "J" Then
                WriteELOindex(writer, "S_APPROVAL_STATUS", "pre cancelled")
            Else
                WriteELOindex(writer, "S_APPROVAL_STATUS", "cancelled")
            End If
            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteEndDocument()
        End Using

        With nELO
            ' Zeroing the numbers unlinks the record from the numbers ERtoELOrunning passes to
            ' Read_ER_ELO_ER.
            .ELOwvnr = 0
            .ELOposnr = 0
            .ELObemerkungen = $"{ .ELObemerkungen }{vbCrLf}{ Now.ToString("dd.MM.yyyy | HH:mm | ") } ER storniert von {gWinUser}"
            .ELOstatus = "9"
            .Update_ER_ELO(nELO)
        End With
        ret = True
        Return ret
    End Function
    ''' <summary>
    ''' Looks up the ELO record of an ER position and, only if it is approved ("2"), sets it back to
    ''' "1" with a remark and writes a "running" status update. Records in any other state, or none
    ''' found, are left alone and no file is written.
    ''' </summary>
    Public Shared Function ERtoELOrunning(nERwvnr As Long, nERposnr As Long)
        Dim ret
        Dim nELO As New ER_ELO
        nELO = nELO.Read_ER_ELO_ER(nERwvnr, nERposnr)
        If nELO IsNot Nothing Then
            With nELO
                If .ELOstatus = "2" Then
                    A_BO.PelvetorLog($"RUN {.ELOid} | {nERwvnr}-{nERposnr} | {gWinUser}", "ELO")
                    .ELOstatus = "1"
                    .ELObemerkungen = $"{ .ELObemerkungen }{vbCrLf}{ Now.ToString("dd.MM.yyyy | HH:mm | ") } Freigabe gelöscht von {gWinUser}"
                    ' The record is saved before the spool file is written, the reverse of the
                    ' order in approve and cancel.
                    .Update_ER_ELO(nELO)

                    Dim outPath As String = $"{Programmoptionen.PARELO.x1}\{.ELOid}_{Now.ToString("HHmmss")}.xml"
                    If .ELOtest = "J" Then
                        outPath = outPath.Replace("Pelvetor2ELO", "TEST_Pelvetor2ELO")
                    End If
                    Dim settings As New XmlWriterSettings
                    settings.Indent = True
                    settings.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
                    settings.OmitXmlDeclaration = False

                    Using writer As XmlWriter = XmlWriter.Create(outPath, settings)
                        writer.WriteStartDocument()
                        writer.WriteStartElement("eloupdatelist")
                        writer.WriteAttributeString("ver", "1.0")

                        writer.WriteStartElement("obj")
                        writer.WriteStartElement("source")
                        writer.WriteAttributeString("value", $"#{.ELOid}")
                        writer.WriteEndElement()

                        writer.WriteStartElement("indexlist")
                        WriteELOindex(writer, "S_APPROVAL_STATUS", "running")
                        writer.WriteEndElement()

                        writer.WriteEndElement()

                        writer.WriteEndElement()

                        writer.WriteEndDocument()
                    End Using
                End If
            End With
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Writes one index element with mode "new"; the same shape serves both the attachment index
    ''' list and the update lists.
    ''' </summary>
    Private Shared Sub WriteELOindex(writer As XmlWriter, name As String, value As String)
        writer.WriteStartElement("index")
        writer.WriteAttributeString("name", name)
        writer.WriteAttributeString("mode", "new")
        writer.WriteAttributeString("value", value)
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Hands an elodms URI with the given id to the shell, so whichever program is registered for
    ''' that scheme opens the document. Start failures only go to the trace output.
    ''' </summary>
    Public Shared Function ShowELOdoc(nELOid As String)
        Try
            Process.Start($"elodms://{nELOid}")
        Catch ex As Exception
            Trace.WriteLine($"Fehler beim Starten des ELO-Clients: {vbCrLf} {ex.Message}")
        End Try
    End Function
End Class
