' Stand-in for s2industries.ZUGFeRD's InvoiceDescriptor (the library is not served): collects
' the invoice data that A_BO.AR2zugferd and A_BO.ER2zugferd hand in and writes it as a
' ZUGFeRD 2.0 Cross Industry Invoice (UN/CEFACT CII D16B) in the profile Minimum. That profile
' carries only the header: number, type, date, seller (name, country, tax registrations), buyer
' name, currency and totals; lines, notes, tax breakdown and payment terms are kept on the
' descriptor but belong to richer profiles.
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace s2industries.ZUGFeRD

    Public Class Party
        Public Property Name As String
        Public Property Postcode As String
        Public Property City As String
        Public Property Street As String
        Public Property Country As CountryCodes
        Public Property ID As String
        Public Property GlobalID As Object
    End Class

    Public Class TaxRegistration
        Public Property No As String
        Public Property SchemeID As TaxRegistrationSchemeID
    End Class

    Public Class Note
        Public Property Content As String
        Public Property SubjectCode As SubjectCodes?
        Public Property ContentCode As Object
    End Class

    Public Class TradeLineItem
        Public Property Name As String
        Public Property Description As String
        Public Property UnitCode As QuantityCodes
        Public Property UnitQuantity As Decimal?
        Public Property GrossUnitPrice As Decimal?
        Public Property NetUnitPrice As Decimal?
        Public Property BilledQuantity As Decimal
        Public Property LineTotalAmount As Decimal?
        Public Property TaxType As TaxTypes
        Public Property TaxCategoryCode As TaxCategoryCodes
        Public Property TaxPercent As Decimal
    End Class

    Public Class Tax
        Public Property BasisAmount As Decimal
        Public Property Percent As Decimal
        Public Property TaxAmount As Decimal
        Public Property TypeCode As TaxTypes
        Public Property CategoryCode As TaxCategoryCodes
    End Class

    Public Class PaymentTerms
        Public Property Description As String
        Public Property DueDate As Date?
    End Class

    Public Class InvoiceDescriptor
        Private Const nsRsm As String = "urn:un:unece:uncefact:data:standard:CrossIndustryInvoice:100"
        Private Const nsRam As String = "urn:un:unece:uncefact:data:standard:ReusableAggregateBusinessInformationEntity:100"
        Private Const nsUdt As String = "urn:un:unece:uncefact:data:standard:UnqualifiedDataType:100"
        Private Const nsQdt As String = "urn:un:unece:uncefact:data:standard:QualifiedDataType:100"

        Public Property InvoiceNo As String
        Public Property InvoiceDate As Date
        Public Property Currency As CurrencyCodes
        Public Property ReferenceNo As String
        Public Property Name As String
        Public Property Type As InvoiceType = InvoiceType.Invoice
        Public Property Seller As Party
        Public Property Buyer As Party
        Public Property BuyerReference As String
        Public ReadOnly Property SellerTaxRegistration As New List(Of TaxRegistration)
        Public ReadOnly Property BuyerTaxRegistration As New List(Of TaxRegistration)
        Public ReadOnly Property Notes As New List(Of Note)
        Public ReadOnly Property TradeLineItems As New List(Of TradeLineItem)
        Public ReadOnly Property Taxes As New List(Of Tax)
        Public ReadOnly Property PaymentTermsList As New List(Of PaymentTerms)
        Public Property LineTotalAmount As Decimal
        Public Property ChargeTotalAmount As Decimal
        Public Property AllowanceTotalAmount As Decimal
        Public Property TaxBasisAmount As Decimal
        Public Property TaxTotalAmount As Decimal
        Public Property GrandTotalAmount As Decimal
        Public Property TotalPrepaidAmount As Decimal
        Public Property DuePayableAmount As Decimal
        Public Property RoundingAmount As Decimal

        Public Shared Function CreateInvoice(ByVal invoiceNo As String, ByVal invoiceDate As Date, ByVal currency As CurrencyCodes, Optional ByVal referenceNo As String = "") As InvoiceDescriptor
            Return New InvoiceDescriptor With {.InvoiceNo = invoiceNo, .InvoiceDate = invoiceDate, .Currency = currency, .ReferenceNo = referenceNo}
        End Function

        Public Sub SetSeller(ByVal name As String, ByVal postcode As String, ByVal city As String, ByVal street As String, ByVal country As CountryCodes)
            Seller = New Party With {.Name = name, .Postcode = postcode, .City = city, .Street = street, .Country = country}
        End Sub

        Public Sub SetBuyer(ByVal name As String, ByVal postcode As String, ByVal city As String, ByVal street As String, ByVal country As CountryCodes,
                            Optional ByVal id As String = Nothing, Optional ByVal globalID As Object = Nothing, Optional ByVal buyerReference As String = "")
            Buyer = New Party With {.Name = name, .Postcode = postcode, .City = city, .Street = street, .Country = country, .ID = id, .GlobalID = globalID}
            Me.BuyerReference = buyerReference
        End Sub

        Public Sub AddSellerTaxRegistration(ByVal no As String, ByVal schemeID As TaxRegistrationSchemeID)
            SellerTaxRegistration.Add(New TaxRegistration With {.No = no, .SchemeID = schemeID})
        End Sub

        Public Sub AddBuyerTaxRegistration(ByVal no As String, ByVal schemeID As TaxRegistrationSchemeID)
            BuyerTaxRegistration.Add(New TaxRegistration With {.No = no, .SchemeID = schemeID})
        End Sub

        Public Sub AddNote(ByVal note As String, Optional ByVal subjectCode As SubjectCodes? = Nothing, Optional ByVal contentCode As Object = Nothing)
            Notes.Add(New Note With {.Content = note, .SubjectCode = subjectCode, .ContentCode = contentCode})
        End Sub

        Public Function AddTradeLineItem(ByVal name As String, Optional ByVal unitCode As QuantityCodes = QuantityCodes.H87, Optional ByVal description As String = Nothing,
                                         Optional ByVal unitQuantity As Decimal? = Nothing, Optional ByVal grossUnitPrice As Decimal? = Nothing,
                                         Optional ByVal netUnitPrice As Decimal? = Nothing, Optional ByVal billedQuantity As Decimal = 1,
                                         Optional ByVal lineTotalAmount As Decimal? = Nothing, Optional ByVal taxType As TaxTypes = TaxTypes.VAT,
                                         Optional ByVal taxCategoryCode As TaxCategoryCodes = TaxCategoryCodes.S, Optional ByVal taxPercent As Decimal = 0) As TradeLineItem
            Dim item As New TradeLineItem With {.Name = name, .UnitCode = unitCode, .Description = description, .UnitQuantity = unitQuantity,
                .GrossUnitPrice = grossUnitPrice, .NetUnitPrice = netUnitPrice, .BilledQuantity = billedQuantity, .LineTotalAmount = lineTotalAmount,
                .TaxType = taxType, .TaxCategoryCode = taxCategoryCode, .TaxPercent = taxPercent}
            TradeLineItems.Add(item)
            Return item
        End Function

        Public Sub AddApplicableTradeTax(ByVal basisAmount As Decimal, ByVal percent As Decimal, ByVal taxAmount As Decimal, ByVal typeCode As TaxTypes, ByVal categoryCode As TaxCategoryCodes)
            Taxes.Add(New Tax With {.BasisAmount = basisAmount, .Percent = percent, .TaxAmount = taxAmount, .TypeCode = typeCode, .CategoryCode = categoryCode})
        End Sub

        Public Sub AddTradePaymentTerms(ByVal description As String, Optional ByVal dueDate As Date? = Nothing)
            PaymentTermsList.Add(New PaymentTerms With {.Description = description, .DueDate = dueDate})
        End Sub

        Public Sub SetTotals(Optional ByVal lineTotalAmount As Decimal = 0, Optional ByVal chargeTotalAmount As Decimal = 0, Optional ByVal allowanceTotalAmount As Decimal = 0,
                             Optional ByVal taxBasisAmount As Decimal = 0, Optional ByVal taxTotalAmount As Decimal = 0, Optional ByVal grandTotalAmount As Decimal = 0,
                             Optional ByVal totalPrepaidAmount As Decimal = 0, Optional ByVal duePayableAmount As Decimal = 0, Optional ByVal roundingAmount As Decimal = 0)
            Me.LineTotalAmount = lineTotalAmount
            Me.ChargeTotalAmount = chargeTotalAmount
            Me.AllowanceTotalAmount = allowanceTotalAmount
            Me.TaxBasisAmount = taxBasisAmount
            Me.TaxTotalAmount = taxTotalAmount
            Me.GrandTotalAmount = grandTotalAmount
            Me.TotalPrepaidAmount = totalPrepaidAmount
            Me.DuePayableAmount = duePayableAmount
            Me.RoundingAmount = roundingAmount
        End Sub

        ''' <summary>
        ''' Writes the invoice as UTF-8 XML into the stream and leaves the stream open, so the caller
        ''' can take its bytes.
        ''' </summary>
        Public Sub Save(ByVal stream As Stream, ByVal version As ZUGFeRDVersion, ByVal profile As Profile)
            ' The version and profile arguments are ignored: whatever the caller passes, this stub
            ' writes ZUGFeRD 2.0 in the profile Minimum, whereas the library writes the version
            ' and profile it is asked for. So trade line items, notes, the tax breakdown and
            ' payment terms never reach the XML, even when a richer profile is requested.
            Dim settings As New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False), .Indent = True, .CloseOutput = False}
            Using w As XmlWriter = XmlWriter.Create(stream, settings)
                w.WriteStartDocument()
                w.WriteStartElement("rsm", "CrossIndustryInvoice", nsRsm)
                w.WriteAttributeString("xmlns", "qdt", Nothing, nsQdt)
                w.WriteAttributeString("xmlns", "ram", Nothing, nsRam)
                w.WriteAttributeString("xmlns", "udt", Nothing, nsUdt)

                w.WriteStartElement("rsm", "ExchangedDocumentContext", nsRsm)
                w.WriteStartElement("ram", "GuidelineSpecifiedDocumentContextParameter", nsRam)
                ' This guideline ID is fixed and names Minimum even when the profile argument asks
                ' for another profile.
                w.WriteElementString("ram", "ID", nsRam, "urn:zugferd.de:2p0:minimum")
                w.WriteEndElement()
                w.WriteEndElement()

                w.WriteStartElement("rsm", "ExchangedDocument", nsRsm)
                w.WriteElementString("ram", "ID", nsRam, InvoiceNo)
                w.WriteElementString("ram", "TypeCode", nsRam, CInt(Type).ToString(CultureInfo.InvariantCulture))
                w.WriteStartElement("ram", "IssueDateTime", nsRam)
                w.WriteStartElement("udt", "DateTimeString", nsUdt)
                w.WriteAttributeString("format", "102")
                w.WriteString(InvoiceDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture))
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()

                w.WriteStartElement("rsm", "SupplyChainTradeTransaction", nsRsm)
                w.WriteStartElement("ram", "ApplicableHeaderTradeAgreement", nsRam)
                If Not String.IsNullOrEmpty(BuyerReference) Then w.WriteElementString("ram", "BuyerReference", nsRam, BuyerReference)
                WriteParty(w, "SellerTradeParty", Seller, True)
                WriteParty(w, "BuyerTradeParty", Buyer, False)
                w.WriteEndElement()
                w.WriteStartElement("ram", "ApplicableHeaderTradeDelivery", nsRam)
                w.WriteEndElement()
                w.WriteStartElement("ram", "ApplicableHeaderTradeSettlement", nsRam)
                w.WriteElementString("ram", "InvoiceCurrencyCode", nsRam, Currency.ToString())
                w.WriteStartElement("ram", "SpecifiedTradeSettlementHeaderMonetarySummation", nsRam)
                WriteAmount(w, "TaxBasisTotalAmount", TaxBasisAmount, False)
                WriteAmount(w, "TaxTotalAmount", TaxTotalAmount, True)
                WriteAmount(w, "GrandTotalAmount", GrandTotalAmount, False)
                WriteAmount(w, "DuePayableAmount", DuePayableAmount, False)
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()

                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        ''' <summary>
        ''' Minimum names both parties; only the seller also gets its country and tax registrations.
        ''' </summary>
        Private Sub WriteParty(ByVal w As XmlWriter, ByVal element As String, ByVal p As Party, ByVal isSeller As Boolean)
            If p Is Nothing Then Return
            w.WriteStartElement("ram", element, nsRam)
            w.WriteElementString("ram", "Name", nsRam, p.Name)
            If Not isSeller Then
                w.WriteEndElement()
                Return
            End If
            w.WriteStartElement("ram", "PostalTradeAddress", nsRam)
            w.WriteElementString("ram", "CountryID", nsRam, p.Country.ToString())
            w.WriteEndElement()
            For Each r In SellerTaxRegistration
                If String.IsNullOrEmpty(r.No) Then Continue For
                w.WriteStartElement("ram", "SpecifiedTaxRegistration", nsRam)
                w.WriteStartElement("ram", "ID", nsRam)
                w.WriteAttributeString("schemeID", r.SchemeID.ToString())
                w.WriteString(r.No)
                w.WriteEndElement()
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Sub

        Private Sub WriteAmount(ByVal w As XmlWriter, ByVal element As String, ByVal value As Decimal, ByVal withCurrency As Boolean)
            w.WriteStartElement("ram", element, nsRam)
            If withCurrency Then w.WriteAttributeString("currencyID", Currency.ToString())
            w.WriteString(value.ToString("0.00", CultureInfo.InvariantCulture))
            w.WriteEndElement()
        End Sub

    End Class

End Namespace
