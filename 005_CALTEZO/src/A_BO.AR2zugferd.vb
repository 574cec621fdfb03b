' Builds a ZUGFeRD XML invoice from an outgoing invoice record and embeds it in that invoice's
' existing PDF. It reads the project, the sender address and the builder address, and skips PDFs
' that already carry the attachment. It then fills an invoice descriptor from positions, text
' lines or a lump sum and serializes it into a memory stream. That XML is attached to a copy in
' the temp folder, the copy is converted to PDF/A-3b, and it is copied back over the original.
' True covers both success and the skipped or partly failed cases; False is returned for a missing
' builder address, an XML error or a failed copy.
Imports s2industries.ZUGFeRD
Imports iText.Kernel.Pdf
Imports iText.Kernel.Pdf.Filespec
Imports System.IO
Imports Vintasoft.Imaging.Pdf
Imports Vintasoft.Imaging.Pdf.Processing
Imports Vintasoft.Imaging.Processing
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class A_BO


    '####################################################################################################
    '### eRechnung (ZUGFeRD) aus AR-Dokument erstellen und als Anhang in PDF speichern
    '### https://github.com/s2industries/ZUGFeRD-csharp
    '####################################################################################################
    Public Shared Function AR2zugferd(ByVal nAR As AR,
                                      ByVal nPDFfile As String) As Boolean

        Dim BHProjekt As New PROJEKT
        Dim BauherrADR, AbsenderADR As New ADRESSE
        Dim BauherrLand, AbsenderLand As s2industries.ZUGFeRD.CountryCodes
        Dim msXML As New MemoryStream

        'Projektdaten lesen
        BHProjekt = BHProjekt.Read_PROJEKT(nAR.ARKprojektnr)
        If BHProjekt Is Nothing Then
            Trace.WriteLine("Für Rechnungen ohne Projektzuordnung wird keine XML-Rechnung erstellt")
            AR2zugferd = True
            Exit Function
        End If

        'Adresse des Absenders lesen
        AbsenderADR = AbsenderADR.Read_ADRESSE(nAR.ARKadnr, False)
        ' Only countries whose LAND code table entry yields "1" get an e-invoice; any other value
        ' returns True without touching the PDF.
        If LadeCodebezeichnung("LAND", AbsenderADR.ADland, "A") <> "1" Then
            Trace.WriteLine("eRechnung in Codetabelle nicht aktiv")
            AR2zugferd = True
            Exit Function
        End If
        ' Single-letter codes A and D become AT and DE so that the case-insensitive Enum.Parse
        ' finds a CountryCodes member; a value with no matching member throws here, outside any
        ' Try.
        If AbsenderADR.ADland = "A" Then
            AbsenderADR.ADland = "AT"
        End If
        If AbsenderADR.ADland = "D" Then
            AbsenderADR.ADland = "DE"
        End If
        AbsenderLand = [Enum].Parse(GetType(s2industries.ZUGFeRD.CountryCodes), AbsenderADR.ADland, True)

        'Adresse des Bauherrn lesen
        BauherrADR = BauherrADR.Read_ADRESSE(BHProjekt.PJadbauherr, False)
        ' Only the builder lookup is checked for Nothing; a missing project or builder address is
        ' the one setup case that returns False.
        If BauherrADR Is Nothing Then
            MsgBox("Kein Bauherr in Projektstammdaten angegeben.", vbCritical, "eRechnung erstellen")
            AR2zugferd = False
            Exit Function
        End If
        If BauherrADR.ADland = "A" Then
            BauherrADR.ADland = "AT"
        End If
        If BauherrADR.ADland = "D" Then
            BauherrADR.ADland = "DE"
        End If
        BauherrLand = [Enum].Parse(GetType(s2industries.ZUGFeRD.CountryCodes), BauherrADR.ADland, True)

        'Pruefen ob im PDF schon eine ZUGFeRD-XML eingebettet ist (z.B. Kopie)
        Using document As New iText.Kernel.Pdf.PdfDocument(New PdfReader(nPDFfile))

            ' Walks catalog Names, then EmbeddedFiles, then the Names array, which alternates name
            ' and file spec; with four entries i takes 0 and 2, and the specs are read at 1 and 3.
            Dim pdfdoc As PdfDictionary = document.GetCatalog().GetPdfObject()
            If pdfdoc.ContainsKey(PdfName.Names) Then
                Dim names As PdfDictionary = pdfdoc.GetAsDictionary(PdfName.Names)
                If names.ContainsKey(PdfName.EmbeddedFiles) Then
                    Dim embeddedFiles As PdfDictionary = names.GetAsDictionary(PdfName.EmbeddedFiles)
                    Dim files As PdfArray = embeddedFiles.GetAsArray(PdfName.Names)
                    For i As Integer = 0 To files.Size() - 1 Step 2
                        Dim fileSpec As PdfObject = files.Get(i + 1)
                        Dim dictionary = CType(fileSpec, PdfDictionary)
                        Dim filename = dictionary.GetAsString(PdfName.F)
                        If filename IsNot Nothing Then
                            ' The exact file name used when attaching below, so running twice on
                            ' the same PDF returns True on the second run and changes nothing.
                            If filename.ToString = "ZUGFeRD-invoice.xml" Then
                                Trace.WriteLine("XML-Anhang gefunden: " & filename.ToString)
                                AR2zugferd = True
                                Exit Function
                            End If
                        End If
                    Next
                End If
            End If
        End Using

        Dim ARList As New AR_POSListe
        ' The invoice number is appended straight into the WHERE clause, once for positions and
        ' once for text lines.
        ARList.Load_AR_POS_Liste("", "WHERE ARParechnungsnr = " & nAR.ARKarechnungsnr)

        Dim ARTList As New AR_TXTListe
        ARTList.Load_AR_TXT_Liste("", "WHERE ARTarechnungsnr = " & nAR.ARKarechnungsnr)

        With nAR
            Try
                Dim descriptor As InvoiceDescriptor
                ' The project currency code "CHF" selects CHF; every other code produces a EUR
                ' invoice.
                If nAR._PJwcd = "CHF" Then
                    descriptor = InvoiceDescriptor.CreateInvoice(.ARKbelegnummer, .ARKdatum, s2industries.ZUGFeRD.CurrencyCodes.CHF, "")
                Else
                    descriptor = InvoiceDescriptor.CreateInvoice(.ARKbelegnummer, .ARKdatum, s2industries.ZUGFeRD.CurrencyCodes.EUR, "")
                End If

                ' Invoice type "G" marks a credit note; all other types are plain invoices.
                If nAR.ARKrechart <> "G" Then
                    descriptor.Name = "Rechnung"
                    descriptor.Type = InvoiceType.Invoice
                Else
                    descriptor.Name = "Gutschrift"
                    descriptor.Type = InvoiceType.CreditNote
                End If

                ' The seller comes from the builder address and the buyer from the sender address;
                ' each name is ADznf1, plus a space and ADvnf2 when that is not empty.
                descriptor.SetSeller(IIf(BauherrADR.ADvnf2 = "", BauherrADR.ADznf1, BauherrADR.ADznf1 & " " & BauherrADR.ADvnf2), BauherrADR.ADplz, BauherrADR.ADort, BauherrADR.ADstrasse, BauherrLand)
                descriptor.SetBuyer(IIf(AbsenderADR.ADvnf2 = "", AbsenderADR.ADznf1, AbsenderADR.ADznf1 & " " & AbsenderADR.ADvnf2), AbsenderADR.ADplz, AbsenderADR.ADort, AbsenderADR.ADstrasse, AbsenderLand, Nothing, Nothing, "")

                descriptor.AddSellerTaxRegistration(BauherrADR.ADuid, TaxRegistrationSchemeID.VA)
                descriptor.AddBuyerTaxRegistration(AbsenderADR.ADuid, TaxRegistrationSchemeID.VA)


                If .ARKleistungszeitraum <> "" Then
                    descriptor.AddNote("Leistungszeitraum: " & .ARKleistungszeitraum, SubjectCodes.ABL, Nothing)
                End If

                If .ARKktext <> "" Then
                    descriptor.AddNote(.ARKktext.Replace(vbCrLf, " / "), SubjectCodes.ABL, Nothing)
                End If

                ' Three sources in priority order: positions if any, else text lines, else one
                ' lump-sum line. Every line has quantity 0, unit H87 and standard VAT category.
                If ARList.Count_AR_POS > 0 Then
                    If .ARKvertragsart = "1" Then
                        'Finanzgeschäft
                        For i As Long = 1 To ARList.Count_AR_POS
                            Dim aPos As New AR_POS
                            aPos = ARList.Get_AR_POS(i)
                            ' In contract type "1" the text is prefixed with the share, so 12.5
                            ' becomes "12.5% " followed by the position text; the rate is the
                            ' invoice-wide VAT percent.
                            descriptor.AddTradeLineItem(Format(aPos.ARPanteilproz, "#0.0") & "% " & aPos.ARPtext, QuantityCodes.H87, , , , , 0, aPos.ARPnetto, TaxTypes.VAT, TaxCategoryCodes.S, .ARKmwstproz)
                        Next
                    Else
                        For i As Long = 1 To ARList.Count_AR_POS
                            Dim aPos As New AR_POS
                            aPos = ARList.Get_AR_POS(i)
                            descriptor.AddTradeLineItem(aPos.ARPtext, QuantityCodes.H87, , , , , 0, aPos.ARPnetto, TaxTypes.VAT, TaxCategoryCodes.S, .ARKmwstproz)
                        Next
                    End If
                Else
                    'normale Rechnung
                    If ARTList.Count_AR_TXT > 0 Then
                        For i As Long = 1 To ARTList.Count_AR_TXT
                            Dim aTxt As New AR_TXT
                            aTxt = ARTList.Get_AR_TXT(i)
                            Dim aMwstWert As Decimal = (aTxt.ARTbetrag * LadeCodeNum1("MWST", aTxt.ARTmwst)) / 100
                            ' Text lines take their rate from the MWST code table entry of each
                            ' line rather than the header percent.
                            descriptor.AddTradeLineItem(aTxt.ARTtext, QuantityCodes.H87, , , , , 0, aTxt.ARTbetrag, TaxTypes.VAT, TaxCategoryCodes.S, LadeCodeNum1("MWST", aTxt.ARTmwst))
                        Next
                    Else
                        descriptor.AddTradeLineItem("Pauschalbetrag", QuantityCodes.H87, , , , , 0, .ARKnetto, TaxTypes.VAT, TaxCategoryCodes.S, .ARKmwstproz)
                        ' Only the lump-sum branch adds a tax entry here, using the header net,
                        ' rate and VAT amount.
                        descriptor.AddApplicableTradeTax(.ARKnetto, .ARKmwstproz, .ARKmwst, TaxTypes.VAT, TaxCategoryCodes.S)
                    End If
                End If

                If .ARKftext <> "" Then
                    descriptor.AddNote(.ARKftext.Replace(vbCrLf, " / "), SubjectCodes.AAK, Nothing)
                End If

                If .ARKfaelligtext <> "" Then
                    ' The FÄLLIGKEIT code table text has &D replaced by the due date and &B by the
                    ' gross amount, e.g. 1234.5 becomes 1,234.50 in a culture with those
                    ' separators; the due date is passed only when it is after 1 Jan 2000.
                    descriptor.AddTradePaymentTerms(LadeCodebezeichnung("FÄLLIGKEIT", .ARKfaelligtext, "A").Replace("&D", Format(.ARKfaellig, gDatfmt)).Replace("&B", Format(.ARKbrutto, "###,###,##0.00")), IIf(.ARKfaellig > #1/1/2000#, .ARKfaellig, Nothing))
                Else
                    descriptor.AddTradePaymentTerms("Zahlung fällig bis", .ARKfaellig)
                End If


                'MWST-Aufstellung
                Dim ARTxList As New AR_TXTListe
                Dim cnt As Long
                ' Tax breakdown per entry of the VAT-grouped text list: tax is base times rate
                ' over 100, rounded to 2 places, so 333.33 at 20 gives 66.666 and then 66.67.
                ARTxList.Load_AR_TXT_Liste_MWST("", "WHERE ARTarechnungsnr = " & nAR.ARKarechnungsnr)
                If ARTxList.Count_AR_TXT > 0 Then
                    For cnt = 1 To ARTxList.Count_AR_TXT
                        Dim aARTEntry As Double = ARTxList.Get_AR_TXT(cnt).ARTbetrag


                        Dim aPercentEntry As Double = LadeCodeNum1("MWST", ARTxList.Get_AR_TXT(cnt).ARTmwst)
                        Dim aMwstVal As Double = MathRound((aARTEntry * aPercentEntry) / 100, 2)
                        descriptor.AddApplicableTradeTax(aARTEntry, aPercentEntry, aMwstVal, TaxTypes.VAT, TaxCategoryCodes.S)
                    Next
                End If

                ' Line total and tax basis are both the header net, with allowances, charges and
                ' prepaid amounts set to 0; grand total and amount due are both the header gross.
                descriptor.SetTotals(nAR.ARKnetto, 0, 0, nAR.ARKnetto, nAR.ARKmwst, nAR.ARKbrutto, 0, nAR.ARKbrutto, 0)

                ' Written as version 2.0 with the Minimum profile into the memory stream, whose
                ' bytes are read back with ToArray when the PDF is attached.
                descriptor.Save(msXML, ZUGFeRDVersion.Version20, Profile.Minimum)

            Catch ex As Exception
                MsgBox("Fehler beim Erstellen XML:  " & ex.ToString)
                AR2zugferd = False
                Exit Function
            End Try
        End With

        ' A copy of the source PDF with the XML attached is written to the temp folder; on failure
        ' True is returned and the original PDF stays unchanged.
        Try
            Using mReader As New PdfReader(nPDFfile)
                Using pdf As New iText.Kernel.Pdf.PdfWriter(gTempPath & "\zugferd.pdf")

                    Using doc As New iText.Kernel.Pdf.PdfDocument(mReader, pdf)

                        Dim paramsXML As PdfDictionary = New PdfDictionary()
                        ' set modification date:
                        paramsXML.Put(PdfName.ModDate, New PdfString(DateTime.UtcNow.ToString("yyyyMMddHHmmss")))
                        ' create File Specification:
                        Dim spec As iText.Kernel.Pdf.Filespec.PdfFileSpec = PdfFileSpec.CreateEmbeddedFileSpec(doc, msXML.ToArray(), "ZUGFeRD-invoice.xml", "ZUGFeRD-invoice.xml", PdfName.ApplicationXml, paramsXML, PdfName.Data)
                        ' add to the Document Name Catalog:
                        doc.AddFileAttachment("ZUGFeRD XML Daten", spec)

                    End Using
                End Using
            End Using
        Catch e As Exception
            MsgBox("Fehler: Dokument wird ohne eRechnung versendet." & vbCrLf & vbCrLf & e.Message)
            Return True
        End Try

        Try
            ' Create the PDF Converter instance
            Dim converter As PdfDocumentConverter = PdfDocumentConverter.Create(PdfDocumentConformance.PdfA_3b)

            ' Source and target are the same temp file, so the conversion rewrites it in place; on
            ' failure True is returned before anything overwrites the original.
            converter.Convert(gTempPath & "\zugferd.pdf", gTempPath & "\zugferd.pdf", New ProcessingState)
        Catch e As Exception
            MsgBox("Fehler: Es konnte kein PDF/A-konformes Dokument erstellt werden." & vbCrLf & vbCrLf & e.Message, vbOKOnly, "eRechnung erstellen")
            Return True
        End Try

        Try
            ' This copy is the only step that replaces the caller's PDF; a failure here returns
            ' False.
            FileCopy(gTempPath & "\ZUGFeRD.pdf", nPDFfile)
            AR2zugferd = True
        Catch ex As Exception
            MsgBox("Fehler beim kopieren:  " & ex.ToString)
            AR2zugferd = False
        End Try
    End Function

End Class
