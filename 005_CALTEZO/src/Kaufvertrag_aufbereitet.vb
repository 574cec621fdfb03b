' Loads one purchase contract by its number and turns the contract, its project, up to two buyer
' addresses, its units, fee positions, trustee account, bank guarantee and contact person into
' public text and number fields for document templates. The constructor does all reading in one
' pass: contract record, project record, buyers both as raw ADRESSE records and through
' Adresse_aufbereitet, then the unit list, which it sorts into category lists and sums.
' Abrechnungsstand, Sonderwünsche, Projektstand and ExtrasIT are separate loaders run after
' construction; they query gCnn directly, and Abrechnungsstand also reads the contract and project
' records the constructor left in rKVK and rPJ. Passing -1 to the constructor fills a fixed sample
' set instead of reading anything.
Imports GCON

Public Class Kaufvertrag_aufbereitet

    Public kaSprache As String
    ''' <summary>
    ''' Prepared address objects for buyer 1 and buyer 2, built at the start of the constructor. ab
    ''' is built from the second address number even when that number is 0, and its fields are read
    ''' later without checking whether a second buyer exists.
    ''' </summary>
    Public aa, ab As Adresse_aufbereitet
    Public kaAnrede1 As String = ""
    ''' <summary>
    ''' Filled from the _2 variant of the ANREDE code lookup and used only to build the salutation
    ''' line that opens kaKäuferAnschrift.
    ''' </summary>
    Private kaAnrede1w As String = ""   ' An Herrn
    Public kaAnrede2 As String = ""
    Private kaAnrede2w As String = ""   ' An Frau


    Public kaVname1 As String = ""  ' Vornamen Käufer 1 und 2
    Public kaVname2 As String = ""
    Public kaFname1 As String = ""  ' Familiennamen Käufer 1 und 2
    Public kaFname2 As String = ""
    Public kaMname1 As String = ""  ' Geburtsname Käufer 1 und 2
    Public kaMname2 As String = ""
    Public kaTitel1 As String = ""  ' Titel Käufer 1
    Public kaTitel1vor As String = ""
    Public kaTitel1nach As String = ""
    Public kaTitel2 As String = ""  ' Titel Käufer 2
    Public kaTitel2vor As String = ""
    Public kaTitel2nach As String = ""
    Public kaGebdat1 As String = ""  ' Geburtsdatum Käufer 1 und 2
    Public kaGebdat2 As String = ""
    Public kaGebort1 As String = ""  ' Geburtsort Käufer 1 und 2
    Public kaGebort2 As String = ""
    Public kaBeruf1 As String = ""  ' Berufe Käufer 1 und 2
    Public kaBeruf2 As String = ""
    Public kaStaatsb1 As String = ""  ' Staatsbürgerschaft Käufer 1 und 2
    Public kaStaatsb2 As String = ""
    Public kaEmail1 As String = ""   ' E-Mail-Adressen der Käufer 1 und 2
    Public kaEmail2 As String = ""
    Public kaEmail1PEC As String = ""   ' E-Mail-Adressen PEC (Legal) der Käufer 1 und 2
    Public kaEmail2PEC As String = ""
    Public kaHomepage1 As String = ""   ' Internet Käufer 1 und 2
    Public kaHomepage2 As String = ""
    Public kaFamstand1 As String = ""   ' Familienstand der Käufer 1 und 2
    Public kafamstand2 As String = ""
    Public kaSvnr1 As String = ""   ' Sozialversicherungsnummern der Käufer 1 und 2
    Public kaSvnr2 As String = ""
    Public kaIBAN1 As String = ""   ' IBAN der Käufer 1 und 2
    Public kaIBAN2 As String = ""

    Public kaStrasse As String = ""  ' Straße Käufer 1 und 2
    Public kaStrasse2 As String = ""
    Public kaLand As String = ""  ' Kennkürzel Land Käufer 1 und 2
    Public kaLand2 As String = ""
    Public kaPLZ As String = ""  ' PLZ Käufer 1 und 2
    Public kaPLZ2 As String = ""
    Public kaOrt As String = ""  ' Ort Käufer 1 und 2
    Public kaOrt2 As String = ""
    Public kaOrtSolo As String = ""  ' Ort ohne PLZ Käufer 1 und 2
    Public kaOrt2Solo As String = ""
    Public kaAnschrift1 As String = ""   ' Adressdaten der Käufer 1 und 2 als Anschrift
    Public kaAnschrift2 As String = ""
    ''' <summary>
    ''' Taken from the prepared address objects (aaStrasseOrt), not assembled from the raw address
    ''' fields like kaAnschrift1.
    ''' </summary>
    Public kaAnschrift1neu As String = ""   ' Adressdaten der Käufer 1 und 2 als Anschrift für LVARC
    Public kaAnschrift2neu As String = ""
    Public kaAnschrift1einz As String = ""  ' Adressdaten der Käufer 1 und 2 als Anschrift einzeilig für Verpackung
    Public kaAnschrift2einz As String = ""
    Public kaLandBez1 As String = ""  ' Bezeichnungen Land Käufer 1 und 2
    Public kaLandBez2 As String = ""
    Public kaBemerkungen As String = ""    ' Bemerkungen zur Adresse der Käufer
    Public kaQuelle As String = ""
    Public kaKäuferAnschrift As String = ""   ' Adressdaten der Käufer 1 und 2 als Anschrift
    Public kaKäuferKomplett As String = ""  ' Namen (und Adressdaten) der Käufer für Verpackung
    Public kaKontaktAnschrift As String = ""
    Public kaKontaktBriefanrede As String = ""
    Public kaKontaktTelEmail As String = ""
    Public kaKontaktName As String = ""
    Public kaKontaktStrasseOrt As String = ""

    ''' <summary>
    ''' Set to 1 when the contract's tax type compares greater than "1" as a string, so a value such
    ''' as "2" sets it and "1" or "" does not.
    ''' </summary>
    Public kaInvestor As Integer = 0
    Public kaWBF As String = ""
    Public kaFreiKonv As String = ""
    Public kaFreiKonvKV As String = ""   ' Volle Bezeichnung im Kaufvertrag

    Public kaTelefon1 As String = ""  ' Telefonverbindungen der Käufer oder Firma
    Public kaTelefon2 As String = ""
    Public kaTelefonFirma1 As String = ""  ' Telefonverbindungen der beruflichen Anschrift der Käufer
    Public kaTelefonFirma2 As String = ""

    ''' <summary>
    ''' Holds the first non-empty number in the order mobile 1, mobile 2, private phone, business
    ''' phone, without trimming.
    ''' </summary>
    Public aaTelefon1 As String = ""  ' Vorrangige Telefonverbindungen (privat,Firma) der Käufer
    Public aaTelefon2 As String = ""


    Public kaName1Komplett As String = ""  ' Titel, Name und Geburtsdatum der Käufer
    Public kaName2Komplett As String = ""
    Public kaKäufer1 As String = ""  ' Namen der Käufer mit Titel
    Public kaKäufer2 As String = ""
    Public kaKäufer1kurz As String = ""  ' Namen der Käufer  kurz
    Public kaKäufer2kurz As String = ""
    Public kaKäufer1oT As String = ""  ' Namen der Käufer ohne Titel
    Public kaKäufer2oT As String = ""
    ''' <summary>
    ''' Built near the end of the constructor from first and family names; a shared family name is
    ''' written only once.
    ''' </summary>
    Public kaKäuferkurz As String = ""  '  combi
    Public kaTel1 As String = ""  ' P-Telefonverbindungen der Käufer (f/p, t/m)
    Public kaTel2 As String = ""
    Public kaMobil1 As String = ""
    Public kaMobil2 As String = ""
    Public kaTel1Firma As String = ""  ' F-Telefonverbindungen der Käufer (f/p, t/m)
    Public kaTel2Firma As String = ""
    Public kaMobil1Firma As String = ""
    Public kaMobil2Firma As String = ""
    Public kaFax1 As String = ""  ' P-Telefonverbindungen der Käufer
    Public kaFax2 As String = ""
    Public kaBank As String = ""   ' Bankdaten Käufer
    Public kaKonto As String = ""
    Public kaProjektnr As Long              ' Projektnummer
    Public kaVertragsnr As Long              ' Vertragsnummer Kfv
    ''' <summary>
    ''' Units in output order: all residential units first, then all others, each group in the key
    ''' order of its SortedList rather than the order the query returned.
    ''' </summary>
    Public kaTops As New ArrayList
    ''' <summary>
    ''' Keyed by unit number; SortedList.Add throws ArgumentException on a duplicate key, so the
    ''' same unit number appearing twice in one contract stops the constructor.
    ''' </summary>
    Public kaTopsW As New SortedList
    Public kaTopsWfirst As String = ""
    Public kaTopsWfirstArt As String = ""
    ''' <summary>
    ''' Every unit whose _TOPeinheitenart3 marker is not "1". The narrower lists below are filled
    ''' independently by type code, so one unit can sit in this list and in one of them at the same
    ''' time.
    ''' </summary>
    Public kaTopsTG As New SortedList
    Public kaTopsTGfirst As String = ""
    Public kaTopsTGfirstArt As String = ""
    ''' <summary>
    ''' Subset of kaTopsTG with the type codes EP, AP, AU and AP2; the remaining kaTopsTG units go
    ''' to kaTopsRest.
    ''' </summary>
    Public kaTopsTG2 As New SortedList
    Public kaTopsRest As New SortedList
    Public kaTopsEM As New SortedList
    Public kaTopsFD As New SortedList
    Public kaTopsFL As New SortedList
    Public kaTopsDG As New SortedList
    Public kaTops2R As New SortedList
    ''' <summary>
    ''' Comma-separated unit numbers, residential first; when both groups exist they are joined with
    ''' " und ". kaTopsListeP holds the parification values in the same order, kaTopsListeAP each
    ''' value prefixed by _TOPeinheitenart4.
    ''' </summary>
    Public kaTopsListe As String = ""
    Public kaTopsWListe As String = ""
    Public kaTopsListeP As String = ""
    Public kaTopsListeAP As String = ""
    ''' <summary>
    ''' Non-residential units written as a sentence list: all but the last separated by ", ", the
    ''' last joined with " und ".
    ''' </summary>
    Public kaTGListe As String = ""
    Public kaTGListeP As String = ""
    Public kaTGListeAP As String = ""
    Public kaEMListe As String = ""
    Public kaFDListe As String = ""
    Public kaFLListe As String = ""
    Public kaDGListe As String = ""
    Public ka2RListe As String = ""
    Public kaTG2Liste As String = ""
    Public kaRestListe As String = ""
    Public kaTopEinheitennr As String = ""
    Public kaTopGeschoss As String = ""
    Public kaTopEinheitenart As String = ""
    Public kaBaulos As String = ""
    Public kaBaulosAnschrift As String = ""
    ''' <summary>
    ''' Sums over every unit of the contract; the W and TG variants only count units whose
    ''' _TOPeinheitenart5 marker is "W" or "P" respectively.
    ''' </summary>
    Public kaTopnetto, kaTopnettoW, kaTopnettoTG As Double
    Public kaTopmwst, kaTopmwstW, kaTopmwstTG, kaTopmwstproz As Double
    Public kaTopbrutto, kaTopbruttoW, kaTopbruttoTG As Double
    ''' <summary>
    ''' IST and SOLL sums come from the unit master records (TOPS), not from the contract positions.
    ''' </summary>
    Public kaTopbruttoIST As Double
    Public kaTopbruttoSOLL As Double
    Public kaTopFläche As Double
    ''' <summary>
    ''' Net and gross of contract position -3. kaVertragsgebühr2 receives the net amount only when
    ''' that position's invoice number is not 999999.
    ''' </summary>
    Public kaVertragsgebühr As Double
    Public kaVertragsgebührBrutto As Double
    Public kaVertragsgebühr2 As Double
    Public kaPauschaleRG As Double
    ''' <summary>
    ''' Net amounts of contract positions -2 and -1; both stay 0 when the position does not exist.
    ''' </summary>
    Public kaGreSt, kaEG As Double
    Public kaNutzwert, kaNutzwertW, kaNutzwertTG As Double
    ''' <summary>
    ''' Gross sums per unit category, built in the same loop that fills the category lists.
    ''' </summary>
    Public hipTopNettoW, hipTopNettoTG, hipTopNettoEM, hipTopNettoFD As Double
    Public hipTopBruttoW, hipTopBruttoTG, hipTopBruttoEM, hipTopBruttoFD, hipTopBruttoFL, hipTopBruttoDG, hipTopBrutto2R As Double
    Public kaStatus As String = ""
    Public kaStatusIR As Long = 0
    Public kaKunde As String = ""
    Public kaBezeichnung As String = ""  ' Bezeichnung des Kaufvertrages
    Public kaVertrag As String = ""              ' Zusätzlicher Vertragstext in KF
    Public kaRecht As String = ""                ' Rechtstext
    Public kaZahlung As String = ""              ' Zahlungsbedingungen
    Public kaSkontotage As Long = 0         ' Skontotage
    Public kaSkonto As Double                ' Skontoprozent
    Public kaRabatt As Double
    Public kaMwstproz As Double
    Public kaZahlziel As Long = 0           ' Zahlungsziel in Tagen
    Public kaDatum As Date                   ' Datum der Erfassung des Kaufvertrages
    Public kaUnterschrift As Date            ' Datum der Unterschrift unter dem Kaufvertrages
    Public kaÜbergabe As Date                ' vertraglicher Übergabetermin
    Public kaGrundbuch As Date
    Public kaSteuertyp As String = "" ' Angabe über Vorsteuerabzugsberechtigung
    Public kaUnterzeichnet As Boolean   ' Das übervertragsgebende Objekt wurde  unterzeichnet 
    Public raProjektnr As Long = 0              ' Projektnummer des ReNummerKreises
    Public raProjektlang As String = ""          ' Projektlangbezeichnung
    Public raProjektkurz As String = ""          ' Projektkurzbezeichnung
    Public raProjektStrasse As String = ""       ' Projektstraße
    Public raProjektOrt As String = ""           ' Projektort
    Public raKontoFibu As String = ""            ' KontoNummerFibu des ReNummerKreises
    Public raAdresse As String = ""              ' Adressdaten des Rechnungsempfängers als Anschrift
    Public raName1 As String = ""                ' Namen der Käufer 1
    Public raName2 As String = ""                ' Namen der Käufer 2
    Public raName1oA As String = ""                ' Namen der Käufer ohne Anrede 1
    Public raName2oA As String = ""                ' Namen der Käufer ohne Anrede 2
    Public raName1gebdat As String = ""          ' Namen der Käufer 1 mit Geburtsdatum
    Public raName2gebdat As String = ""          ' Namen der Käufer 2 mit Geburtsdatum

    Public raBanrede1 As String = ""             ' "Sehr geehrter ... " bzw. "Sehr geehrte(r) ..."
    Public raBanrede2 As String = ""             ' "Sehr geehrte ..."
    ''' <summary>
    ''' Combined letter salutation for one or both buyers; the joining style depends on the program
    ''' option PARSY6.x1.
    ''' </summary>
    Public raBanrede As String = ""              ' fertige Briefanrede mit Anredekopplungen
    Public raTreuhänder As String = ""       ' Büro 1
    Public raTreuhänder2 As String = ""
    Public raTreuhänderAnrede As String = ""       ' Büro 1 Anrede
    Public raTreuhänderAnschrift As String = ""       ' Büro 1 mehrzeilig
    Public raTreuhänderAdresse As String = ""       ' Adressdaten Büro 1 einzeilig
    Public raTreuhänderEmail As String = ""       ' E-Mail-Adresse Büro 1
    Public raBank As String = ""                 ' Bankdaten Treuhandkonto der T-Firma
    Public raKonto As String = ""                ' Bank-Kontoinformation Treuhandkonto der T-Firma
    Public raKontoWortlaut As String = ""        ' Kontoinhabung ist inländische T-Firma NICHT die Bank 
    Public raBankBIC As String = ""              ' BIC Treuhandkonto der T-Firma
    Public raKontoIBAN As String = ""            ' IBAN Treuhandkonto der T-Firma
    Public raKontoKomplett As String = ""        ' Bank-Kontoinformation mit Wortlaut und Bankverbindung
    Public raKontobezeichnung As String = ""     ' Bankauszug
    ''' <summary>
    ''' Three-line account text (holder wording, bank, BIC and IBAN) for the account chosen by
    ''' nKontoWahl; the 1z variant is the same text on one line with ", " separators. The PJ
    ''' variants always describe the project account.
    ''' </summary>
    Public raKonto3z As String = ""
    Public raKonto1z As String = ""
    Public raKonto3zPJ As String = ""
    Public raKonto1zPJ As String = ""

    Public raBankP As String = ""                 ' Bankdaten ProjektKonto  der P-Firma
    Public raKontoP As String = ""                ' Bank-Kontoinformation ProjektKonto  der P-Firma

    Public raUid1 As String = ""                ' Uid Nummer Käufer 1
    Public raUid2 As String = ""                ' Uid Nummer Käufer 2
    Public raUid1solo As String = ""                ' Nur Uid Nummer Käufer 1
    Public raUid2solo As String = ""                ' Nur Uid Nummer Käufer 2
    Public raSvnr1 As String = ""                ' Sozialversicherungsnummer Käufer 1
    Public raSvnr2 As String = ""                ' Sozialversicherungsnummer Käufer 2


    Public baBankAnschrift As String = ""        ' Anschrift der Bank für Bankgarantie
    Public baBankAnrede As String = ""           ' Hr. ... bzw. Fr. ...
    Public baBankEmail As String = ""            ' Mailadresse Bank 
    Public baBankgarantie As String = ""         ' Ausstellungsdatum der Bankgarantie als Info für Rechnung
    Public baBankgarantieNr As String = ""         ' EINZIG Nummer der Bankgarantie 
    Public baBankNamenKäufer As String = ""         ' Kaeufer 1 und Käufer 2 mit Titel und Anrede
    Public baBankNamenKäuferoA As String = ""         ' Kaeufer 1 und Käufer 2 ohne Titel und Anrede
    Public baBankBetrag As Double = 0           ' Nennbetrag der Bankgarantie; keine Prozentangabe!!!!!
    Public baBankEinmal As Double = 0           ' Einmalerlag Bankgarantie
    Public baBankgarantieStart As Date      ' Startdatum(Ausstellungsdatum) der Bankgarantie
    Public baBankgarantieEnde As Date       ' Enddatum(Ablaufdatum) der Bankgarantie
    Public baBankGarantieart As String = ""      ' Info ob Einmal-, Mehrmalserlag 
    Public baBank As String = ""                 ' Bankdaten Bankgarantie
    ''' <summary>
    ''' Copied unchanged from the contract field KVKgarantie.
    ''' </summary>
    Public baBankgarantie10 As String = ""           ' Bankgarantieberechtigter jenachdem Kaufpreis unter/über 100% 

    ' für Rechnung
    Public asProzent, bvProzent As Double     ' Abrechnungssumme lt. Prozentsatz, bereits vorgeschrieben
    ''' <summary>
    ''' The as values sum all invoiced positions of the contract, the bv values the same positions
    ''' without the invoice passed to Abrechnungsstand, so as minus bv gives that invoice's share.
    ''' </summary>
    Public asNetto, bvNetto As Double         ' Abrechnungssumme lt. Prozentsatz, bereits vorgeschrieben; netto
    Public asBrutto, bvBrutto As Double       ' Abrechnungssumme lt. Prozentsatz, bereits vorgeschrieben; brutto 
    ''' <summary>
    ''' Contract totals copied from the contract header, independent of the per-unit sums.
    ''' </summary>
    Public kvkNetto, kvkMwst, kvkBrutto As Double       ' Nettowert des KV vor Ausweis als RE
    Public LetztZahltermin As String = ""
    Public LetztZahlterminTH As String = ""
    Public PJübergabe As Date
    ''' <summary>
    ''' Number of building lots in the project; the constructor raises a count of 0 to 1.
    ''' </summary>
    Public pjAnzahlBaulos As Long = 0

    ''' <summary>
    ''' Raw address records of both buyers; kaAD2 keeps its initial empty record when there is no
    ''' second buyer.
    ''' </summary>
    Public kaAD1 As New ADRESSE
    Public kaAD2 As New ADRESSE
    ''' <summary>
    ''' Joined with "-" from project number, first residential unit (or first other unit), contract
    ''' number and buyer 1's address number.
    ''' </summary>
    Public pwaqrcode As String


    ''' <summary>
    ''' Records filled by the constructor and kept for later calls; Abrechnungsstand reads the
    ''' contract's last payment date from rKVK and the project country from rPJ.
    ''' </summary>
    Private rKVK As New KVERTRAG
    Private rPJ As New PROJEKT
    Private rAD As New ADRESSE
    Private KVT As New KVERTRAG_TOPListe
    Private rKVT As New KVERTRAG_TOP
    Private rTOP As New TOPS


    ' Sonderwünsche
    Public kaSWanzahl As Long       ' Anzahl der Sonderwünsche KF
    ''' <summary>
    ''' Sums over all special-wish rows of the contract; the Aktuell fields hold only the values of
    ''' the last row in KSKswnr order.
    ''' </summary>
    Public kaSWbrutto As Double        ' Brutto-Gesamtsumme aller Sonderwünsche beinhaltet die Preisanpassung #
    Public kaSWnetto As Double        ' Netto-Gesamtsumme aller Sonderwünsche beinhaltet die Preisanpassung #
    Public kaSWbruttoAktuell As Double  ' Brutto-Gesamtsumme aller Sonderwünsche beinhaltet die Preisanpassung
    Public kaSWnettoAktuell As Double  ' Netto-Gesamtsumme aller Sonderwünsche beinhaltet die Preisanpassung
    ''' <summary>
    ''' sw values are brutto sums of the special-wish positions -3, -2 and -1 over all wishes; the
    ''' asw values take the row with the highest wish number only.
    ''' </summary>
    Public swRG As Double
    Public swGreSt As Double
    Public swEG As Double
    Public aswRG As Double
    Public aswGreSt As Double
    Public aswEG As Double
    ''' <summary>
    ''' Brutto sums of the special-wish positions 10 to 70, one field per position number in steps
    ''' of ten.
    ''' </summary>
    Public swRate1 As Double
    Public swRate2 As Double
    Public swRate3 As Double
    Public swRate4 As Double
    Public swRate5 As Double
    Public swRate6 As Double
    Public swRate7 As Double

    ' Aktuellster Projektstand
    Public kaAktuellProzent As Double
    ''' <summary>
    ''' Filled by Projektstand: open contract amounts up to the current construction stage, with the
    ''' special wishes added to the amounts but not to the percentage.
    ''' </summary>
    Public kaAktuellBetragNetto As Double
    Public kaAktuellBetragBrutto As Double

    'Beträge gem. Buchhaltungsbelegen
    Public ExtrasNetto, ExtrasMwstproz, ExtrasMwst, ExtrasBrutto As Double
    ''' <summary>
    ''' Filled by ExtrasIT from contract positions grouped by payment type; OW covers open AG, AZ
    ''' and SW positions, OG open SG, OE open EX.
    ''' </summary>
    Public OWNetto, OWMwstproz, OWMwst, OWBrutto As Double
    Public OGNetto, OGMwstproz, OGMwst, OGBrutto As Double
    Public OENetto, OEMwstproz, OEMwst, OEBrutto As Double
    Public AZNetto, AZBrutto As Double

    ''' <summary>
    ''' nKontoWahl selects the account shown on documents: "TH" uses the trustee account from the
    ''' contract or project, "PJ" replaces it with the project account; it is also the key for the
    ''' BANKVERBINDUNG code lookup.
    ''' </summary>
    Sub New(ByVal nVERTRAGSNR As Long, Optional nKontoWahl As String = "TH")

        Dim aAnschrift(3) As String
        Dim i As Integer
        Dim rCP As CODE_POS
        Dim rKVP As KVERTRAG_POS
        Dim rC As CODE_POS
        Dim rKVBG As KVERTRAG_BG
        Dim aABg As Adresse_aufbereitet = Nothing

        ' -1 is a reserved number that skips all database access and fills fixed sample texts.
        If nVERTRAGSNR = -1 Then
            Musterdaten()
            Exit Sub
        End If


        '*******************************************************************************
        kaFname2 = ""

        ' When the contract does not exist the constructor stops here, and every field keeps its
        ' initial value.
        rKVK = rKVK.Read_KVERTRAG(nVERTRAGSNR)
        If rKVK Is Nothing Then
            Exit Sub
        End If

        ' max. Übergabetermin aller EZ
        rPJ = rPJ.Read_PROJEKT(rKVK.KVKprojektnr)
        ' PJübergabe starts at the default Date and ends as the latest of the five project
        ' handover dates.
        If rPJ.PJuegabe > PJübergabe Then PJübergabe = rPJ.PJuegabe
        If rPJ.PJuegabe2 > PJübergabe Then PJübergabe = rPJ.PJuegabe2
        If rPJ.PJuegabe3 > PJübergabe Then PJübergabe = rPJ.PJuegabe3
        If rPJ.PJuegabe4 > PJübergabe Then PJübergabe = rPJ.PJuegabe4
        If rPJ.PJuegabe5 > PJübergabe Then PJübergabe = rPJ.PJuegabe5

        ' Investoren- oder Zwischenfinanzierungsangebot
        If rKVK.KVKsteuertyp > "1" Then
            kaInvestor = 1
        End If
        kaWBF = rKVK.KVKwbf
        kaTopmwstproz = rKVK.KVKmwstproz
        kaStatus = rKVK.KVKstatus
        kaStatusIR = rKVK.KVKstatusIR
        kaDatum = rKVK.KVKdatum
        kaUnterschrift = rKVK.KVKunterschrift
        kaGrundbuch = rKVK.KVKgrundbuch
        kaÜbergabe = rKVK.KVKuebergabe
        kaSteuertyp = rKVK.KVKsteuertyp
        kaUnterzeichnet = rKVK.KVKunterzeichnet   ' Das Objekt wurde  unterzeichnet 
        '*******************************************************************************
        raKontoFibu = rKVK.KVKkonto

        ' Both prepared address objects are built before the raw records are read, because the
        ' e-mail, UID, name and address fields below come from them.
        aa = New Adresse_aufbereitet(rKVK.KVKadnr, "P", False, True)
        ab = New Adresse_aufbereitet(rKVK.KVKadnr2, "P", False, True)

        ' rAD holds buyer 1's record until the buyer 2 block reads the second address into the
        ' same variable.
        rAD = rAD.Read_ADRESSE(rKVK.KVKadnr, False)
        kaAD1 = rAD
        kaSprache = rAD.ADsprache
        ' Salutation and title are looked up with the fixed language "A", while family status and
        ' citizenship use the buyer's own language.
        kaAnrede1 = LadeCodebezeichnung("ANREDE", rAD.ADanrede, "A")
        kaAnrede1w = LadeCodebezeichnung_2("ANREDE", rAD.ADanrede, "A")
        kaVname1 = Trim(rAD.ADvnf2)
        kaFname1 = Trim(rAD.ADznf1)
        kaMname1 = Trim(rAD.ADledname)
        kaFamstand1 = LadeCodebezeichnung("FAMILIENSTAND", rAD.ADfamstand, kaSprache)
        kaTel1 = Trim(rAD.ADtelp)
        kaMobil1 = Trim(rAD.ADmobil1)
        kaTel1Firma = Trim(rAD.ADtelf)
        kaMobil1Firma = Trim(rAD.ADmobil2)
        kaFax1 = Trim(rAD.ADfaxp)
        ' Falls back to the business fax, which is taken without trimming.
        If kaFax1 = "" Then kaFax1 = rAD.ADfaxf
        ' Only a birth date after the fixed cutoff is formatted; otherwise kaGebdat1 stays empty
        ' and kaName1Komplett later ends in " ()".
        If rAD.ADgebdatum > #1/1/1900# Then
            kaGebdat1 = Format(rAD.ADgebdatum, gGebDatfmt)
        End If
        kaGebort1 = rAD.ADgebort
        kaSvnr1 = rAD.ADsvnr
        kaBeruf1 = Trim(rAD.ADberuf)
        kaStaatsb1 = LadeCodebezeichnung("STAATSBÜRGERSCH", rAD.ADstaatsb, kaSprache)

        kaTitel1 = LadeCodebezeichnung("TITEL", rAD.ADtitel, "A")
        kaLandBez1 = LadeCodebezeichnung_2("LAND", rAD.ADland, "A").ToUpper
        kaTelefon1 = Trim(rAD.ADtelp)
        ' Private phone and first mobile are combined: private "111" and mobile "222" give "111 |
        ' 222"; with no private phone only the mobile is used.
        If kaTelefon1 = "" Then
            kaTelefon1 = Trim(rAD.ADmobil1)
        ElseIf rAD.ADmobil1.Length > 0 Then
            kaTelefon1 = kaTelefon1 & " | " & Trim(rAD.ADmobil1)
        End If
        kaTelefonFirma1 = Trim(rAD.ADtelf)
        If kaTelefonFirma1 = "" Then
            kaTelefonFirma1 = Trim(rAD.ADmobil2)
        ElseIf rAD.ADmobil2.Length > 0 Then
            kaTelefonFirma1 = kaTelefonFirma1 & " | " & Trim(rAD.ADmobil2)
        End If
        ' Fallback chain for the single preferred number, starting with the mobile numbers rather
        ' than the landlines.
        aaTelefon1 = rAD.ADmobil1  ' Handy Käufer 1
        If aaTelefon1 = "" Then aaTelefon1 = rAD.ADmobil2   ' Handy Firma Käufer 1
        If aaTelefon1 = "" Then aaTelefon1 = rAD.ADtelp   ' Telefon privat Käufer 1
        If aaTelefon1 = "" Then aaTelefon1 = rAD.ADtelf   ' Telefon Firma Käufer 1

        kaEmail1 = aa.aaEmail
        kaEmail1PEC = aa.aaEmailPEC
        kaHomepage1 = rAD.ADinternet
        ' i is the next free slot in aAnschrift; slot 0 is never used, and every slot after the
        ' street begins with a line feed, so a missing street makes the text start with a line
        ' feed.
        i = 1

        If rAD.ADstrasse <> "" Then
            aAnschrift(1) = Trim(rAD.ADstrasse)
            i = 2
        End If
        If rAD.ADstrobjekt <> "" Then
            aAnschrift(i) = vbLf & Trim(rAD.ADstrobjekt)
            i = i + 1
        End If
        If rAD.ADort <> "" Then
            ' Foreign addresses carry the country code before the postcode: country "D", postcode
            ' "12345" and place "X" give "D 12345 X"; addresses in gUSRland omit it.
            If rAD.ADland <> gUSRland Then
                aAnschrift(i) = vbLf & Trim(rAD.ADland & " " & rAD.ADplz & " " & rAD.ADort)
            Else
                aAnschrift(i) = vbLf & Trim(rAD.ADplz & " " & rAD.ADort)
            End If
        End If
        ' Anschrift mehrzeilig
        For i = 1 To 3
            If aAnschrift(i) <> "" Then kaAnschrift1 = kaAnschrift1 & aAnschrift(i)
        Next

        ' Anschrift einzeilig
        rCP = New CODE_POS
        ' A title code whose first text is longer than one character supplies a prefix title in
        ' CTPtxt2 and a postfix title in CTPtxt3; prefix "Dr." gives "Dr. Vorname Familienname",
        ' postfix "MSc" alone gives "Vorname Familienname, MSc".
        rCP = rCP.Lade_CODE_POS("TITEL", rAD.ADtitel)
        If Len(rCP.CTPtxt1) > 1 Then
            kaTitel1vor = rCP.CTPtxt2         ' Bindestrichtitel vor dem Familiennamen
            kaTitel1nach = rCP.CTPtxt3        ' Nachgestellter Titel
            If rCP.CTPtxt2 <> "" Then
                kaName1Komplett = Trim(rCP.CTPtxt2 & " " & rAD.ADvnf2 & " " & rAD.ADznf1)
                If rCP.CTPtxt3 <> "" Then
                    kaName1Komplett = kaName1Komplett & ", " & rCP.CTPtxt3
                End If
            Else
                kaName1Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1 & ", " & rCP.CTPtxt3)
            End If

        Else
            kaName1Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)
        End If

        ' Namen der Käufer 1 und 2
        kaKäufer1 = kaName1Komplett   ' Titel Namen Geburtsdatum
        kaKäufer1oT = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)          ' ohne Titel
        If Len(rAD.ADvnf2) > 0 Then
            ' Short form uses the first initial and a period with no space, so "Vorname
            ' Familienname" becomes "V.Familienname".
            kaKäufer1kurz = Mid$(rAD.ADvnf2, 1, 1) & "." & rAD.ADznf1
        Else
            kaKäufer1kurz = rAD.ADznf1
        End If
        If rAD.ADledname <> "" Then
            kaName1Komplett = kaName1Komplett & ", geb. " & rAD.ADledname
        End If
        ' The birth date is always appended in parentheses, even when empty.
        kaName1Komplett = kaName1Komplett & " (" & kaGebdat1 & ")"

        ' Bankdaten Käufer 1
        kaBank = Trim(rAD.ADbank)
        ' The BIC follows the bank name directly, with no space before the parenthesis.
        If rAD.ADbankbic <> "" Then
            kaBank = Trim(rAD.ADbank) & "(BIC: " & rAD.ADbankbic & ")"
        End If
        ' kaKonto always starts with "IBAN: ", so a buyer without IBAN leaves exactly that prefix,
        ' which the check after the buyer 2 block relies on.
        kaKonto = "IBAN: " & rAD.ADbankiban
        kaBemerkungen = rAD.ADbemerkung
        kaQuelle = LadeCodebezeichnung("ADRESSHERKUNFT", rAD.ADquelle, "A")
        ' Italian-language buyers get the _2 and _4 variants of the BINDUNG text; everyone else
        ' the first and _3 variants.
        kaFreiKonv = LadeCodebezeichnung("BINDUNG", rKVK.KVKfreikonv, "A")
        If kaSprache = "IT" Then
            kaFreiKonv = LadeCodebezeichnung_2("BINDUNG", rKVK.KVKfreikonv, "A")
        End If
        kaFreiKonvKV = LadeCodebezeichnung_3("BINDUNG", rKVK.KVKfreikonv, "A")
        If kaSprache = "IT" Then
            kaFreiKonvKV = LadeCodebezeichnung_4("BINDUNG", rKVK.KVKfreikonv, "A")
        End If

        ' Everything for buyer 2 runs only when a second address number is stored; otherwise all
        ' buyer 2 fields stay empty.
        If rKVK.KVKadnr2 <> 0 Then
            rAD = rAD.Read_ADRESSE(rKVK.KVKadnr2, False)
            kaAD2 = rAD
            kaAnrede2 = LadeCodebezeichnung("ANREDE", rAD.ADanrede, "A")
            kaAnrede2w = LadeCodebezeichnung_2("ANREDE", rAD.ADanrede, "A")
            kaVname2 = Trim(rAD.ADvnf2)
            kaFname2 = Trim(rAD.ADznf1)
            kaMname2 = Trim(rAD.ADledname)
            kafamstand2 = LadeCodebezeichnung("FAMILIENSTAND", rAD.ADfamstand, kaSprache)
            kaTel2 = Trim(rAD.ADtelp)
            kaMobil2 = Trim(rAD.ADmobil1)
            kaTel2Firma = Trim(rAD.ADtelf)
            kaMobil2Firma = Trim(rAD.ADmobil2)
            kaFax2 = Trim(rAD.ADfaxp)
            If kaFax2 = "" Then kaFax2 = rAD.ADfaxf
            If rAD.ADgebdatum > #1/1/1900# Then
                kaGebdat2 = Format(rAD.ADgebdatum, gGebDatfmt)
            End If
            kaGebort2 = rAD.ADgebort
            kaSvnr2 = rAD.ADsvnr
            kaBeruf2 = Trim(rAD.ADberuf)
            kaStaatsb2 = LadeCodebezeichnung("STAATSBÜRGERSCH", rAD.ADstaatsb, kaSprache)

            kaTitel2 = LadeCodebezeichnung("TITEL", rAD.ADtitel, "A")
            kaLandBez2 = LadeCodebezeichnung_2("LAND", rAD.ADland, "A").ToUpper
            kaTelefon2 = Trim(rAD.ADtelp)
            If kaTelefon2 = "" Then
                kaTelefon2 = Trim(rAD.ADmobil1)
            ElseIf rAD.ADmobil1.Length > 0 Then
                kaTelefon2 = kaTelefon2 & " | " & Trim(rAD.ADmobil1)
            End If
            kaTelefonFirma2 = Trim(rAD.ADtelf)
            If kaTelefonFirma2 = "" Then
                kaTelefonFirma2 = Trim(rAD.ADmobil2)
            ElseIf rAD.ADmobil2.Length > 0 Then
                kaTelefonFirma2 = kaTelefonFirma2 & " | " & Trim(rAD.ADmobil2)
            End If


            aaTelefon2 = rAD.ADmobil1  ' Handy Käufer 2
            If aaTelefon2 = "" Then aaTelefon2 = rAD.ADmobil2   ' Handy Firma Käufer 2
            If aaTelefon2 = "" Then aaTelefon2 = rAD.ADtelp   ' Telefon privat Käufer 2
            If aaTelefon2 = "" Then aaTelefon2 = rAD.ADtelf   ' Telefon Firma Käufer 2

            kaEmail2 = ab.aaEmail
            kaEmail2PEC = ab.aaEmailPEC
            kaHomepage2 = rAD.ADinternet
            ' ReDim clears the slots filled for buyer 1 before buyer 2's address lines are
            ' assembled.
            ReDim aAnschrift(3)
            i = 1

            If rAD.ADstrasse <> "" Then
                aAnschrift(1) = Trim(rAD.ADstrasse)
                i = 2
            End If
            If rAD.ADstrobjekt <> "" Then
                aAnschrift(i) = vbLf & Trim(rAD.ADstrobjekt)
                i = i + 1
            End If
            If rAD.ADort <> "" Then

                If rAD.ADland <> gUSRland Then
                    aAnschrift(i) = vbLf & Trim(rAD.ADland & " " & rAD.ADplz & " " & rAD.ADort)
                Else
                    aAnschrift(i) = vbLf & Trim(rAD.ADplz & " " & rAD.ADort)
                End If
            End If
            For i = 1 To 3
                If aAnschrift(i) <> "" Then kaAnschrift2 = kaAnschrift2 & aAnschrift(i)
            Next

            rC = New CODE_POS
            rC = rC.Lade_CODE_POS("TITEL", rAD.ADtitel)
            If Len(rC.CTPtxt1) > 1 Then
                kaTitel2vor = rC.CTPtxt2
                kaTitel2nach = rC.CTPtxt3
                If rC.CTPtxt2 <> "" Then
                    kaName2Komplett = Trim(rC.CTPtxt2 & " " & rAD.ADvnf2 & " " & rAD.ADznf1)
                    If rC.CTPtxt3 <> "" Then
                        kaName2Komplett = kaName2Komplett & ", " & rC.CTPtxt3
                    End If
                Else
                    kaName2Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1 & ", " & rC.CTPtxt3)
                End If

            Else
                kaName2Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)
            End If

            kaKäufer2 = kaName2Komplett
            kaKäufer2oT = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)
            If Len(rAD.ADvnf2) > 0 Then
                kaKäufer2kurz = Mid$(rAD.ADvnf2, 1, 1) & "." & rAD.ADznf1
            Else
                kaKäufer2kurz = rAD.ADznf1
            End If
            If rAD.ADledname <> "" Then kaName2Komplett = kaName2Komplett & ", geb. " & rAD.ADledname
            kaName2Komplett = kaName2Komplett & " (" & kaGebdat2 & ")"

            ' Remarks and address source of buyer 2 are used only when buyer 1 has none.
            If kaBemerkungen = "" Then
                kaBemerkungen = rAD.ADbemerkung
            End If
            If kaQuelle = "" Then kaQuelle = LadeCodebezeichnung("ADRESSHERKUNFT", rAD.ADquelle, "A")
        End If
        ' When buyer 1 has no IBAN, the bank data is rebuilt from rAD, which at this point is
        ' buyer 2's record if one exists.
        If kaKonto = "IBAN: " Then
            kaBank = Trim(rAD.ADbank)
            If rAD.ADbankbic <> "" Then
                kaBank = Trim(rAD.ADbank) & "(BIC: " & rAD.ADbankbic & ")"
            End If
            kaKonto = "IBAN: " & rAD.ADbankiban
        End If


        ' A buyer without address takes the other buyer's; buyer 2 only receives buyer 1's address
        ' when a second buyer exists.
        If Len(kaAnschrift1) = 0 And Len(kaAnschrift2) <> 0 Then
            kaAnschrift1 = kaAnschrift2
        End If
        If Len(kaAnschrift2) = 0 And Len(kaAnschrift1) <> 0 And rKVK.KVKadnr2 <> 0 Then
            kaAnschrift2 = kaAnschrift1
        End If


        ' Projektnummer (aus KVERTRAGS-Stammdaten)
        kaProjektnr = rKVK.KVKprojektnr
        kaVertragsnr = rKVK.KVKvertragsnr

        ' TEIL 2 Kaufgegenstände
        gSQLlimit = ""
        ' The global gSQLlimit and gSQLwhere are set just before loading the unit list, which
        ' reads them; units are ordered by CTPtxt3 of their unit type descending, then by unit
        ' number.
        gSQLwhere = "WHERE KVTvertragsnr = " & nVERTRAGSNR &
                    " ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, TOPeinheitennr"   '20091126 DESC
        KVT.Load_KVERTRAG_TOP_Liste(gSQLlimit, gSQLwhere, True)
        Dim tmpKVTCount As Integer = KVT.Count_KVERTRAG_TOP

        i = 1
        ' One pass per contract unit; the TOPS record supplies utility value, usable area and the
        ' IST and SOLL prices, the contract unit supplies type codes and contract amounts.
        Do Until i > tmpKVTCount
            rKVT = KVT.Get_KVERTRAG_TOP(i)
            rTOP = rTOP.Read_TOPS(rKVT.KVTprojektnr, rKVT.KVTeinheitennr, "")
            kaNutzwert = kaNutzwert + rTOP.TOPnutzwert
            ' Unit number, building lot and unit type come from the first unit in query order.
            If kaTopEinheitennr = "" Then kaTopEinheitennr = rTOP.TOPeinheitennr
            If kaBaulos = "" Then kaBaulos = rTOP.TOPbaulos
            If kaTopEinheitenart = "" Then kaTopEinheitenart = rTOP.TOPeinheitenart
            ' The building lot address is read once, for the first unit with a lot; without any
            ' lot the project street is used after the loop.
            If kaBaulos <> "" And kaBaulosAnschrift = "" Then
                Dim rBL As New BAULOS
                rBL = rBL.Read_BAULOS(rPJ.PJprojektnr, kaBaulos)
                If rBL IsNot Nothing Then kaBaulosAnschrift = rBL.BLanschrift
            End If
            ' The _TOPeinheitenart3 marker "1" sends a unit to the residential list, any other
            ' value to kaTopsTG, and only the first unit of each group sets the First fields.
            If rKVT._TOPeinheitenart3 <> "1" Then
                ' TOPliste Tiefgarage und andere
                If kaTopsTGfirst = "" Then
                    kaTopsTGfirst = rKVT.KVTeinheitennr
                    kaTopsTGfirstArt = LadeCodebezeichnung("EINHEITENART", rKVT._TOPeinheitenart, kaSprache)
                End If
                kaTopsTG.Add(rKVT.KVTeinheitennr, rKVT)
            Else
                ' TOPliste Wohnungen
                If kaTopsWfirst = "" Then
                    kaTopsWfirst = rKVT.KVTeinheitennr
                    kaTopsWfirstArt = LadeCodebezeichnung("EINHEITENART", rKVT._TOPeinheitenart, kaSprache)
                End If
                kaTopsW.Add(rKVT.KVTeinheitennr, rKVT)
                If kaTopGeschoss = "" Then
                    kaTopGeschoss = LadeCodebezeichnung("GESCHOSS", rKVT._TOPgeschoss, kaSprache)
                End If
                kaNutzwertW = kaNutzwertW + rTOP.TOPnutzwert
                hipTopBruttoW = hipTopBruttoW + rKVT.KVTbrutto
            End If
            ' Non-residential units are split a second time: EP, AP, AU and AP2 go to kaTopsTG2
            ' and count into kaNutzwertTG, all others to kaTopsRest.
            If rKVT._TOPeinheitenart3 <> "1" Then
                If rKVT._TOPeinheitenart = "EP" _
                    Or rKVT._TOPeinheitenart = "AP" _
                    Or rKVT._TOPeinheitenart = "AU" _
                    Or rKVT._TOPeinheitenart = "AP2" Then
                    kaTopsTG2.Add(rKVT.KVTeinheitennr, rKVT)
                    kaNutzwertTG = kaNutzwertTG + rTOP.TOPnutzwert
                    hipTopBruttoTG = hipTopBruttoTG + rKVT.KVTbrutto
                Else
                    ' Liste Rest Tiefgarageneinheiten (nicht EP, AP, AP2 - GIBT ES MOMENTAN NICHT)
                    kaTopsRest.Add(rKVT.KVTeinheitennr, rKVT)
                End If
            End If
            ' Open areas, garden areas, roof areas, second-row units and cellar units are
            ' collected by type code regardless of the residential marker.
            If rKVT._TOPeinheitenart = "FE" Or rKVT._TOPeinheitenart = "FF" Then
                ' Liste Freiflächen TOP
                kaTopsFD.Add(rKVT.KVTeinheitennr, rKVT)
                kaNutzwertW = kaNutzwertW + rTOP.TOPnutzwert
                hipTopBruttoFD = hipTopBruttoFD + rKVT.KVTbrutto
            End If
            If rKVT._TOPeinheitenart = "FL" Then
                kaTopsFL.Add(rKVT.KVTeinheitennr, rKVT)
                kaNutzwertW = kaNutzwertW + rTOP.TOPnutzwert
                hipTopBruttoFL = hipTopBruttoFL + rKVT.KVTbrutto
            End If
            If rKVT._TOPeinheitenart = "PGD" Then
                kaTopsDG.Add(rKVT.KVTeinheitennr, rKVT)
                kaNutzwertW = kaNutzwertW + rTOP.TOPnutzwert
                hipTopBruttoDG = hipTopBruttoDG + rKVT.KVTbrutto
            End If
            If rKVT._TOPeinheitenart = "ZEP" Then
                kaTops2R.Add(rKVT.KVTeinheitennr, rKVT)
                kaNutzwertTG = kaNutzwertTG + rTOP.TOPnutzwert
                hipTopBrutto2R = hipTopBrutto2R + rKVT.KVTbrutto
            End If
            If rKVT._TOPeinheitenart = "K" Or rKVT._TOPeinheitenart = "KE" Then
                kaTopsEM.Add(rKVT.KVTeinheitennr, rKVT)
                kaNutzwertW = kaNutzwertW + rTOP.TOPnutzwert
                hipTopBruttoEM = hipTopBruttoEM + rKVT.KVTbrutto
            End If

            ' Contract net, tax and gross are summed over all units; the W and TG sub-sums use the
            ' separate _TOPeinheitenart5 marker.
            kaTopnetto = kaTopnetto + rKVT.KVTnetto
            kaTopmwst = kaTopmwst + rKVT.KVTmwst
            kaTopbrutto = kaTopbrutto + rKVT.KVTbrutto
            kaTopbruttoIST = kaTopbruttoIST + rTOP.TOPvkISTbrutto
            kaTopbruttoSOLL = kaTopbruttoSOLL + rTOP.TOPvkpreisbrutto
            kaTopFläche = kaTopFläche + rTOP.TOPnutzflaeche
            If rKVT._TOPeinheitenart5 = "W" Then
                kaTopnettoW = kaTopnettoW + rKVT.KVTnetto     '   Netto
                kaTopmwstW = kaTopmwstW + rKVT.KVTmwst      '   Mehrwertsteuerbetrag
                kaTopbruttoW = kaTopbruttoW + rKVT.KVTbrutto   '   Brutto
            End If
            If rKVT._TOPeinheitenart5 = "P" Then
                kaTopnettoTG = kaTopnettoTG + rKVT.KVTnetto     '   Netto
                kaTopmwstTG = kaTopmwstTG + rKVT.KVTmwst      '   Mehrwertsteuerbetrag
                kaTopbruttoTG = kaTopbruttoTG + rKVT.KVTbrutto   '   Brutto
            End If

            i = i + 1
        Loop
        If kaBaulosAnschrift = "" Then kaBaulosAnschrift = rPJ.PJstrasse
        ' GetByIndex returns entries in key order and as Object, so member access is late-bound;
        ' keys compare as strings, so "TOP10" comes before "TOP2".
        Dim tmpCount As Integer = kaTopsW.Count
        i = 1
        Do Until i > tmpCount
            kaTops.Add(kaTopsW.GetByIndex(i - 1))
            If i = 1 Then
                kaTopsListe = kaTopsW.GetByIndex(i - 1).KVTeinheitennr
                kaTopsListeP = kaTopsW.GetByIndex(i - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsW.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsW.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaTopsListe = kaTopsListe & ", " & kaTopsW.GetByIndex(i - 1).KVTeinheitennr
                kaTopsListeP = kaTopsListeP & ", " & kaTopsW.GetByIndex(i - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & ", " & kaTopsW.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsW.GetByIndex(i - 1)._TOPparifizierung
            End If

            i = i + 1
        Loop
        ' At this point kaTopsListeP holds only the residential parification values, which is all
        ' kaTopsWListe keeps.
        kaTopsWListe = kaTopsListeP


        ' " und " is added only when both groups exist: residential "1, 2" and others "P1" and
        ' "P2" give "1, 2 und P1, P2".
        If Len(kaTopsListe) > 0 And kaTopsTG.Count > 0 Then
            kaTopsListe = kaTopsListe & " und "
            kaTopsListeP = kaTopsListeP & " und "
            kaTopsListeAP = kaTopsListeAP & " und "
        End If

        tmpCount = kaTopsTG.Count
        i = 1
        Do Until i > tmpCount
            kaTops.Add(kaTopsTG.GetByIndex(i - 1))
            If i = 1 Then
                kaTopsListe = kaTopsListe & kaTopsTG.GetByIndex(i - 1).KVTeinheitennr
                kaTopsListeP = kaTopsListeP & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & kaTopsTG.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung

            Else
                kaTopsListe = kaTopsListe & ", " & kaTopsTG.GetByIndex(i - 1).KVTeinheitennr
                kaTopsListeP = kaTopsListeP & ", " & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & ", " & kaTopsTG.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung

            End If

            i = i + 1
        Loop

        ' für den Text bei der Abstandserklärung
        tmpCount = kaTopsTG.Count - 1
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaTGListe = kaTopsTG.GetByIndex(i - 1).KVTeinheitennr
                kaTGListeP = kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
                kaTGListeAP = kaTopsTG.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaTGListe = kaTGListe & ", " & kaTopsTG.GetByIndex(i - 1).KVTeinheitennr
                kaTGListeP = kaTGListeP & ", " & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
                kaTGListeAP = kaTGListeAP & ", " & kaTopsTG.GetByIndex(i - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop

        ' A single unit is written alone, without a separator.
        If kaTopsTG.Count = 1 Then
            kaTGListe = kaTopsTG.GetByIndex(kaTopsTG.Count - 1).KVTeinheitennr
            kaTGListeP = kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
            kaTGListeAP = kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
        End If

        If kaTopsTG.Count > 1 Then
            kaTGListe = kaTGListe & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1).KVTeinheitennr
            kaTGListeP = kaTGListeP & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
            kaTGListeAP = kaTGListeAP & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
        End If


        ' Tiefgaragemengen
        tmpCount = kaTopsTG2.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaTG2Liste = kaTopsTG2.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaTG2Liste = kaTG2Liste & vbCrLf & kaTopsTG2.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop
        ' Tiefgaragenmengen (Rest)
        tmpCount = kaTopsRest.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaRestListe = kaTopsRest.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaRestListe = kaRestListe & vbCrLf & kaTopsRest.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop

        ' The remaining category lists join parification values with ", ".
        tmpCount = kaTopsEM.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaEMListe = kaTopsEM.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaEMListe = kaEMListe & ", " & kaTopsEM.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop
        tmpCount = kaTopsFD.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaFDListe = kaTopsFD.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaFDListe = kaFDListe & ", " & kaTopsFD.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop
        tmpCount = kaTopsFL.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaFLListe = kaTopsFL.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaFLListe = kaFLListe & ", " & kaTopsFL.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop
        tmpCount = kaTopsDG.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                kaDGListe = kaTopsDG.GetByIndex(i - 1)._TOPparifizierung
            Else
                kaDGListe = kaDGListe & ", " & kaTopsDG.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop
        tmpCount = kaTops2R.Count
        i = 1
        Do Until i > tmpCount
            If i = 1 Then
                ka2RListe = kaTops2R.GetByIndex(i - 1)._TOPparifizierung
            Else
                ka2RListe = ka2RListe & ", " & kaTops2R.GetByIndex(i - 1)._TOPparifizierung
            End If
            i = i + 1
        Loop

        ' VGB Vertragsgebühr
        rKVP = New KVERTRAG_POS
        rKVP = rKVP.Read_KVERTRAG_POS(nVERTRAGSNR, -3)

        If rKVP IsNot Nothing Then
            kaVertragsgebühr = rKVP.KVPnetto
            kaVertragsgebührBrutto = rKVP.KVPbrutto
            If rKVP.KVParechnungsnr <> 999999 Then
                kaVertragsgebühr2 = rKVP.KVPnetto
            End If
        End If
        kaPauschaleRG = rKVK.KVKpauschRG
        ' Verwaltungskosten
        rKVP = New KVERTRAG_POS
        rKVP = rKVP.Read_KVERTRAG_POS(nVERTRAGSNR, -2)
        If rKVP IsNot Nothing Then
            kaGreSt = rKVP.KVPnetto
        End If

        ' Eigentümerguthaben
        rKVP = New KVERTRAG_POS
        rKVP = rKVP.Read_KVERTRAG_POS(nVERTRAGSNR, -1)
        If rKVP IsNot Nothing Then
            kaEG = rKVP.KVPnetto
        End If
        ' Header totals copied as stored, without comparing them to the unit sums.
        kvkNetto = rKVK.KVKnetto
        kvkMwst = rKVK.KVKmwst
        kvkBrutto = rKVK.KVKbrutto

        ' ******************************************************************
        ' Rechnungsempfänger aufbereiten
        raProjektnr = rKVK.KVKprojektnr     ' Vertragsprojektnummer für RE-Nummernkreis
        raProjektlang = rPJ.PJname
        raProjektkurz = rPJ.PJkurzzeichen
        raProjektStrasse = rPJ.PJstrasse
        raProjektOrt = rPJ.PJort
        ' The postcode goes in front of the place only when the project has one.
        If rPJ.PJplz <> "" Then raProjektOrt = Trim(Trim(rPJ.PJplz) & " " & rPJ.PJort)

        ' Namen der Käufer für RE-Anschrift
        raName1 = aa.aaName
        raName1oA = aa.aaNameoA
        ' ", geb. " is appended even when the birth date is empty.
        raName1gebdat = raName1 & ", geb. " & kaGebdat1
        ' Briefanrede Käufer 1 aufbereiten
        raBanrede1 = aa.aaAnredeP
        raUid1 = aa.aaUID
        raUid1solo = aa.aaUIDsolo
        raSvnr1 = aa.aaSVNR
        kaIBAN1 = aa.aaKontoIBAN

        ' Fibukonto wenn nicht schon aufgrund einer Vorgabe in einem der VK ist
        If Len(raKontoFibu) = 0 Then raKontoFibu = aa.aaKontoFibuDeb

        ' Namen, Anrede  der Käufer 2 für RE-Anschrift
        If rKVK.KVKadnr2 > 0 Then
            raName2 = ab.aaName    ' Titel Name Vorname Geburtsdatum
            raName2oA = ab.aaNameoA    ' Titel Name Vorname ohne Geburtsdatum
            raName2gebdat = raName2 & ", geb. " & kaGebdat2
            ' Briefanrede Käufer 2 aufbereiten
            raBanrede2 = ab.aaAnredeP
            If Len(raKontoFibu) = 0 Then raKontoFibu = ab.aaKontoFibuDeb    ' 20120327
            raUid2 = ab.aaUID   '20120327
            raUid2solo = ab.aaUIDsolo   '20120327
            raSvnr2 = ab.aaSVNR
            kaIBAN2 = ab.aaKontoIBAN

        End If
        ' Treuhänder der Projektempfehlung
        If rPJ.PJadtreuhaender > 0 Then
            Dim rAD1 As New Adresse_aufbereitet(rPJ.PJadtreuhaender, "*", False, True)
            raTreuhänder = rAD1.aaNameoA
            raTreuhänderAnschrift = rAD1.aaAnschrift
            raTreuhänderAnrede = rAD1.aaAnredeP
            raTreuhänderAdresse = rAD1.aaStrasseOrt.Replace(vbLf, ", ")
            raTreuhänderEmail = rAD1.aaEmail
            raTreuhänder2 = rAD1.aaNameoA  ' Herr Mag. RA
            ' Company trustees get the article "die" before the name.
            If rAD1.aaKzFirma = True Then raTreuhänder2 = "die " & rAD1.aaNameoA   ' die T-Firma
        End If
        If raTreuhänderAnschrift = "" Then raTreuhänderAnschrift = "* Treuhänder in Projektstammdaten " & vbLf & "* nicht angegeben"
        If raTreuhänderAnrede = "" Then raTreuhänderAnrede = "* Treuhänder in Projektstammdaten nicht angegeben"

        ' Bankdaten vom Kaufvertrag
        If Len(rKVK.KVKthiban) > 0 Then
            raBank = Trim(rKVK.KVKthbankbez) & "(BIC: " & rKVK.KVKthbic & ")"
            raKonto = "IBAN: " & rKVK.KVKthiban
            raKontoIBAN = rKVK.KVKthiban
            raKontoWortlaut = rKVK.KVKthkontobez

        Else
            If Len(rPJ.PJbankibanTH) > 0 Then
                raBank = Trim(rPJ.PJbankTH) & "(BIC: " & rPJ.PJbankbicTH & ")"
                raKonto = "IBAN: " & rPJ.PJbankibanTH
                raKontoIBAN = rPJ.PJbankibanTH
                raKontoWortlaut = rPJ.PJbankWortlautTH
            Else
                raBank = "* Treuhandkonto fehlt *"
                raKonto = "IBAN: * Treuhandkonto fehlt *"
                raKontoIBAN = "* Treuhandkonto fehlt *"
                raKontoWortlaut = "* Treuhandkonto fehlt *"
            End If

        End If
        ' Bankdaten P-Firma
        raBankP = Trim(rPJ.PJbank) & " (BIC: " & rPJ.PJbankbic & ")"
        raKontoP = "IBAN: " & rPJ.PJbankiban

        ' Annahme P-Firmendaten wenn so vorgegeben
        If nKontoWahl = "PJ" Then
            raBank = raBankP
            raKonto = raKontoP
            raKontoIBAN = rPJ.PJbankiban
            raKontoWortlaut = rPJ.PJbankWortlaut
        End If

        ' Produces "Bank(BIC: X), IBAN: Y", followed by ", lautend auf: Z" when holder wording
        ' exists.
        raKontoKomplett = raBank & ", " & raKonto

        If Len(raKontoWortlaut) > 0 Then
            raKontoKomplett = raKontoKomplett & ", lautend auf: " & raKontoWortlaut
        End If
        ' Kontobezeichnung des RE-Bankkontos
        Dim rccp As New CODE_POS   ' Bankkontobezeichnung
        ' If no code row for nKontoWahl is found, reading CTPmemo1 fails, and the catch writes a
        ' readable message into the field instead.
        rccp = rccp.Lade_CODE_POS("BANKVERBINDUNG", nKontoWahl)
        Try

            raKontobezeichnung = rccp.CTPmemo1
        Catch ex As Exception
            raKontobezeichnung = "Codetabelle BANKVERBINDUNG für " & nKontoWahl & " nicht gefunden!"
        End Try

        ' The three-line text follows the same account choice as raBank: project account for "PJ",
        ' else the contract's trustee account, else the project's trustee account.
        If nKontoWahl = "PJ" Then
            raKonto3z = rPJ.PJbankWortlaut & vbCrLf & rPJ.PJbank & vbCrLf & "BIC " & rPJ.PJbankbic & ", IBAN " & rPJ.PJbankiban
        Else
            If Len(rKVK.KVKthiban) > 0 Then
                raKonto3z = rKVK.KVKthkontobez & vbCrLf & rKVK.KVKthbankbez & vbCrLf & "BIC " & rKVK.KVKthbic & ", IBAN " & rKVK.KVKthiban
            Else
                raKonto3z = rPJ.PJbankWortlautTH & vbCrLf & rPJ.PJbankTH & vbCrLf & "BIC " & rPJ.PJbankbicTH & ", IBAN " & rPJ.PJbankibanTH
            End If

        End If
        ' Vorkehrung null bzw. leer im Text
        If Len(raKonto3z) < 20 Then
            raKonto3z = ""
        End If

        ' Removes the leading CRLF left by empty holder wording; only one CRLF is removed.
        If raKonto3z.StartsWith(vbCrLf) = True Then
            raKonto3z = raKonto3z.Substring(2)
        End If

        ' CRLFs are replaced as a pair, giving one line with ", " separators.
        raKonto1z = raKonto3z.Replace(vbCrLf, ", ")

        ' NEU für TH und PJ
        raKonto3zPJ = rPJ.PJbankWortlaut & vbCrLf & rPJ.PJbank & vbCrLf & "BIC " & rPJ.PJbankbic & ", IBAN " & rPJ.PJbankiban
        If raKonto3zPJ.StartsWith(vbCrLf) = True Then
            raKonto3zPJ = raKonto3zPJ.Substring(2)
        End If

        ' Vorkehrung null bzw. leer im Text
        If Len(raKonto3zPJ) < 20 Then
            raKonto3zPJ = ""
        End If
        raKonto1zPJ = raKonto3zPJ.Replace(vbCrLf, ", ")

        ' Vertrag
        kaKunde = rKVK.KVKkunde
        kaBezeichnung = rKVK.KVKbezeichnung
        kaVertrag = rKVK.KVKglvertrag
        kaRecht = rKVK.KVKglrecht
        kaRabatt = rKVK.KVKrabatt
        kaSkonto = rKVK.KVKskonto
        kaSkontotage = rKVK.KVKskontotage
        kaZahlziel = rKVK.KVKzahlziel
        kaMwstproz = rKVK.KVKmwstproz
        ' Zahlung
        kaZahlung = rKVK.KVKbesonderes
        If kaSkonto > 0 Then
            If kaZahlung <> "" Then kaZahlung = kaZahlung & vbLf
            If kaZahlziel = 0 Then
                kaZahlung = kaZahlung & kaSkontotage & " Tage " & Format(kaSkonto, "#0.0") & " % Skonto "
            Else
                kaZahlung = kaZahlung & kaSkontotage & " Tage " & Format(kaSkonto, "#0.0") & " % Skonto, " & kaZahlziel & " Tage netto"
            End If

        Else
            ' With no skonto and no payment target, an existing special text is left ending in a
            ' line feed.
            If kaZahlung <> "" Then kaZahlung = kaZahlung & vbLf
            If kaZahlziel > 0 Then
                kaZahlung = kaZahlung & kaZahlziel & " Tage netto"
            End If
        End If
        ' Bankgarantie
        rKVBG = New KVERTRAG_BG
        rKVBG = rKVBG.Read_KVERTRAG_BG(nVERTRAGSNR, 1)
        If rKVBG IsNot Nothing Then
            If rKVBG.KVBadnrbankP <> 0 Then
                aABg = New Adresse_aufbereitet(rKVBG.KVBadnrbankP, "H", False, True)
                baBank = aABg.aaNameFirma & vbCrLf & aABg.aaNameoA   ' T-Firma und kostenpflichtiger K
            Else
                If rKVBG.KVBadnrbank <> 0 Then
                    aABg = New Adresse_aufbereitet(rKVBG.KVBadnrbank, "P", True, True)
                    baBank = aABg.aaNameFirma    ' Bank  
                End If
            End If
            If aABg IsNot Nothing Then
                baBankAnschrift = aABg.aaAnschrift
                baBankAnrede = aABg.aaAnredeP
                baBankEmail = aABg.aaEmail
            End If
            baBankgarantie = Format(rKVBG.KVBdatausgestellt, gDatfmt)
            baBankgarantieNr = rKVBG.KVBnummer
            baBankgarantieStart = rKVBG.KVBdatausgestellt
            baBankgarantieEnde = rKVBG.KVBdatablauf
            baBankBetrag = rKVBG.KVBbetrag
            baBankEinmal = rKVBG.KVBeinmalerlag
            ' Guarantee type becomes "Einmalerlag" when a single payment is stored, "fehlt" when
            ' the amount is 0 or no guarantee exists, and stays empty otherwise.
            If baBankEinmal > 0 Then
                baBankGarantieart = "Einmalerlag"
            End If
            If baBankBetrag = 0 Then
                baBankGarantieart = "fehlt"
            End If

        Else
            baBankGarantieart = "fehlt"

        End If

        ' Placeholder texts make missing guarantee data visible in generated documents.
        If baBankAnschrift = "" Then baBankAnschrift = "* Daten für Bankgarantie in " & vbLf & "* Kaufvertrag nicht angegeben"
        If baBankAnrede = "" Then baBankAnrede = "* Daten für Bankgarantie in Kaufvertrag nicht angegeben"
        ' Names are joined with " und " only when buyer 2's name is non-blank after trimming.
        If Trim(raName2).Length > 0 Then
            baBankNamenKäufer = raName1 & " und " & raName2
        Else
            baBankNamenKäufer = raName1
        End If
        If Trim(raName2oA).Length > 0 Then
            baBankNamenKäuferoA = raName1oA & " und " & raName2oA
        Else
            baBankNamenKäuferoA = raName1oA
        End If
        baBankgarantie10 = rKVK.KVKgarantie


        '******************************************************************
        If rKVK.KVKadnr2 > 0 Then
            If kaFname1 = kaFname2 Then
                kaKäuferkurz = kaVname1 & " und " & kaVname2 & " " & kaFname1
            Else
                kaKäuferkurz = kaVname1 & " " & kaFname1 & " und " & kaVname2 & " " & kaFname2
            End If
        Else
            kaKäuferkurz = kaVname1 & " " & kaFname1
        End If
        If Len(kaAnschrift1) > 0 Then
            kaAnschrift1einz = kaAnschrift1.Replace(vbLf, ", ")
        End If
        If Len(kaAnschrift2) > 0 Then
            kaAnschrift2einz = kaAnschrift2.Replace(vbLf, ", ")
        End If
        ' With PARSY6.x1 = "J" both salutations share one line and the second loses its capital:
        ' "Sehr geehrter Herr X," and "Sehr geehrte Frau Y," give "Sehr geehrter Herr X, sehr
        ' geehrte Frau Y,". A second salutation ending in "!" keeps its capital; other settings
        ' put it on a new line.
        If Trim(raBanrede2).Length > 0 Then
            If Programmoptionen.PARSY6.x1 = "J" Then
                If raBanrede2.EndsWith("!") = False Then
                    raBanrede = raBanrede1 & " " & raBanrede2.Substring(0, 1).ToLower & raBanrede2.Substring(1)
                Else
                    raBanrede = raBanrede1 & " " & raBanrede2
                End If
            Else
                raBanrede = raBanrede1 & vbCrLf & raBanrede2

            End If
        Else
            raBanrede = raBanrede1
        End If
        ' ab's address is read even when there is no second buyer.
        kaAnschrift1neu = aa.aaStrasseOrt
        kaAnschrift2neu = ab.aaStrasseOrt
        ' Anrede erste Zeile sehr geehrte(n) Hr./Fr....
        Dim anredeZeile As String

        ' Salutation line for the address block: two buyers with equal texts give "An", different
        ' texts are joined with " und ", and PARVK6.x2 = "F" replaces any two-buyer line with
        ' "Familie".
        If Trim(kaAnrede1w) <> "" Then
            anredeZeile = Trim(kaAnrede1w)
        Else
            anredeZeile = ""
        End If

        If rKVK.KVKadnr2 <> 0 Then
            If kaAnrede1w = kaAnrede2w And Trim(kaAnrede1w) <> "" Then
                anredeZeile = "An"
            End If
            If kaAnrede1w <> kaAnrede2w And Trim(kaAnrede2w) <> "" Then
                If anredeZeile = "" Then
                    anredeZeile = Trim(kaAnrede2w)
                Else
                    anredeZeile = anredeZeile & " und " & kaAnrede2w
                End If
            End If

            If Programmoptionen.PARVK6.x2 = "F" Then anredeZeile = "Familie"
        End If

        ' The line feed separates the salutation line from the names; without a salutation no
        ' empty line is produced.
        If Len(anredeZeile) > 0 Then anredeZeile = anredeZeile & vbLf
        ' The invoice address is buyer 1's, except when buyer 1's ADzuskennz is "2" and a second
        ' buyer exists; then buyer 2's address is used if it has a place. In that case the
        ' second-address fields stay empty.
        If aa._AD.ADzuskennz <> "2" Or rKVK.KVKadnr2 = 0 Then  ' Nur wenn Firma oder kein Käufer 2
            raAdresse = aa.aaStrasseOrt
            kaStrasse = aa.aaStrasse
            kaLand = aa.aaLand
            kaPLZ = aa.aaPlz
            kaOrt = aa.aaOrt
            kaOrtSolo = aa.aaOrtsolo
            kaStrasse2 = ab.aaStrasse
            kaLand2 = ab.aaLand
            kaPLZ2 = ab.aaPlz
            kaOrt2 = ab.aaOrt
            kaOrt2Solo = ab.aaOrtsolo

        Else
            If ab.aaOrt <> "" Then
                ' Dat wennst in AD2 schaust, dann schaust du eh nur, ob da irgendwo ein Ort drinsteht, wenn ja, dann steht eh alles drinnen.
                ' Also für mich klar: Wenn "ab"+"ort" nicht 0 ist, dann ist die RE dort hin, ansonsten dort, wo Du es erwartest.
                raAdresse = ab.aaStrasseOrt
                kaStrasse = ab.aaStrasse
                kaLand = ab.aaLand
                kaPLZ = ab.aaPlz
                kaOrt = ab.aaOrt
                kaOrtSolo = ab.aaOrtsolo
            Else
                raAdresse = aa.aaStrasseOrt
                kaStrasse = aa.aaStrasse
                kaLand = aa.aaLand
                kaPLZ = aa.aaPlz
                kaOrt = aa.aaOrt
                kaOrtSolo = aa.aaOrtsolo
                kaStrasse2 = ab.aaStrasse
                kaLand2 = ab.aaLand
                kaPLZ2 = ab.aaPlz
                kaOrt2 = ab.aaOrt
                kaOrt2Solo = ab.aaOrtsolo
            End If
        End If
        If rKVK.KVKadnr2 <> 0 Then
            ' Names longer than 50 characters in the form "V1 F1 und V2 F2" break after " und " so
            ' the address block stays narrow.
            If Len(kaVname1 & " " & kaFname1 & " und " & kaVname2 & " " & kaFname2) > 50 Then
                kaKäuferAnschrift = anredeZeile & raName1oA & " und " & vbLf & raName2oA & vbLf & raAdresse
                kaKäuferKomplett = raName1oA & " und " & vbLf & raName2oA & vbLf & raAdresse
            Else
                kaKäuferAnschrift = anredeZeile & raName1oA & " und " & raName2oA & vbLf & raAdresse
                kaKäuferKomplett = raName1oA & " und " & raName2oA & vbLf & raAdresse
            End If
        Else
            ' A single company buyer is written as title and family name, then the first-name
            ' field on the next line.
            If aa.aaKzFirma = True Then
                kaKäuferAnschrift = anredeZeile & Trim(kaTitel1 & " " & kaFname1 & vbCrLf & kaVname1) & vbLf & raAdresse
                kaKäuferKomplett = Trim(kaTitel1 & " " & kaFname1 & vbCrLf & kaVname1) & vbLf & raAdresse
            Else
                kaKäuferAnschrift = anredeZeile & raName1oA & vbLf & raAdresse
                kaKäuferKomplett = raName1oA & vbLf & raAdresse
            End If
        End If
        ' CRLF is replaced before LF; in the other order each CRLF would leave a stray CR before
        ' the comma.
        kaKäuferKomplett = kaKäuferKomplett.Replace(vbCrLf, ", ")
        kaKäuferKomplett = kaKäuferKomplett.Replace(vbLf, ", ")
        ' Foreign buyers get the country name in capitals as the last address line.
        If aa.aaLand <> gUSRland Then kaKäuferAnschrift = kaKäuferAnschrift & vbLf & Trim(LadeCodebezeichnung_2("LAND", aa.aaLand, "A").ToUpper)

        ' The contact person is optional and read only when the contract stores a third address
        ' number.
        If rKVK.KVKadnr3 <> 0 Then
            Dim aA3 As New Adresse_aufbereitet(rKVK.KVKadnr3, "*", False, True)
            kaKontaktName = aA3.aaNameoA
            kaKontaktAnschrift = aA3.aaAnschrift
            kaKontaktStrasseOrt = aA3.aaStrasseOrt
            kaKontaktBriefanrede = aA3.aaAnredeP
            kaKontaktTelEmail = aA3.aaMobil1
            Dim lCnt As Int64 = 1
            If kaKontaktTelEmail = "" Then
                kaKontaktTelEmail = aA3.aaMobil2
                lCnt = 1
            Else
                If aA3.aaMobil2 <> "" Then
                    kaKontaktTelEmail = kaKontaktTelEmail & vbCrLf & aA3.aaMobil2
                    lCnt = 2
                End If
            End If
            If kaKontaktTelEmail = "" Then
                kaKontaktTelEmail = aA3.aaTelp
                lCnt = 1
            Else
                ' lCnt counts the phone numbers already listed. At most two numbers are shown, in
                ' the order mobile 1, mobile 2, private, business. The e-mail is always added
                ' after them. For example, with both mobiles and a private phone set, the text is
                ' mobile 1, mobile 2 and the e-mail.
                If aA3.aaTelp <> "" And lCnt < 2 Then
                    kaKontaktTelEmail = kaKontaktTelEmail & vbCrLf & aA3.aaTelp
                    lCnt = lCnt + 1
                End If
            End If
            If kaKontaktTelEmail = "" Then
                kaKontaktTelEmail = aA3.aaTelf
                lCnt = 1
            Else
                If aA3.aaTelf <> "" And lCnt < 2 Then
                    kaKontaktTelEmail = kaKontaktTelEmail & vbCrLf & aA3.aaTelf
                    lCnt = lCnt + 1
                End If
            End If
            If kaKontaktTelEmail = "" Then
                kaKontaktTelEmail = aA3.aaEmail
            Else
                If aA3.aaEmail <> "" Then kaKontaktTelEmail = kaKontaktTelEmail & vbCrLf & aA3.aaEmail
            End If
        End If

        ' Counts the project's building lots over the shared connection; the result passes through
        ' CheckDBNull and is stored in a Long.
        Dim sqlt As String = "select count(*) as AnzBL from BAULOS where BLprojektnr = " & rKVK.KVKprojektnr
        Dim rcmdt As New OleDb.OleDbCommand(sqlt, gCnn)
        Dim adrt As OleDb.OleDbDataReader = rcmdt.ExecuteReader
        If adrt.HasRows Then
            adrt.Read()
            pjAnzahlBaulos = CheckDBNull(adrt!AnzBL, enumObjectType.StrType)
        End If
        adrt.Close()
        If pjAnzahlBaulos = 0 Then pjAnzahlBaulos = 1
        ' Project 12, first unit "W1", contract 345 and address 678 give "12-W1-345-678"; with no
        ' units at all the unit part is empty, "12--345-678".
        pwaqrcode = rPJ.PJprojektnr & "-"
        If kaTopsWfirst <> "" Then
            pwaqrcode = pwaqrcode & kaTopsWfirst & "-"
        Else
            pwaqrcode = pwaqrcode & kaTopsTGfirst & "-"
        End If
        pwaqrcode = pwaqrcode & nVERTRAGSNR & "-" & rKVK.KVKadnr

    End Sub

    ''' <summary>
    ''' Invoice numbers strictly between 0 and 999999 count as invoiced. With invoices 1 and 2
    ''' netting 1000 and 500 and nRENR = 2, as gives 1500 and bv 1000. Relies on rKVK and rPJ from
    ''' the constructor.
    ''' </summary>
    Sub Abrechnungsstand(ByVal nVertragsnr As Long, ByVal nRENR As Long)
        Try
            ' aktuelle Summen und Abrechnungsstand in Historie Summen
            Dim sqlt As String = "select SUM(KVPnetto) as Netto, SUM(KVPbrutto) as Brutto, SUM(KVPanteilproz) as Prozent " &
                "from KVERTRAG_POS " &
                "where KVParechnungsnr > 0 and KVParechnungsnr < 999999 and KVPvertragsnr = " & nVertragsnr
            Dim rcmdt As New OleDb.OleDbCommand(sqlt, gCnn)
            Dim adrt As OleDb.OleDbDataReader = rcmdt.ExecuteReader
            If adrt.HasRows Then
                adrt.Read()
                asNetto = CheckDBNull(adrt!Netto, enumObjectType.CurType)
                asBrutto = CheckDBNull(adrt!Brutto, enumObjectType.CurType)
                asProzent = CheckDBNull(adrt!Prozent, enumObjectType.CurType)
            End If
            adrt.Close()
            ' Abrechnungsstand Vorsummen, von AS abziehen = bvNetto/bvBrutto/bvProzent
            sqlt = "select SUM(KVPnetto) as Netto, SUM(KVPbrutto) as Brutto, SUM(KVPanteilproz) as Prozent " &
                "from KVERTRAG_POS " &
                "where KVParechnungsnr > 0 and KVParechnungsnr < 999999 and KVPvertragsnr = " & nVertragsnr &
                " AND KVParechnungsnr <> " & nRENR
            rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
            adrt = rcmdt.ExecuteReader
            If adrt.HasRows Then
                adrt.Read()
                bvNetto = CheckDBNull(adrt!Netto, enumObjectType.CurType)
                bvBrutto = CheckDBNull(adrt!Brutto, enumObjectType.CurType)
                bvProzent = CheckDBNull(adrt!Prozent, enumObjectType.CurType)
            End If
            adrt.Close()


            ' letzter Zahltermin aus Kaufvertrag
            LetztZahltermin = LadeCodebezeichnung("ZAHLUNGSTERMIN", rKVK.KVKletztzahltermin, rPJ.PJland)
            ' The _3 variant of the last payment date text falls back to the plain one when empty.
            LetztZahlterminTH = LadeCodebezeichnung_3("ZAHLUNGSTERMIN", rKVK.KVKletztzahltermin, rPJ.PJland)
            If LetztZahlterminTH = "" Then LetztZahlterminTH = LetztZahltermin

        Catch ex As Exception
            ' Any failure, including a missing contract record, ends up as message text in
            ' LetztZahltermin instead of being raised.
            LetztZahltermin = "Fehler in Routine Abrechnungsstand: " & ex.Message

        End Try

    End Sub

    ''' <summary>
    ''' Only the count is reset here; kaSWnetto and kaSWbrutto are added to, so they include
    ''' whatever they held before the call.
    ''' </summary>
    Sub Sonderwünsche(ByVal nVertragsnr As Long)
        kaSWanzahl = 0       ' Anzahl der Sonderwünsche
        Try

            Dim sqlt As String = "select KSKnetto, KSKbrutto from KVERTRAG_SWK " &
                                 "WHERE KSKvertragsnr = " & nVertragsnr &
                                 " ORDER BY KSKswnr"

            Dim rcmdt As New OleDb.OleDbCommand(sqlt, gCnn)
            Dim adrt As OleDb.OleDbDataReader = rcmdt.ExecuteReader
            If adrt.HasRows Then
                Do While adrt.Read
                    kaSWanzahl += 1
                    kaSWnettoAktuell = CheckDBNull(adrt!KSKnetto, enumObjectType.CurType)
                    kaSWbruttoAktuell = CheckDBNull(adrt!KSKbrutto, enumObjectType.CurType)
                    kaSWnetto += CheckDBNull(adrt!KSKnetto, enumObjectType.CurType)
                    kaSWbrutto += CheckDBNull(adrt!KSKbrutto, enumObjectType.CurType)
                Loop
            End If
            adrt.Close()
            ' aktueller Verrechnungsstand in Abrechnungssummen und später bvNetto und bvBrutto
            sqlt = "SELECT " &
          "(SELECT TOP 1 KSPbrutto FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -3 ORDER BY KSPswnr DESC) as aSWrg," &
          "(SELECT TOP 1 KSPbrutto FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -2 ORDER BY KSPswnr DESC) as aSWgrest," &
          "(SELECT TOP 1 KSPbrutto FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -1 ORDER BY KSPswnr DESC) as aSWeg," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -3) as SWrg," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -2) as SWgrest," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = -1) as SWeg," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 10) as SWr1," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 20) as SWr2," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 30) as SWr3," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 40) as SWr4," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 50) as SWr5," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 60) as SWr6," &
          "(SELECT sum(KSPbrutto) FROM KVERTRAG_SWP WHERE KSPvertragsnr = " & nVertragsnr & " AND KSPposnr = 70) as SWr7"

            rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
            adrt = rcmdt.ExecuteReader
            If adrt.HasRows Then
                adrt.Read()
                aswRG = CheckDBNull(adrt!aSWrg, enumObjectType.CurType)
                aswGreSt = CheckDBNull(adrt!aSWgrest, enumObjectType.CurType)
                aswEG = CheckDBNull(adrt!aSWeg, enumObjectType.CurType)

                swRG = CheckDBNull(adrt!SWrg, enumObjectType.CurType)
                swGreSt = CheckDBNull(adrt!SWgrest, enumObjectType.CurType)
                swEG = CheckDBNull(adrt!SWeg, enumObjectType.CurType)
                swRate1 = CheckDBNull(adrt!SWr1, enumObjectType.CurType)
                swRate2 = CheckDBNull(adrt!SWr2, enumObjectType.CurType)
                swRate3 = CheckDBNull(adrt!SWr3, enumObjectType.CurType)
                swRate4 = CheckDBNull(adrt!SWr4, enumObjectType.CurType)
                swRate5 = CheckDBNull(adrt!SWr5, enumObjectType.CurType)
                swRate6 = CheckDBNull(adrt!SWr6, enumObjectType.CurType)
                swRate7 = CheckDBNull(adrt!SWr7, enumObjectType.CurType)
            End If
            adrt.Close()


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The rPJ parameter hides the field of the same name, so the caller chooses which project's
    ''' dates set the stage.
    ''' </summary>
    Sub Projektstand(ByVal rPJ As PROJEKT, ByVal nVertragsnr As Long)
        Dim nMaxStand As Long = 10   ' maxStand Erst-ins Grundbuch
        Dim rKV As New KVERTRAG
        rKV = rKV.Read_KVERTRAG(nVertragsnr)

        Try
            ' Each stage date that is set and already past raises the limit, and later checks
            ' overwrite earlier ones: rough construction and installation done but windows open
            ' gives 30; a past completion date gives 70 whatever else is set.
            If rPJ.PJrohbau > #1/1/2000# And rPJ.PJrohbau < Now Then nMaxStand = 20
            If rPJ.PJinstall > #1/1/2000# And rPJ.PJinstall < Now Then nMaxStand = 30
            If rPJ.PJfenster > #1/1/2000# And rPJ.PJfenster < Now Then nMaxStand = 40
            ' nur bei Wohnungen: bezogen Ermittlung analog Verwaltungsbeginn in KF!!!
            If rKV.KVKuebergabe > #1/1/2000# And rKV.KVKuebergabe < Now Then nMaxStand = 50  ' Wohnung laut Vertrag bezogen
            If rPJ.PJfertigdat > #1/1/2000# And rPJ.PJfertigdat < Now Then nMaxStand = 70  ' Fertigstellungsmeldung

            ' Sums the open (invoice number 0) V positions from position 1 up to the reached
            ' stage.
            Dim sqlt As String = "select max(KVPposnr) as Posnr, sum(KVPanteilproz) as Prozent, sum(KVPnetto) as Netto,sum(KVPbrutto) as Brutto " &
                "from KVERTRAG_POS " &
                "WHERE KVPvertragsnr = " & nVertragsnr &
                " AND KVPpositionsart = 'V'" &
                " AND KVPposnr > 0" &
                " AND KVParechnungsnr = 0 AND KVPposnr <= " & nMaxStand
            Dim rcmdt As New OleDb.OleDbCommand(sqlt, gCnn)
            Dim adrt As OleDb.OleDbDataReader = rcmdt.ExecuteReader
            If adrt.HasRows Then
                adrt.Read()
                kaAktuellBetragNetto = CheckDBNull(adrt!Netto, enumObjectType.CurType)
                kaAktuellBetragBrutto = CheckDBNull(adrt!Brutto, enumObjectType.CurType)
                kaAktuellProzent = CheckDBNull(adrt!Prozent, enumObjectType.CurType)
            End If
            adrt.Close()

            ' dazu immer auch noch die Sonderwünsche
            sqlt = "select sum(KSPanteilproz) as Prozent, sum(KSPnetto) as Netto,sum(KSPbrutto) as Brutto " &
                   "from KVERTRAG_SWP " &
                   "WHERE KSPvertragsnr = " & nVertragsnr &
                   " AND KSPposnr > 0" &
                   " AND KSParechnungsnr = 0 AND KSPposnr <= " & nMaxStand
            rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
            adrt = rcmdt.ExecuteReader
            If adrt.HasRows Then
                adrt.Read()
                kaAktuellBetragNetto += CheckDBNull(adrt!Netto, enumObjectType.CurType)
                kaAktuellBetragBrutto += CheckDBNull(adrt!Brutto, enumObjectType.CurType)
            End If
            adrt.Close()
        Catch ex As Exception
            ' On any error all three stage values are zeroed rather than left partly filled.
            kaAktuellProzent = 0
            kaAktuellBetragBrutto = 0
            kaAktuellBetragNetto = 0
        End Try

    End Sub

    ''' <summary>
    ''' Each aggregate query returns one row. Net, rate and tax are assigned, but brutto is added to
    ''' its field, so repeated calls grow the brutto totals. The tax rate is the highest among the
    ''' positions.
    ''' </summary>
    Sub ExtrasIT(ByVal nVertragsnr As Long)
        Dim sqlt As String = "select sum(KVPnetto) as netto, max(KVPmwstproz) as mwstp, sum(KVPmwst) as mwst, sum(KVPbrutto) as brutto " &
                   "from KVERTRAG_POS " &
                   "WHERE KVPvertragsnr = " & nVertragsnr &
                   " AND KVPpositionsart <> 'V'"
        Dim rcmdt As New OleDb.OleDbCommand(sqlt, gCnn)
        Dim adrt As OleDb.OleDbDataReader = rcmdt.ExecuteReader
        If adrt.HasRows Then
            Do While adrt.Read
                ExtrasNetto = CheckDBNull(adrt!netto, enumObjectType.CurType)
                ExtrasMwstproz = CheckDBNull(adrt!mwstp, enumObjectType.CurType)
                ExtrasMwst = CheckDBNull(adrt!mwst, enumObjectType.CurType)
                ExtrasBrutto += CheckDBNull(adrt!brutto, enumObjectType.CurType)
            Loop
        End If
        adrt.Close()

        ' Open positions only (invoice number 0), grouped by payment type: AG, AZ and SW here,
        ' then SG, then EX.
        sqlt = "select sum(KVPnetto) as netto, max(KVPmwstproz) as mwstp, sum(KVPmwst) as mwst, sum(KVPbrutto) as brutto " &
                   "from KVERTRAG_POS " &
                   "WHERE KVPvertragsnr = " & nVertragsnr &
                   " AND KVParechnungsnr = 0 and KVPzahlung in ('AG','AZ','SW')"
        rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
        adrt = rcmdt.ExecuteReader
        If adrt.HasRows Then
            Do While adrt.Read
                OWNetto = CheckDBNull(adrt!netto, enumObjectType.CurType)
                OWMwstproz = CheckDBNull(adrt!mwstp, enumObjectType.CurType)
                OWMwst = CheckDBNull(adrt!mwst, enumObjectType.CurType)
                OWBrutto += CheckDBNull(adrt!brutto, enumObjectType.CurType)
            Loop
        End If
        adrt.Close()

        sqlt = "select sum(KVPnetto) as netto, max(KVPmwstproz) as mwstp, sum(KVPmwst) as mwst, sum(KVPbrutto) as brutto " &
                   "from KVERTRAG_POS " &
                   "WHERE KVPvertragsnr = " & nVertragsnr &
                   " AND KVParechnungsnr = 0 and KVPzahlung = 'SG'"
        rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
        adrt = rcmdt.ExecuteReader
        If adrt.HasRows Then
            Do While adrt.Read
                OGNetto = CheckDBNull(adrt!netto, enumObjectType.CurType)
                OGMwstproz = CheckDBNull(adrt!mwstp, enumObjectType.CurType)
                OGMwst = CheckDBNull(adrt!mwst, enumObjectType.CurType)
                OGBrutto += CheckDBNull(adrt!brutto, enumObjectType.CurType)
            Loop
        End If
        adrt.Close()
        sqlt = "select sum(KVPnetto) as netto, max(KVPmwstproz) as mwstp, sum(KVPmwst) as mwst, sum(KVPbrutto) as brutto " &
                   "from KVERTRAG_POS " &
                   "WHERE KVPvertragsnr = " & nVertragsnr &
                   " AND KVParechnungsnr = 0 and KVPzahlung = 'EX'"
        rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
        adrt = rcmdt.ExecuteReader
        If adrt.HasRows Then
            Do While adrt.Read
                OENetto = CheckDBNull(adrt!netto, enumObjectType.CurType)
                OEMwstproz = CheckDBNull(adrt!mwstp, enumObjectType.CurType)
                OEMwst = CheckDBNull(adrt!mwst, enumObjectType.CurType)
                OEBrutto += CheckDBNull(adrt!brutto, enumObjectType.CurType)
            Loop
        End If
        adrt.Close()

        ' AZ counts AG and AZ positions whether invoiced or not, plus SG and SW positions that
        ' already carry an invoice number.
        sqlt = "select sum(KVPnetto) as netto, sum(KVPbrutto) as brutto " &
                   "from KVERTRAG_POS " &
                   "WHERE KVPvertragsnr = " & nVertragsnr &
                   " AND ( KVPzahlung in ('AG','AZ') or (KVPzahlung in ('SG','SW') and KVParechnungsnr<>0) )"
        rcmdt = New OleDb.OleDbCommand(sqlt, gCnn)
        adrt = rcmdt.ExecuteReader
        If adrt.HasRows Then
            Do While adrt.Read
                AZNetto = CheckDBNull(adrt!netto, enumObjectType.CurType)
                AZBrutto += CheckDBNull(adrt!brutto, enumObjectType.CurType)
            Loop
        End If
        adrt.Close()
    End Sub

    ''' <summary>
    ''' Fills only the names, addresses, phone texts, sample totals and two units that templates
    ''' need for a preview; all other fields keep their initial values.
    ''' </summary>
    Private Sub Musterdaten()
        kaAnrede1 = "Herr"   ' la
        kaAnrede2 = "Frau"   ' la
        kaVname1 = "Max"   ' la
        kaVname2 = "Pia"   ' la
        kaFname1 = "Mustermann"   ' la
        kaFname2 = "Mustermann"   ' la
        kaMname1 = ""    ' la
        kaMname2 = "Musterfrau"   ' la
        kaTitel1 = "Dr."   ' la
        kaTitel2 = "Mag."   ' la
        kaGebdat1 = "01.01.1901"   ' la
        kaGebdat2 = "02.02.1902"   ' la
        kaBeruf1 = "Kfm. Angestellter"   ' la
        kaBeruf2 = "Physiotherapeutin"   ' la
        kaStaatsb1 = "Österreich"   ' la
        kaStaatsb2 = "Deutsch"   ' la
        kaAnschrift1 = "Musterstrasse 4711" & vbLf & "D 4711 Musterstadt"   ' la
        kaAnschrift2 = "Musterstrasse 4711" & vbLf & "D 4711 Musterstadt"   ' la
        kaAnschrift1einz = kaAnschrift1.Replace(vbLf, ", ")   ' la
        kaAnschrift2einz = kaAnschrift2.Replace(vbLf, ", ")   ' la


        kaTelefon1 = "Privat-/Mobil Max Mustermann"  ' im Rumpfdokument
        kaTelefon2 = "Privat-/Mobil Pia Mustermann"  ' im Rumpfdokument

        kaTelefonFirma1 = "Firma-/Mobil Max Mustermann"  ' la
        kaTelefonFirma2 = "Firmat-/Mobil Pia Mustermann"  ' la


        kaName1Komplett = "Dr. Max Mustermann (01.01.1901)"   ' la
        kaName2Komplett = "Mag. Pia Mustermann  geb. Musterfrau (02.02.1902)"   ' la


        kaBank = "# Bankverbindung #"   ' im Rumpfdokument
        kaKonto = "# Kontonummer #"   ' im Rumpfdokument
        kaTopnetto = 135416.66   ' la
        kaTopmwst = 27083.34   ' la
        kaTopbrutto = 162500   ' la
        raName1 = "Herr Dr. Max Mustermann"
        raName2 = "Frau Mag. Pia Mustermann"
        baBankNamenKäufer = "Herrn Dr. Max Mustermann und Frau Mag. Pia Mustermann"
        kaKäuferKomplett = raName1 & ", " & kaAnschrift1einz & " und " & raName2 & ", " & kaAnschrift2einz
        kaKäuferAnschrift = "Frau und Herrn" & vbLf & "Mag. Pia Mustermann und " & vbLf & "Dr. Max Mustermann" & vbLf & kaAnschrift1

        Dim tmprTOP As New KVERTRAG_TOP
        tmprTOP.KVTeinheitennr = "TOP01"
        kaTops.Add(tmprTOP)

        tmprTOP.KVTeinheitennr = "TOP02"
        kaTops.Add(tmprTOP)
    End Sub
End Class
