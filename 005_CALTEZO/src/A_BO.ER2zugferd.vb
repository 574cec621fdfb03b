' Turns a record into a ZUGFeRD invoice: it builds the XML in memory, embeds it in a temporary
' copy of the record's PDF, converts that copy to PDF/A-3B and copies it back over the source
' file. The same partial class also holds several helpers. They cache currency rates in the shared
' gDTwcd table, copy a record together with its positions and texts, renumber a position across
' three tables, attach stored files to records, and write log rows. Most of them share the global
' connection gCnn and the user name gWinUser. InitWährungsKurse has to fill gDTwcd first, because
' until then GetWährungskurs can only return 1.
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.IO
Imports Vintasoft.Imaging
Imports Vintasoft.Imaging.Pdf
Imports Vintasoft.Imaging.Processing

Imports iText.Kernel.Pdf
Imports iText.Kernel.Pdf.Filespec
Imports s2industries.ZUGFeRD
Imports GCON


Partial Public Class A_BO

    ''' <summary>
    ''' Returns True on success and also when no XML is embedded: no project, no client address, a
    ''' failed attachment or a failed PDF/A step. It returns False only for a missing supplier
    ''' address, an error while building the XML, or a failed final copy.
    ''' </summary>
    Public Shared Function ER2zugferd(nER As ER, nPDFfile As String) As Boolean
        Dim mPJ As New PROJEKT
        Dim mAGN As New ADRESSE
        Dim cn As CountryCodes
        Dim mAG As New ADRESSE
        Dim bc As CountryCodes
        Dim xml As MemoryStream = New MemoryStream

        mPJ = mPJ.Read_PROJEKT(nER.ERprojektnr)
        ' Without a project there is no client address to use as buyer, so the method ends before
        ' the PDF is touched.
        If mPJ Is Nothing Then
            MsgBox("Für Rechnungen ohne Projektzuordnung wird keine XML-Rechnung erstellt", MsgBoxStyle.Information, "eRechnung erstellen")
            Return True
        End If

        ' The buyer is the project's PJadbauherr address, not an address stored on nER itself.
        mAG = mAG.Read_ADRESSE(mPJ.PJadbauherr, False)
        If mAG Is Nothing Then
            Trace.WriteLine("eRechnung: Bauherr fehlt")
            Return True
        End If

        ' One-letter entries A and D are widened to two-letter codes so that the case-insensitive
        ' Enum.Parse finds a CountryCodes member; for example "D" becomes "DE". Any other value
        ' must already match a member name, or Enum.Parse throws outside the Try below.
        If mAG.ADland = "A" Then mAG.ADland = "AT"
        If mAG.ADland = "D" Then mAG.ADland = "DE"
        bc = CInt([Enum].Parse(GetType(CountryCodes), mAG.ADland, True))

        ' The seller is the address in nER.ERadnr; unlike a missing buyer, a missing seller
        ' returns False.
        mAGN = mAGN.Read_ADRESSE(nER.ERadnr, False)
        If mAGN Is Nothing Then
            MsgBox("Lieferant ungültig.", MsgBoxStyle.Critical, "eRechnung erstellen")
            Return False
        End If

        If mAGN.ADland = "A" Then mAGN.ADland = "AT"
        If mAGN.ADland = "D" Then mAGN.ADland = "DE"
        cn = CInt([Enum].Parse(GetType(CountryCodes), mAGN.ADland, True))

        Dim mER = nER
        Try
            Dim mInv As InvoiceDescriptor
            ' Only "CHF" selects Swiss francs. Every other ERwcode, including an empty one, is
            ' written as EUR, and the amounts are passed on as stored.
            If nER.ERwcode = "CHF" Then
                mInv = InvoiceDescriptor.CreateInvoice(mER.ERerechnungsnr, mER.ERdatum, CurrencyCodes.CHF, "")
            Else
                mInv = InvoiceDescriptor.CreateInvoice(mER.ERerechnungsnr, mER.ERdatum, CurrencyCodes.EUR, "")
            End If

            'set a description - important to separate invoice from credit note
            mInv.Name = LadeCodebezeichnung("RECHNUNGSART", nER.ERrechnungsart, "A")
            ' Rechnungsart codes beginning with "GS" are written as credit notes; for example
            ' "GS1" gives CreditNote and "HR" gives Invoice.
            If nER.ERrechnungsart.StartsWith("GS") Then
                mInv.Type = InvoiceType.CreditNote
            Else
                mInv.Type = InvoiceType.Invoice
            End If


            'set the information of the sending/selling party with the required information
            mInv.SetSeller(IIf(mAGN.ADvnf2 = "", mAGN.ADznf1, mAGN.ADznf1 & " " & mAGN.ADvnf2), mAGN.ADplz, mAGN.ADort, mAGN.ADstrasse, cn)

            If Not mAG Is Nothing Then
                ' The party name is ADznf1 alone when ADvnf2 is empty, otherwise both parts joined
                ' by a space; for example "Alpha" and "Beta" give "Alpha Beta".
                mInv.SetBuyer(IIf(mAG.ADvnf2 = "", mAG.ADznf1, mAG.ADznf1 & " " & mAG.ADvnf2), mAG.ADplz, mAG.ADort, mAG.ADstrasse, bc, Nothing, Nothing, "")
            End If

            'add tax registration of the seller
            mInv.AddSellerTaxRegistration(mAGN.ADuid, TaxRegistrationSchemeID.VA)

            'add tax registration of the buyer
            mInv.AddBuyerTaxRegistration(mAG.ADuid, TaxRegistrationSchemeID.VA)

            ' Line breaks become " / " so each remark stays on one line, e.g. "a" newline "b"
            ' gives "a / b". Each non-empty remark is added as its own note with subject code AAJ.
            If nER.ERbemerkung <> "" Then mInv.AddNote(nER.ERbemerkung.Replace(vbNewLine, " / "), SubjectCodes.AAJ)
            If nER.ERverrechnBem <> "" Then mInv.AddNote(nER.ERverrechnBem.Replace(vbNewLine, " / "), SubjectCodes.AAJ)

            'add a new position to the invoice
            mInv.AddTradeLineItem("Pauschalbetrag", netUnitPrice:=nER.ERnetto4, taxPercent:=nER.ERustproz, taxType:=TaxTypes.VAT, taxCategoryCode:=TaxCategoryCodes.S)

            'add tax information (category) per tax type (Umsatzsteuer)
            mInv.AddApplicableTradeTax(nER.ERnetto4, nER.ERustproz, nER.ERust4, TaxTypes.VAT, TaxCategoryCodes.S)

            'add information about payment terms
            mInv.AddTradePaymentTerms("Zahlung fällig bis", dueDate:=nER.ERdatbezahlt)

            'set the total amounts
            mInv.SetTotals(lineTotalAmount:=nER.ERnetto4, chargeTotalAmount:=0, allowanceTotalAmount:=0, taxBasisAmount:=nER.ERnetto4, taxTotalAmount:=nER.ERust4, grandTotalAmount:=nER.ERbrutto4, totalPrepaidAmount:=0, duePayableAmount:=nER.ERbrutto4, roundingAmount:=0)

            ' save to stream:
            mInv.Save(xml, ZUGFeRDVersion.Version20, Profile.Minimum)
        Catch ex As Exception
            ' Any exception from building or saving the XML lands here, before any file is
            ' written, so the source PDF is unchanged.
            MsgBox("Fehler beim Erstellen XML:  " & ex.ToString)
            Return False
        End Try

        Try
            ' The three Using blocks close the document, writer and reader in reverse order; iText
            ' writes the attachment to zugferd.pdf in gTempPath only when the PdfDocument is
            ' closed.
            Using pdfFileIn As New iText.Kernel.Pdf.PdfReader(nPDFfile)
                Using pdfFileOut As iText.Kernel.Pdf.PdfWriter = New iText.Kernel.Pdf.PdfWriter(gTempPath & "\zugferd.pdf")
                    Using pdfDocument As New iText.Kernel.Pdf.PdfDocument(pdfFileIn, pdfFileOut)

                        'Add as attachment
                        Dim parameters As iText.Kernel.Pdf.PdfDictionary = New iText.Kernel.Pdf.PdfDictionary
                        ' The modification date is UTC, formatted as yyyyMMddHHmmss.
                        parameters.Put(iText.Kernel.Pdf.PdfName.ModDate, New iText.Kernel.Pdf.PdfString(DateTime.Now.ToUniversalTime().ToString("yyyyMMddHHmmss")))

                        Dim fileSpec As iText.Kernel.Pdf.Filespec.PdfFileSpec
                        ' ToArray copies the whole stream regardless of its position, so the
                        ' stream need not be rewound after Save. The file is embedded as
                        ' application/xml with relationship Data.
                        fileSpec = PdfFileSpec.CreateEmbeddedFileSpec(pdfDocument, xml.ToArray(), "ZUGFeRD-invoice.xml",
                                                              "ZUGFeRD-invoice.xml", iText.Kernel.Pdf.PdfName.ApplicationXml,
                                                              parameters, iText.Kernel.Pdf.PdfName.Data)
                        pdfDocument.AddFileAttachment("ZUGFeRD XML Daten", fileSpec)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Returns True even though nothing was embedded; the source PDF keeps its previous
            ' content.
            MsgBox("Fehler: XML konnte nicht erstellt werden." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "eRechnung erstellen")
            Return True
        End Try


        Try
            ' Source and target are the same temp file, so the conversion rewrites it in place.
            ' PDF/A-3 is the conformance level that permits arbitrary embedded files such as the
            ' XML.
            Dim pdfaConverter = Vintasoft.Imaging.Pdf.Processing.PdfDocumentConverter.Create(PdfDocumentConformance.PdfA_3B)
            pdfaConverter.Convert(gTempPath & "\zugferd.pdf", gTempPath & "\zugferd.pdf", New ProcessingState())
        Catch ex As Exception
            MsgBox("Fehler: Es konnte kein PDF/A-konformes Dokument erstellt werden." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "eRechnung erstellen")
            Return True
        End Try

        Try
            ' Windows file names are not case-sensitive, so this is the temp file written above.
            ' The copy overwrites nPDFfile.
            FileCopy(gTempPath & "\ZUGFeRD.pdf", nPDFfile)
            Return True
        Catch ex As Exception
            MsgBox("Fehler beim kopieren:  " & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Gives a factor between two currency codes on a date, read from gDTwcd. If vWCD is not EUR,
    ''' its newest Kurs valid on nDatum is taken. If nWCD is not EUR, the newest Kurs1 of nWCD
    ''' replaces that value. For example, CHF to EUR yields CHF's Kurs, EUR to CHF yields CHF's
    ''' Kurs1, and CHF to USD ends with USD's Kurs1.
    ''' </summary>
    Public Shared Function GetWährungskurs(vWCD As String, nWCD As String, nDatum As Date) As Double
        Dim dr() As DataRow
        Dim sSingleRow As DataRow

        GetWährungskurs = 0

        ' Equal codes, including two empty ones, return 1 without reading the table.
        If vWCD = nWCD Then
            GetWährungskurs = 1
            Exit Function
        End If

        If vWCD <> "EUR" Then
            ' DataTable filter expressions take dates as #MM/dd/yyyy#, so the invariant culture
            ' keeps the literal independent of the user's locale. Only the first returned row is
            ' used, and the sort puts the newest valid rate first.
            dr = gDTwcd.Select("WCD = '" & vWCD & "' and Datum <= " & nDatum.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo), "Datum DESC")
            ' Only the first row is read; an empty selection leaves the value at 0.
            For Each sSingleRow In dr
                GetWährungskurs = sSingleRow!Kurs
                Exit For
            Next
        End If
        If nWCD <> "EUR" Then
            dr = gDTwcd.Select("WCD = '" & nWCD & "' and Datum <= " & nDatum.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo), "Datum DESC")
            For Each sSingleRow In dr
                GetWährungskurs = sSingleRow!Kurs1
                Exit For
            Next
        End If

        ' A missing rate, or a stored rate of 0, falls back to 1, so the result is never 0.
        If GetWährungskurs = 0 Then GetWährungskurs = 1

    End Function

    ''' <summary>
    ''' Reloads gDTwcd from WCODE. Columns and the WCD+Datum key are created only on the first call;
    ''' later calls just clear the rows and keep the schema. Returns True only when the read loop
    ''' finishes and the reader is closed.
    ''' </summary>
    Public Shared Function InitWährungsKurse() As Boolean
        Dim keyColumn(2) As DataColumn
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ncRow As DataRow

        On Error GoTo ErrorHandler


        InitWährungsKurse = False

        ' Rates are sorted by date descending within each code; the table keeps them in key order
        ' (oldest first), so GetWährungskurs sorts its own selection to take the newest valid rate.
        cmd = New OleDbCommand("SELECT * FROM WCODE ORDER BY WCDwcode, WCDdatum DESC", gCnn)
        dr = cmd.ExecuteReader

        'Datatable CODE fuellen
        gDTwcd.Clear()
        ' The column count tells a first call apart from a reload, because Clear removes rows but
        ' not columns.
        If gDTwcd.Columns.Count = 0 Then
            gDTwcd.Columns.Add("WCD", GetType(String))
            gDTwcd.Columns.Add("Datum", GetType(Date))
            gDTwcd.Columns.Add("Kurs", GetType(Decimal))
            gDTwcd.Columns.Add("Kurs1", GetType(Decimal))

            keyColumn(0) = gDTwcd.Columns(0)
            keyColumn(1) = gDTwcd.Columns(1)
            gDTwcd.PrimaryKey = keyColumn
        End If

        ' A WCD and Datum pair that occurs twice breaks the primary key on Rows.Add and goes to
        ' ErrorHandler.
        Do While dr.Read
            ncRow = gDTwcd.NewRow()
            ncRow.Item("WCD") = CheckDBNull(dr("WCDwcode"))
            ncRow.Item("Datum") = CheckDBNull(dr("WCDdatum"), enumObjectType.DateType)
            ncRow.Item("Kurs") = CDec(CheckDBNull(dr("WCDwkurs"), enumObjectType.DoubleType))
            ncRow.Item("Kurs1") = CDec(CheckDBNull(dr("WCDwkurs1"), enumObjectType.DoubleType))

            gDTwcd.Rows.Add(ncRow)
        Loop

        Call dr.Close()
        InitWährungsKurse = True
        Exit Function


ErrorHandler:
        ' Errors 5 and 13 are skipped silently. The failing statement is left out and the loop
        ' continues, so a row may be added with that column unset.
        If Err.Number = 5 Or Err.Number = 13 Then
            Resume Next
        End If
        ' rC is a shared variable declared outside this file; it holds the user's choice for the
        ' checks below.
        rC = MsgBox(Err.Number & " - " & ErrorToString(), MsgBoxStyle.AbortRetryIgnore, "Fehler in CodeTabelle")
        ' Retry runs the failing statement again and Ignore skips it. Abort falls through,
        ' so the function returns False.
        If rC = MsgBoxResult.Retry Then
            Resume
        ElseIf rC = MsgBoxResult.Ignore Then
            Resume Next
        End If

    End Function

    ''' <summary>
    ''' Variant "1" appends a line with the short date and the user's abbreviation to the end of the
    ''' text. Any other variant puts that stamp, followed by a colon and a line break, in front of
    ''' the text. For example, "abc" with variant "2" gives the date, " | ", the abbreviation, ": ",
    ''' a line break, then "abc".
    ''' </summary>
    Public Shared Function CtrlDtext(xVariante As String, xText As String) As String
        '' Variante 1: Textbox vorbereiten (Datum und Anwender)
        '' sonst unverändert zurückgeben

        Select Case xVariante
            Case "1"
                '' Variante 1: Datum und Anwender
                If Len(xText) = 0 Then
                    CtrlDtext = Now.ToShortDateString & " | " & gUSR.USRkurzz & " "
                    ' SendKeys queues an End keystroke for the active window, so the caret lands
                    ' after the stamp only if the target text box has focus when the keys are
                    ' processed.
                    SendKeys.Send("{END}")
                Else
                    CtrlDtext = xText & vbNewLine & Now.ToShortDateString & " | " & gUSR.USRkurzz & " "
                    SendKeys.Send("{END}")
                End If
            Case Else
                CtrlDtext = Now.ToShortDateString & " | " & gUSR.USRkurzz & ": " & vbNewLine & xText
        End Select


    End Function

    ''' <summary>
    ''' Copies a record under a new number, dated today, with payment, store, booking and
    ''' business-case fields reset. It then copies its positions and texts under that number. gCmdRC
    ''' is "exit" until every insert has succeeded and "ok" only at the end. An early return leaves
    ''' in place any rows already inserted.
    ''' </summary>
    Public Shared Function Ausgangsrechnung_kopieren(rARK As AR) As AR
        ' Kopie der AR erstellen
        Dim i, karechnungsnr As Long
        Dim nAR As New AR
        Dim nARP As AR_POS
        Dim nARPL As AR_POSListe
        Dim nAT As AR_TXT
        Dim nATL As AR_TXTListe

        gCmdRC = "exit"

        ' The source number is kept here because nAR gets a new number, and both list queries
        ' below select by the old one.
        karechnungsnr = rARK.ARKarechnungsnr

        nAR.ARKarechnungsnr = GetNewRecordID("AR")
        nAR.ARKadnr = rARK.ARKadnr
        nAR.ARKprojektnr = rARK.ARKprojektnr
        nAR.ARKvertragsart = rARK.ARKvertragsart
        nAR.ARKdatum = Now.Date.ToShortDateString
        nAR.ARKnetto = rARK.ARKnetto
        nAR.ARKmwst = rARK.ARKmwst
        nAR.ARKmwstproz = rARK.ARKmwstproz
        nAR.ARKbrutto = rARK.ARKbrutto
        nAR.ARKfaelligtext = rARK.ARKfaelligtext
        nAR.ARKfaellig = Nothing
        nAR.ARKbezahlt = 0
        nAR.ARKdatbezahlt = Nothing
        ' Nothing has been paid on the copy, so the open amount equals the gross amount.
        nAR.ARKoffen = nAR.ARKbrutto
        nAR.ARKgfnummer = 0
        nAR.ARKgfnrpos = 0
        nAR.ARKstoreid = 0
        nAR.ARKstoreid2 = 0
        nAR.ARKrechart = rARK.ARKrechart
        nAR.ARKlzr = rARK.ARKlzr
        nAR.ARKskonto = rARK.ARKskonto
        nAR.ARKrabatt = rARK.ARKrabatt
        nAR.ARKktext = rARK.ARKktext
        nAR.ARKftext = rARK.ARKftext
        nAR.ARKbenutzerfuer = gWinUser
        nAR.ARKleistungszeitraum = rARK.ARKleistungszeitraum
        nAR.ARKbuchkz = ""
        nAR.ARKrekreis = rARK.ARKrekreis
        nAR.ARKeinbehalt = rARK.ARKeinbehalt
        nAR.ARKeinbehaltproz = rARK.ARKeinbehaltproz
        nAR.ARKloek = " "
        nAR.ARKbereich = rARK.ARKbereich
        nAR.ARKuser = gWinUser


        ' On a failed insert the unsaved object comes back with gCmdRC still "exit". On success it
        ' is read again so it carries the stored values.
        If nAR.Insert_AR(nAR) = False Then
            Return nAR
        Else
            nAR = nAR.Read_AR(nAR.ARKarechnungsnr)
        End If

        '' Positionen zuordnen
        nARP = New AR_POS
        nARPL = New AR_POSListe
        nARPL.Load_AR_POS_Liste("", "WHERE ARParechnungsnr = " & karechnungsnr)

        ' The lists are indexed from 1 to Count; an empty list skips the loop.
        For i = 1 To nARPL.Count_AR_POS
            nARP = nARPL.Get_AR_POS(i)
            ' Each position moves to the new number, and its payment amount, payment date and
            ' interest days are reset.
            nARP.ARParechnungsnr = nAR.ARKarechnungsnr
            nARP.ARPzahlbetrag = 0
            nARP.ARPzahldatum = Nothing
            nARP.ARPzinstage = 0

            If nARP.Insert_AR_POS(nARP) = False Then
                Return nAR
            End If
        Next

        '' Texte verwalten
        nAT = New AR_TXT
        nATL = New AR_TXTListe
        nATL.Load_AR_TXT_Liste("", "WHERE ARTarechnungsnr = " & karechnungsnr)

        For i = 1 To nATL.Count_AR_TXT
            nAT = nATL.Get_AR_TXT(i)
            nAT.ARTarechnungsnr = nAR.ARKarechnungsnr

            If nAT.Insert_AR_TXT(nAT) = False Then
                Return nAR
            End If
        Next
        gCmdRC = "ok"
        Return nAR

    End Function

    ''' <summary>
    ''' Moves position altERposnr of contract altWVnr to neuERposnr in GFALL, ER_EINBEHALTE and
    ''' ER_VERR, in that order. It stops at the first failed update, and tables already updated keep
    ''' the new number.
    ''' </summary>
    Public Shared Function ERposnr_Neuvergabe(altWVnr As Long, altERposnr As Long, neuERposnr As Long) As Boolean
        Dim cmd As OleDbCommand
        Dim aCmd As String

        aCmd = "UPDATE GFALL set GFerposnr = " & neuERposnr & " WHERE GFwvertragsnr = " & altWVnr & " AND GFerposnr = " & altERposnr
        cmd = New OleDbCommand(aCmd, gCnn)
        If OleCommand(cmd, "GFALL") = False Then Return False

        aCmd = "UPDATE ER_EINBEHALTE set EREposnr = " & neuERposnr & " WHERE EREwvnr = " & altWVnr & " AND EREposnr = " & altERposnr
        cmd = New OleDbCommand(aCmd, gCnn)
        If OleCommand(cmd, "ER_EINBEHALTE") = False Then Return False

        aCmd = "UPDATE ER_VERR set ERWposnr = " & neuERposnr & " WHERE ERWwvnr = " & altWVnr & " AND ERWposnr = " & altERposnr
        cmd = New OleDbCommand(aCmd, gCnn)
        If OleCommand(cmd, "ER_VERR") = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Stores the file of nERB as a new document for the matching record, relinks it to a new
    ''' business case and saves the link. For kind "HR", the same file is also stored as the bank
    ''' guarantee document if that guarantee has none yet. Returns False when the record is missing
    ''' or the file fails to load.
    ''' </summary>
    Public Shared Function ERB_ER_zuordnen(nERB As ER_BUCH) As Boolean
        Dim vID As Long
        Dim mERB As ER_BUCH = nERB
        Dim mER As New ER
        Dim vEXT As String
        Dim mGF As GFALL_verlinken_ER

        mER = mER.Read_ER(mERB.ERBwvnr, mERB.ERBposnr)
        If mER Is Nothing Then Return False

        ' For example, wvnr 12, posnr 3, sube "A" and project 500 give
        ' "Eingangsrechnung_12-3_A_500" before CleanFileName.
        vEXT = CleanFileName("Eingangsrechnung_" & mERB.ERBwvnr & "-" & mERB.ERBposnr & "_" & mERB.ERBsube & "_" & mER.ERprojektnr)
        vID = GetNewRecordID("ST")

        If Datei_laden(mER.ERprojektnr, "ER", vID, "", vEXT, mERB.ERBfile) = True Then
            ' Any business case already linked is deleted only once the new file is loaded, so a
            ' file that fails to load leaves the invoice with its old link.
            If mER.ERgfnummer2 > 0 Then Geschäftsfall_löschen(mER.ERgfnummer2, 0)
            ' Building the link object supplies the new business-case number and position, which
            ' are copied onto the record and saved with Update_ER_GF2.
            mGF = New GFALL_verlinken_ER("ER", mER.ERprojektnr, mER.ERadnr, mER.ERwvnr, mER.ERposnr, vID, vEXT, mER.ERerechnungsnr)
            mER.ERgfnummer2 = mGF.aaGfnummer
            mER.ERgfnrpos2 = mGF.aaGfnrpos
            mER.ERstoreid2 = vID
            mER.Update_ER_GF2(mER)

            If mER.ERrechnungsart = "HR" Then
                Dim mBG As New WVERTRAG_BG
                mBG = mBG.Read_WVERTRAG_BG(mER.ERwvnr, 1)
                If Not mBG Is Nothing Then
                    ' A guarantee that already has a document is left alone. The new store id is
                    ' set before loading, but it is only saved when the load succeeds.
                    If mBG.WVBstoreid = 0 Then
                        mBG.WVBstoreid = GetNewRecordID("ST")
                        vEXT = CleanFileName("Bankgarantie_" & mERB.ERBwvnr & "_" & mERB.ERBsube & "_" & mER.ERprojektnr)
                        If Datei_laden(mER.ERprojektnr, "BG", mBG.WVBstoreid, "", vEXT, mERB.ERBfile) = True Then
                            mBG.Update_WVERTRAG_BG_doc(mBG)
                        End If
                    End If
                End If
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Stores the file of nERB under project 0 and puts the new store id on the record. When the
    ''' status is "1", it also inserts a FIBU row. Returns False only when the file fails to load.
    ''' </summary>
    Public Shared Function ERB_FIBU_zuordnen(nERB As ER_BUCH) As Boolean
        Dim mERB As ER_BUCH = nERB
        Dim FIBU As FIBU
        Dim defFIBU As FIBU

        ' Format pads month and day to two digits, e.g. month 3 gives "03", so names built this
        ' way sort by date.
        Dim vEXT = CleanFileName("Eingangsrechnung_" & mERB.ERBdatum.Year & Format(mERB.ERBdatum.Month, "00") & Format(mERB.ERBdatum.Day, "00") & "_" & mERB.ERBbarcode & "-" & mERB.ERBid)
        Dim vID = GetNewRecordID("ST")

        If Datei_laden(0, "ER", vID, "", vEXT, mERB.ERBfile) = True Then
            ' The previously stored file is removed only once the new one is stored, so a file
            ' that fails to load leaves the record with its old file.
            If mERB.ERBstoreid > 0 Then syStore_löschen(mERB.ERBstoreid)
            nERB.ERBstoreid = vID
            nERB.Update_ER_BUCH(nERB)
        Else
            Return False
        End If

        ' The FIBU row has kind "B", takes ERBid as vertragsnr, is marked as booked with "1", and
        ' has project, invoice, position and address numbers and the balance set to 0.
        If mERB.ERBstatus = "1" Then
            FIBU = New FIBU
            defFIBU = FIBU
            defFIBU.FIBid = GetNewRecordID("FIB")
            defFIBU.FIBkzEA = "B"
            defFIBU.FIBprojektnr = 0
            defFIBU.FIBvertragsnr = nERB.ERBid
            defFIBU.FIBarechnungsnr = 0
            defFIBU.FIBrechnungsnr = 0
            defFIBU.FIBposnr = 0
            defFIBU.FIBadnr = 0
            defFIBU.FIBadnr2 = 0
            defFIBU.FIBgebucht = "1"
            defFIBU.FIBsaldo = 0
            FIBU.Insert_FIBU(FIBU)
            defFIBU = Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' Empty ids and address 0 are ignored without a log row; the time stamp is the local time.
    ''' </summary>
    Public Shared Sub Newsletter_Log(nID As String, nADNR As Long, nAction As String)
        Dim nNLT As NLTlog

        If nID = "" Then Exit Sub
        If nADNR = 0 Then Exit Sub

        nNLT = New NLTlog
        nNLT.NLTauto = nID
        nNLT.NLTadnr = nADNR
        nNLT.NLTaction = nAction
        nNLT.NLTtime = Now

        nNLT.Insert_NLTlog(nNLT)

    End Sub

    ''' <summary>
    ''' An empty area is logged as "LOG"; the entry carries gWinUser and the local time.
    ''' </summary>
    Public Shared Sub PelvetorLog(lMsgText As String, Optional nBereich As String = "")
        Dim nLOG As New PGMLOG

        nLOG.LOGuser = gWinUser
        nLOG.LOGtime = Now
        nLOG.LOGfunction = IIf(nBereich = "", "LOG", nBereich)
        nLOG.LOGentry = lMsgText

        nLOG.Insert_PGMLOG(nLOG)

    End Sub

    ''' <summary>
    ''' Runs the given SQL text on gCnn through OleCommand, with nFromTable passed to it. An
    ''' exception shows a message box naming that table and returns False, as does a False from
    ''' OleCommand.
    ''' </summary>
    Public Shared Function RunSQL(xSQL As String, nFromTable As String) As Boolean
        Dim Cmd As OleDbCommand

        Try
            Cmd = New OleDbCommand(xSQL, gCnn)
            If OleCommand(Cmd, nFromTable) = False Then Return False

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in RunSQL (" & nFromTable & ")")
            Return False
        End Try

    End Function

End Class
