' Turns one stored address record, together with its linked record, into finished text for
' letters, faxes and lists: salutations, names with titles, multi-line and one-line postal blocks,
' and phone, bank and tax fields. All the work happens in the constructor. It reads the record by
' number and resolves the salutation and title code rows for the record and its linked record. It
' then fills numbered line slots according to a delivery mode (P, F, H, C or 2) and joins those
' slots into the public strings. For a record with a partner link, the constructor calls itself
' once for the partner, with nFirst False, and merges the partner's salutation and name.
Imports GCON.syKonstanten
Imports CALTEZO.A_BO


''' <summary>
''' Holds only results. Each public field is set during construction and is not recomputed later. A
''' string field that the chosen mode never assigns stays Nothing, which VB string comparison treats
''' as equal to "".
''' </summary>
Public Class Adresse_aufbereitet

    ''' <summary>
    ''' aaAnschrift joins every filled slot of the full line array. aaAnschriftSolo joins the
    ''' parallel array that leaves out the partner additions. aaAnschrFax joins only the slots up to
    ''' the marker i, which is the salutation and name part. aaNameFirma and aaNameFirma2z hold the
    ''' linked record's name on one line or on two lines. aaFax holds the fax number chosen for the
    ''' mode.
    ''' </summary>
    Public aaAnschrift, aaAnschriftSolo, aaAnschrFax, aaNameFirma, aaNameFirma2z, aaFax As String
    ''' <summary>
    ''' aaName is the full name with salutation word and titles. aaFirma is the ADsube of the linked
    ''' record, set only when that record has type F. aaAnrede is the letter salutation, taken from
    ''' ADbriefa when filled, otherwise built from the salutation code pattern, and extended with
    ''' the partner's salutation.
    ''' </summary>
    Public aaName, aaFirma, aaAnrede As String

    ''' <summary>
    ''' Salutation of this record alone, copied before any partner salutation is appended to
    ''' aaAnrede.
    ''' </summary>
    Public aaAnredeP As String
    ''' <summary>
    ''' True when ADbriefa is empty. Only then is aaAnrede built from the code pattern, so a stored
    ''' letter salutation is not replaced by it.
    ''' </summary>
    Private aaAnredeFlag As Boolean

    ''' <summary>
    ''' aaNameoA is the name without salutation word. aaNameoA2 starts as a copy of it and gets "
    ''' und " plus the partner's name when a partner exists. aaVName and aaNName split the first
    ''' part (which may carry the title) from ADznf1. aaVNameoT is the trimmed ADvnf2 without any
    ''' title.
    ''' </summary>
    Public aaNameoA, aaNameoA2, aaVNameoT, aaVName, aaNName As String

    ''' <summary>
    ''' The WV fields come from a separate, compact line array that puts the country code before the
    ''' postal code and adds a phone/fax line. Each 1z field is its multi-line counterpart with line
    ''' feeds replaced by ", ". aaStrasseOrt is the street with the place on the next line;
    ''' aaOrtStrasse1z puts the place first and the street after it.
    ''' </summary>
    Public aaAnschriftWV, aaAnschriftWV1z, aaAnschriftWVadr, aaAnschriftWVadr1z, aaStrasse, aaStrasseOrt, aaStrasseOrt1z, aaOrtStrasse1z As String
    ''' <summary>
    ''' Values copied from the record or lightly formatted. aaKonto3z shows the bank name, then BIC
    ''' and IBAN on a second line; aaKonto1z is the same text on one line.
    ''' </summary>
    Public aaUID, aaUIDsolo, aaSVNR, aaKontoFibu, aaKontoFibuDeb, aaDGNR, aaFNR, aaEmail, aaEmailPEC, aaInternet, aaBank, aaKonto,
        aaKonto3z, aaKonto1z, aaKontoIBAN, aaKontoBIC, aaLand, aaPlz, aaOrt, aaOrt1z, aaOrtsolo, aaTelefon, aaTelefon1, aaTelefon1f As String
    ''' <summary>
    ''' aaNameVtl is a short name with an abbreviated salutation word for codes 1 to 4; for example,
    ''' code "2" with ADznf1 "Muster" gives "Fr. Muster". aaNameVtl2 appends " - " and aaFirma for
    ''' codes 1 and 2.
    ''' </summary>
    Public aaTelefonFirma, aaTelefonMobil, aaNameVtl, aaNameVtl2 As String
    ''' <summary>
    ''' True when the record's own ADadtype is "F". It selects firm rather than private phone and
    ''' fax, and "ADznf1, ADvnf2" rather than "ADvnf2 ADznf1" name order.
    ''' </summary>
    Public aaKzFirma As Boolean
    ''' <summary>
    ''' aaNameoA followed by the birth date in parentheses, added only when ADgebdatum lies after
    ''' the cut-off tested in the code.
    ''' </summary>
    Public aaNameKomplett As String
    Public aaFoto As Long
    Public aaSube As String
    Public aaMobil1, aaMobil2, aaTelp, aaTelf As String
    Public aaGeburtsdatum As Date
    Public aaStaatsb As String

    ' Zusatz für Anrede und Titel, Funktion usw.
    Public ADanredeText, ADtitelText, ADfunktionText As String

    ''' <summary>
    ''' The record read for nADNR, or an empty ADRESSE when nADNR is 0 or the read returns Nothing.
    ''' It is the same object the constructor later trims and edits, so its fields hold the cleaned
    ''' values, such as a defaulted ADland.
    ''' </summary>
    Public _AD As ADRESSE

    Public aaKontaktAnschrift, aaKontaktAnrede As String

    ''' <summary>
    ''' nADNR selects the record. nZUSKZ selects the block layout: "*" becomes P without a link and
    ''' the record's ADzuskennz with one. Any mode other than P falls back to P when no linked
    ''' record is found. With a link, "" takes the record's ADzuskennz. nPrimary is reset and only
    ''' shown in the error message. nFirst False disables the partner merge.
    ''' </summary>
    Public Sub New(nADNR As Long, nZUSKZ As String, Optional nPrimary As Boolean = False, Optional nFirst As Boolean = True)

        'Zieladresse 
        Dim _ADz As New ADRESSE
        ' _ADf is the linked record (ADfadnr). The CODE_POS pairs hold the salutation rows (_CAN),
        ' TITELB rows (_CTB) and TITEL rows (_CT) for the record (z) and the linked record (f);
        ' _CZKz holds the ZUSENDEKENNZEICHEN row. Each starts as an empty object, so its fields
        ' can be read even when no lookup replaces it.
        Dim _ADf As New ADRESSE
        Dim _CANz As New CODE_POS
        Dim _CANf As New CODE_POS
        Dim _CTBz As New CODE_POS
        Dim _CTBf As New CODE_POS
        Dim _CTz As New CODE_POS
        Dim _CTf As New CODE_POS
        Dim _CZKz As New CODE_POS

        ' Address line slots 1 to 8; slot 0 is not used. Every slot after the first starts with
        ' vbLf, so joining the non-empty slots in order gives a line-broken block. AnredeZ is the
        ' full block and AnredeF the variant without partner additions.
        Dim AnredeZ(8), AnredeF(8) As String

        ' i is the highest slot copied into aaAnschrFax; ir is the next slot to fill.
        Dim i As Integer
        Dim ir As Integer
        ' Ends up True only when the record's own ADadtype is "F".
        Dim logKzFirma As Boolean = False

        ' These one-line outputs and aaName start as "" so they are not Nothing when no text is
        ' produced for them.
        aaStrasseOrt1z = ""
        aaOrtStrasse1z = ""

        aaName = ""

        _AD = New ADRESSE
        ' Without a record number, the object keeps only the empty _AD and the cleared fields.
        If nADNR = 0 Then Exit Sub

        Try
            ' Lese ADRESSE
            _ADz = _ADz.Read_ADRESSE(nADNR, False)

            ' A missing record ends construction without an error; _AD then stays an empty
            ' ADRESSE.
            If _ADz Is Nothing Then
                Exit Sub
            Else
                _AD = _ADz
            End If

            ' "*" resolves to P for a record without a link, otherwise to the record's stored
            ' ADzuskennz.
            If nZUSKZ = "*" Then
                nZUSKZ = "P"
                If _ADz.ADfadnr <> 0 Then
                    nZUSKZ = _ADz.ADzuskennz
                End If
            End If

            ' Display texts only; the code rows used for building names are loaded separately
            ' further down.
            ADanredeText = LadeCodebezeichnung("ANREDE", _ADz.ADanrede, "A")
            ADtitelText = LadeCodebezeichnung("TITEL", _ADz.ADtitel, "A")
            ADfunktionText = LadeCodebezeichnung("FUNKTION", _ADz.ADfunktion, "A")

            'Firma Default
            _ADz.ADznf1 = Trim(_ADz.ADznf1)
            ' Trimmed values are written back into the record, so every later concatenation and
            ' emptiness test sees them. A blank street takes the ADstrobjekt text and clears it,
            ' so the object line is never printed without a street line above it.
            _ADz.ADvnf2 = Trim(_ADz.ADvnf2)
            _ADz.ADsube = Trim(_ADz.ADsube)
            _ADz.ADstrasse = Trim(_ADz.ADstrasse)
            _ADz.ADstrobjekt = Trim(_ADz.ADstrobjekt)
            _ADz.ADort = Trim(_ADz.ADort)
            If _ADz.ADstrasse = "" Then
                _ADz.ADstrasse = _ADz.ADstrobjekt
                _ADz.ADstrobjekt = ""
            End If

            ' A missing country defaults to gFirmaLand. The foreign-country tests below compare
            ' against gUSRland for the address block and against gFirmaLand for aaOrt.
            If _ADz.ADland = "" Then
                _ADz.ADland = gFirmaLand
            End If

            If _ADz.ADadtype = "F" Then
                logKzFirma = True
            End If

            ' The stored ADbriefa wins; the flag lets the title branches below build a salutation
            ' only when none is stored.
            aaAnredeFlag = False
            If Len(_ADz.ADbriefa) = 0 Then
                aaAnredeFlag = True
            Else
                aaAnrede = _ADz.ADbriefa
            End If

            ' nPrimary is overwritten here and is used afterwards only in the error message.
            nPrimary = False
            aaSube = _ADz.ADsube
            aaKontoFibu = _ADz.ADkonto
            aaKontoFibuDeb = _ADz.ADkontoDeb
            aaUID = _ADz.ADuid
            Try
                ' IIf evaluates both branches and And does not short-circuit, so StartsWith and
                ' Substring(2) run for every value. A UID shorter than two characters, or a
                ' Nothing UID, throws, and the Catch keeps the UID unchanged. Example: land "IT"
                ' and UID "IT0123" give "0123".
                aaUIDsolo = IIf(_ADz.ADland = "IT" And _ADz.ADuid.StartsWith("IT"), _ADz.ADuid.Substring(2), _ADz.ADuid)
            Catch
                aaUIDsolo = _ADz.ADuid
            End Try
            aaSVNR = _ADz.ADsvnr
            aaDGNR = _ADz.ADdgnr
            aaFNR = _ADz.ADfinummer
            aaEmail = _ADz.ADemail
            ' For Italian records, the AD_CI row with key "011" supplies aaEmailPEC; for other
            ' countries that field stays unset.
            If _ADz.ADland = "IT" Then
                Dim _ACI As New AD_CI
                _ACI = _ACI.Read_AD_CI(_ADz.ADadnr, "011")
                If _ACI IsNot Nothing Then
                    aaEmailPEC = _ACI.ACIkontakt
                End If
            End If


            aaFoto = _ADz.ADfoto
            aaGeburtsdatum = _ADz.ADgebdatum
            ' Unlike the other code texts, citizenship is looked up in the record's own ADsprache.
            aaStaatsb = LadeCodebezeichnung("STAATSBÜRGERSCH", _ADz.ADstaatsb, _ADz.ADsprache)
            aaInternet = _ADz.ADinternet

            aaMobil1 = _ADz.ADmobil1
            aaMobil2 = _ADz.ADmobil2
            aaTelp = _ADz.ADtelp
            aaTelf = _ADz.ADtelf

            ' ADtelp and ADmobil1 are joined with " | " when both exist, otherwise whichever
            ' exists is used. Example: "0123" and "0456" give "0123 | 0456".
            aaTelefon = Trim(_ADz.ADtelp)
            If aaTelefon = "" Then aaTelefon = Trim(_ADz.ADmobil1) Else If Len(_ADz.ADmobil1) > 0 Then aaTelefon = aaTelefon & " | " & Trim(_ADz.ADmobil1)

            ' Same rule for the firm number ADtelf with ADmobil2.
            aaTelefonFirma = Trim(_ADz.ADtelf)
            If aaTelefonFirma = "" Then aaTelefonFirma = Trim(_ADz.ADmobil2) Else If _ADz.ADmobil2.Length > 0 Then aaTelefonFirma = aaTelefonFirma & " | " & Trim(_ADz.ADmobil2)

            ' First non-empty number in the order mobil1, mobil2, telp, telf.
            aaTelefon1 = _ADz.ADmobil1
            If aaTelefon1 = "" Then aaTelefon1 = _ADz.ADmobil2
            If aaTelefon1 = "" Then aaTelefon1 = _ADz.ADtelp
            If aaTelefon1 = "" Then aaTelefon1 = _ADz.ADtelf

            ' First non-empty number in the order mobil2, mobil1, telf, telp.
            aaTelefon1f = _ADz.ADmobil2
            If aaTelefon1f = "" Then aaTelefon1f = _ADz.ADmobil1
            If aaTelefon1f = "" Then aaTelefon1f = _ADz.ADtelf
            If aaTelefon1f = "" Then aaTelefon1f = _ADz.ADtelp


            ' The second mobile number is preferred over the first.
            aaTelefonMobil = IIf(_ADz.ADmobil2 <> "", _ADz.ADmobil2, _ADz.ADmobil1)

            aaVNameoT = _ADz.ADvnf2

            ' Lese FIRMA
            _ADf = _ADf.Read_ADRESSE(_ADz.ADfadnr, False)
            ' A missing linked record becomes an empty ADRESSE, so the many _ADf field reads below
            ' need no Nothing checks.
            If _ADf Is Nothing Then
                _ADf = New ADRESSE
            End If
            ' aaFirma is filled only when the linked record has type F.
            If _ADf.ADadtype = "F" Then
                aaFirma = _ADf.ADsube

            End If
            ' Every mode other than P needs the linked record. When ADadnr is 0, the mode falls
            ' back to P. Otherwise the linked fields are trimmed like the main record's, and the
            ' linked name becomes aaNameFirma.
            If nZUSKZ <> "P" Then
                If _ADf.ADadnr = 0 Then
                    nZUSKZ = "P"
                Else
                    _ADf.ADznf1 = Trim(_ADf.ADznf1)
                    _ADf.ADvnf2 = Trim(_ADf.ADvnf2)
                    _ADf.ADsube = Trim(_ADf.ADsube)
                    _ADf.ADstrasse = Trim(_ADf.ADstrasse)
                    _ADf.ADstrobjekt = Trim(_ADf.ADstrobjekt)
                    _ADf.ADort = Trim(_ADf.ADort)
                    If _ADf.ADstrasse = "" Then
                        _ADf.ADstrasse = _ADf.ADstrobjekt
                        _ADf.ADstrobjekt = ""
                    End If
                    ' ADznf1 alone, or ADznf1 and ADvnf2. For example, "Alpha" and "Beta" give
                    ' "Alpha Beta" on one line and "Alpha" + vbNewLine + "Beta" on two lines.
                    If _ADf.ADvnf2 = "" Then
                        aaNameFirma = _ADf.ADznf1
                        aaNameFirma2z = _ADf.ADznf1
                    Else
                        aaNameFirma = _ADf.ADznf1 & " " & _ADf.ADvnf2
                        aaNameFirma2z = _ADf.ADznf1 & vbNewLine & _ADf.ADvnf2
                    End If
                End If
            End If

            ' For P, or when the linked record gave no name, the firm name fields come from the
            ' record itself.
            If aaNameFirma = "" Then
                If _ADz.ADvnf2 = "" Then
                    aaNameFirma = _ADz.ADznf1
                    aaNameFirma2z = _ADz.ADznf1
                Else
                    aaNameFirma = _ADz.ADznf1 & " " & _ADz.ADvnf2
                    aaNameFirma2z = _ADz.ADznf1 & vbNewLine & _ADz.ADvnf2
                End If
            End If


            ' An empty mode that survived the link check takes the record's stored ADzuskennz.
            If nZUSKZ = "" Then
                nZUSKZ = _ADz.ADzuskennz
            End If

            If _ADz.ADadtype = "F" Then
                logKzFirma = True
            End If

            aaKzFirma = logKzFirma

            ' Lade Anrede
            _CANz = _CANz.Lade_CODE_POS("ANREDE_" & _ADz.ADsprache, _ADz.ADanrede)
            ' The salutation row is looked up in the language table "ANREDE_" plus ADsprache
            ' first, then in the generic "ANREDE" table, then replaced by an empty row. CTPtxt1
            ' and CTPtxt2 serve as salutation words, and CTPtxt3 as the letter pattern with "&" as
            ' the name placeholder.
            If _CANz Is Nothing Then
                _CANz = New CODE_POS
                _CANz = _CANz.Lade_CODE_POS("ANREDE", _ADz.ADanrede)
            End If
            If _CANz Is Nothing Then
                _CANz = New CODE_POS
            End If

            ' The same fallback chain for the linked record, used for partner salutations and for
            ' modes F and H.
            _CANf = _CANf.Lade_CODE_POS("ANREDE_" & _ADf.ADsprache, _ADf.ADanrede)
            If _CANf Is Nothing Then
                _CANf = New CODE_POS
                _CANf = _CANf.Lade_CODE_POS("ANREDE", _ADf.ADanrede)
            End If
            If _CANf Is Nothing Then
                _CANf = New CODE_POS
            End If

            ' Lade TITELB
            If _ADz.ADtitelB <> "0" Then
                ' TITELB rows are read only for codes other than "0"; otherwise the empty row
                ' stays. Below, CTPtxt2 "J" puts the row's CTPtxt1 into names and address lines,
                ' and CTPtxt3 "J" or "E" puts it into the salutation.
                _CTBz = _CTBz.Lade_CODE_POS("TITELB", _ADz.ADtitelB)
                If _CTBz Is Nothing Then _CTBz = New CODE_POS
            End If

            If _ADf.ADtitelB <> "0" Then
                _CTBf = _CTBf.Lade_CODE_POS("TITELB", _ADf.ADtitelB)
                If _CTBf Is Nothing Then _CTBf = New CODE_POS
            End If

            ' Lade TITEL
            If _ADz.ADtitel <> "0" Then
                ' A title row with neither CTPtxt2 (printed before the name) nor CTPtxt3 (appended
                ' after a comma) gets CTPtxt1 as its prefix, so that title is still printed.
                _CTz = _CTz.Lade_CODE_POS("TITEL", _ADz.ADtitel)
                If _CTz Is Nothing Then
                    _CTz = New CODE_POS
                End If
                If _CTz.CTPtxt2 = "" And _CTz.CTPtxt3 = "" Then
                    _CTz.CTPtxt2 = _CTz.CTPtxt1
                End If
            End If

            If _ADf.ADtitel <> "0" Then
                _CTf = _CTf.Lade_CODE_POS("TITEL", _ADf.ADtitel)
                If _CTf Is Nothing Then
                    _CTf = New CODE_POS
                End If
                If _CTf.CTPtxt2 = "" And _CTf.CTPtxt3 = "" Then
                    _CTf.CTPtxt2 = _CTf.CTPtxt1
                End If
            End If
            ' Lade Anredecode
            _CZKz = _CZKz.Lade_CODE_POS("ZUSENDEKENNZEICHEN", _ADz.ADzuskennz)
            ' The row for the record's stored mode supplies CTPtxt2, the text put directly before
            ' aaName in mode H.
            If _CZKz Is Nothing Then
                _CZKz = New CODE_POS
            End If

            aaKontoIBAN = _ADz.ADbankiban
            aaKontoBIC = _ADz.ADbankbic
            aaKonto = "IBAN: " & _ADz.ADbankiban
            aaBank = Trim(_ADz.ADbank) & "(BIC: " & _ADz.ADbankbic & ")"
            ' The fixed text "(BIC: )" is 7 characters long, so the test for fewer than 20
            ' characters blanks aaBank when the bank name and BIC are empty or very short.
            ' Example: bank "" and BIC "" give "(BIC: )", which has length 7, so the result is "".
            If Len(aaBank) < 20 Then aaBank = ""

            aaKonto3z = _ADz.ADbank & vbNewLine & "BIC " & _ADz.ADbankbic & ", " & "IBAN " & _ADz.ADbankiban
            ' The fixed parts (vbNewLine, "BIC ", ", " and "IBAN ") add up to 13 characters. The
            ' block is therefore dropped when bank, BIC and IBAN together have fewer than 7
            ' characters.
            If Len(aaKonto3z) < 20 Then aaKonto3z = ""

            aaKonto1z = aaKonto3z.Replace(vbNewLine, ", ")


            ' Aufbau Anrede, Name1z/V/N/K
            Select Case _ADz.ADanrede
                Case "1"
                    aaNameVtl = "Hr. " & _ADz.ADznf1
                    aaNameVtl2 = aaNameVtl
                    If Len(aaFirma) > 0 Then
                        aaNameVtl2 = aaNameVtl2 & " - " & aaFirma
                    End If
                Case "2"
                    aaNameVtl = "Fr. " & _ADz.ADznf1
                    aaNameVtl2 = aaNameVtl
                    If Len(aaFirma) > 0 Then
                        aaNameVtl2 = aaNameVtl2 & " - " & aaFirma
                    End If
                Case "3"
                    aaNameVtl = "Fa. " & _ADz.ADznf1
                    aaNameVtl2 = aaNameVtl
                Case "4"
                    aaNameVtl = "Fam. " & _ADz.ADznf1
                    aaNameVtl2 = aaNameVtl
                ' Other codes give the bare ADznf1 and leave aaNameVtl2 unset.
                Case Else
                    aaNameVtl = _ADz.ADznf1
            End Select
            ' The salutation word used inside names: CTPtxt2 when filled, else CTPtxt1.
            Dim lzAnrede As String
            If Trim(_CANz.CTPtxt2) <> "" Then
                lzAnrede = Trim(_CANz.CTPtxt2)
            Else
                lzAnrede = Trim(_CANz.CTPtxt1)
            End If

            ' Records outside NL and BE get full first names; NL and BE records, in the Else
            ' branch, get initials.
            If _ADz.ADland <> "NL" And _ADz.ADland <> "BE" Then

                ' A CTPtxt1 longer than one character counts as a title. Shorter values take the
                ' untitled branch below.
                If Len(_CTz.CTPtxt1) > 1 Then
                    If _CTz.CTPtxt2 <> "" Then
                        ' Name 
                        aaNameoA = Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                        aaVName = Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2)
                        aaNName = _ADz.ADznf1
                        aaName = Trim(lzAnrede & " " & _CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                        ' TITELB with CTPtxt2 "J" inserts its text between the salutation word and
                        ' the title.
                        If _CTBz.CTPtxt2 = "J" Then
                            aaName = Trim(lzAnrede & " " & _CTBz.CTPtxt1 & " " & _CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                        End If
                        ' CTPtxt3 is appended after a comma to each of the three name forms.
                        If _CTz.CTPtxt3 <> "" Then
                            ' Professor im Namen 
                            aaNameoA = aaNameoA & ", " & _CTz.CTPtxt3
                            aaVName = aaVName & ", " & _CTz.CTPtxt3
                            aaName = aaName & ", " & _CTz.CTPtxt3
                        End If
                    Else
                        ' A title with only CTPtxt3 gives names without a prefix and with the
                        ' suffix after a comma.
                        If _CTz.CTPtxt3 <> "" Then
                            ' Professor im Namen 
                            aaName = Trim(lzAnrede & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                            aaNameoA = Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                            aaVName = Trim(_ADz.ADvnf2 & ", " & _CTz.CTPtxt3)
                            aaNName = _ADz.ADznf1
                        End If
                    End If
                    ' The "&" in the salutation row's CTPtxt3 is replaced by the title and
                    ' surname. Replace with start 1 keeps the whole pattern and replaces every
                    ' "&". Example: the pattern "Dear &," with CTPtxt2 "Dr." and ADznf1 "Muster"
                    ' gives "Dear Dr. Muster,". TITELB CTPtxt3 "J" puts its text before the title;
                    ' "E" replaces the whole name with its text.
                    If aaAnredeFlag Then
                        If Len(_CTz.CTPtxt1) > 1 Then
                            If _CTz.CTPtxt2 <> "" Then
                                aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTz.CTPtxt2 & " " & _ADz.ADznf1), 1))
                                If _CTBz.CTPtxt3 = "J" Then
                                    aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1 & " " & _CTz.CTPtxt2 & " " & _ADz.ADznf1), 1))
                                End If
                                If _CTBz.CTPtxt3 = "E" Then
                                    aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1), 1))
                                End If

                            Else
                                aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", _ADz.ADznf1, 1))
                                If _CTBz.CTPtxt3 = "J" Then
                                    aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1 & " " & _ADz.ADznf1), 1))
                                End If
                                If _CTBz.CTPtxt3 = "E" Then
                                    aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1), 1))
                                End If
                            End If
                        End If
                    End If
                End If

                ' Untitled case: the salutation word and the name, with TITELB text inserted for
                ' "J". Type F records get aaNameoA in the form "ADznf1, ADvnf2".
                If Len(_CTz.CTPtxt1) <= 1 Then
                    aaName = Trim(lzAnrede & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                    If _CTBz.CTPtxt2 = "J" Then
                        aaName = Trim(lzAnrede & " " & _CTBz.CTPtxt1 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                    End If
                    If logKzFirma = False Then
                        aaNameoA = Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1)
                        aaVName = _ADz.ADvnf2
                        aaNName = _ADz.ADznf1
                    Else
                        If Len(_ADz.ADvnf2) = 0 Then aaNameoA = Trim(_ADz.ADznf1)
                        If Len(_ADz.ADvnf2) > 0 Then aaNameoA = Trim(_ADz.ADznf1 & ", " & _ADz.ADvnf2)
                        aaVName = _ADz.ADvnf2
                        aaNName = _ADz.ADznf1
                    End If

                    ' The same placeholder rule as above, with the surname only.
                    If aaAnredeFlag Then
                        aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", _ADz.ADznf1, 1))
                        If _CTBz.CTPtxt3 = "J" Then
                            aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1 & " " & _ADz.ADznf1), 1))
                        End If
                        If _CTBz.CTPtxt3 = "E" Then
                            aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTBz.CTPtxt1), 1))
                        End If

                    End If
                End If
            Else
                ' K U N D E N 
                aaVName = _ADz.ADvnf2
                aaNName = _ADz.ADznf1
                Dim lzvnf As String
                ' Initials are the first letters of the first and second words of ADvnf2. Example:
                ' "Jan Pieter" with "Vries" gives "J. " first; Trim then yields "J.", followed by
                ' "P. Vries", for "J.P. Vries". With a single word, GetValue(1) throws and the
                ' inner Catch gives "J. Vries".
                If Len(_ADz.ADvnf2) > 0 Then
                    Try
                        lzvnf = Left(_ADz.ADvnf2.Split(" ").GetValue(0), 1) & ". "
                        Try
                            lzvnf = Trim(lzvnf) & Left(_ADz.ADvnf2.Split(" ").GetValue(1), 1) & ". " & _ADz.ADznf1
                        Catch ex As Exception
                            lzvnf = lzvnf & _ADz.ADznf1
                        End Try
                    Catch ex As Exception
                        lzvnf = Left(_ADz.ADvnf2, 1) & ". " & _ADz.ADznf1
                    End Try
                Else
                    lzvnf = _ADz.ADznf1
                End If

                ' NL/BE names use the initials form in place of the first name, with the same
                ' title prefix and suffix rules.
                If Len(_CTz.CTPtxt1) > 1 Then
                    If _CTz.CTPtxt2 <> "" Then
                        aaName = Trim(lzAnrede & " " & _CTz.CTPtxt2 & " " & lzvnf)
                        aaNameoA = Trim(_CTz.CTPtxt2 & " " & lzvnf)
                        If _CTz.CTPtxt3 <> "" Then
                            ' Professor im Namen 
                            aaName = aaName & ", " & _CTz.CTPtxt3
                            aaNameoA = aaNameoA & ", " & _CTz.CTPtxt3
                        End If
                    Else
                        If _CTz.CTPtxt3 <> "" Then
                            ' Professor im Namen 
                            aaName = Trim(lzAnrede & " " & lzvnf & ", " & _CTz.CTPtxt3)
                            aaNameoA = Trim(lzvnf & ", " & _CTz.CTPtxt3)
                        End If
                    End If
                    ' The NL/BE salutation also appends the title row's CTPtxt4 after the surname.
                    If aaAnredeFlag Then aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", Trim(_CTz.CTPtxt2 & " " & _ADz.ADznf1 & " " & Trim(_CTz.CTPtxt4)), 1))
                Else
                    ' For NL/BE type F records, aaNameoA keeps the full "ADznf1, ADvnf2" form
                    ' without initials.
                    aaName = Trim(lzAnrede & " " & lzvnf)
                    If logKzFirma = False Then
                        aaNameoA = Trim(lzvnf)
                    Else
                        If Len(_ADz.ADvnf2) = 0 Then aaNameoA = Trim(_ADz.ADznf1)
                        If Len(_ADz.ADvnf2) > 0 Then aaNameoA = Trim(_ADz.ADznf1 & ", " & _ADz.ADvnf2)
                    End If
                    If aaAnredeFlag Then aaAnrede = Trim(Replace(_CANz.CTPtxt3, "&", _ADz.ADznf1, 1))
                End If
            End If

            '
            ' Allgemeine Parteien Angaben 
            '
            aaNameKomplett = aaNameoA
            ' The birth date is shown only after the cut-off date, in the short date format of the
            ' current culture.
            If _ADz.ADgebdatum > #1/1/1902# Then
                aaNameKomplett = aaNameoA & " (" & _ADz.ADgebdatum.ToShortDateString & ")"
            End If

            ' aaAnredeP keeps the salutation of this record alone. aaNameoA2 starts equal to
            ' aaNameoA and only grows when a partner is added.
            aaNameoA2 = aaNameoA
            aaAnredeP = aaAnrede
            Dim loADf As Adresse_aufbereitet

            ' Füge Daten des Partners hinzu
            If _ADz.ADfadnr > 0 And _ADz._ADadtype <> "F" And nFirst Then
                ' The partner is built with mode "" and nFirst False. It therefore resolves its
                ' own mode but skips its own partner merge, which stops two records that point at
                ' each other from recursing without end.
                loADf = New Adresse_aufbereitet(_ADz.ADfadnr, "", False, False)
                If Len(Trim(loADf.aaAnrede)) > 0 Then
                    ' With option PARSY6.x1 "J", both salutations share one line, and the
                    ' partner's first letter is lower-cased unless its salutation ends with "!".
                    ' Otherwise the partner's salutation goes on its own line. Example: "Dear
                    ' Max," and "Dear Erika," give "Dear Max, dear Erika,".
                    If Programmoptionen.PARSY6.x1 = "J" Then
                        If Not loADf.aaAnrede.EndsWith("!") Then
                            loADf.aaAnrede = loADf.aaAnrede.Substring(0, 1).ToLower & loADf.aaAnrede.Substring(1)
                        End If
                        aaAnrede = aaAnrede & " " & loADf.aaAnrede
                    Else
                        aaAnrede = aaAnrede & vbNewLine & loADf.aaAnrede
                    End If
                End If
                ' Example: "Max Muster" and "Erika Muster" give "Max Muster und Erika Muster".
                If Len(Trim(loADf.aaNameoA)) > 0 Then
                    aaNameoA2 = aaNameoA & " und " & loADf.aaNameoA
                End If
            End If


            '
            ' ENDE DER PRIVAT PARTNER BEHANDLUNG 
            ' 
            ' ZUSATZKENNZEICHEN = P
            ' Aufbau Anschrift mit LAND davor für Ausland 
            If nZUSKZ = "P" Then
                ' Mode P builds the record's own address. Slot 1 holds the salutation word, plus
                ' TITELB text for "J". The name slots follow, then street, object and place. For a
                ' country other than gUSRland, an upper-cased country line comes last.
                If _ADz.ADland <> "NL" And _ADz.ADland <> "BE" Then

                    ' Anrede bei Partnern normalsweise ausfüllen 
                    AnredeZ(1) = Trim(_CANz.CTPtxt2)
                    If Len(_CTBz.CTPtxt1) > 1 And _CTBz.CTPtxt2 = "J" Then
                        If Len(AnredeZ(1)) > 0 Then
                            AnredeZ(1) = AnredeZ(1) & " " & _CTBz.CTPtxt1
                        Else
                            AnredeZ(1) = _CTBz.CTPtxt1
                        End If
                    End If
                    AnredeF(1) = AnredeZ(1)

                    ' With a partner, an identical salutation word for both becomes "An" in slot
                    ' 1; different words are joined, so "A" and "B" give "A und B". Option
                    ' PARVK6.x2 "F" replaces slot 1 with "Familie". AnredeF(1) was copied before
                    ' this, so the solo block keeps the single salutation.
                    If _ADz.ADfadnr <> 0 And _ADz._ADadtype <> "F" Then
                        If Trim(_CANz.CTPtxt2) = Trim(_CANf.CTPtxt2) Then
                            ' gleiche Anrede:  Herr, Frau usw. NACHNAME  nur einmal 
                            If Trim(_CANz.CTPtxt2) <> "" Then
                                AnredeZ(1) = "An"
                            End If
                        Else
                            AnredeZ(1) = AnredeZ(1) & " und " & Trim(_CANf.CTPtxt2)
                            If Len(_CTBf.CTPtxt1) > 1 And _CTBf.CTPtxt2 = "J" Then
                                AnredeZ(1) = AnredeZ(1) & " " & _CTBf.CTPtxt1
                            End If
                        End If
                        If Programmoptionen.PARVK6.x2 = "F" Then
                            AnredeZ(1) = "Familie"
                        End If
                    End If

                    ' Slot 2 holds the titled name. With a partner, slot 3 holds the partner's
                    ' name with the partner's own title.
                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            ' Name 
                            AnredeZ(2) = vbLf & Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                            If _CTz.CTPtxt3 <> "" Then
                                ' Professor im Namen 
                                AnredeZ(2) = AnredeZ(2) & ", " & _CTz.CTPtxt3
                            End If
                        Else
                            AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                        End If
                        AnredeF(2) = AnredeZ(2)
                        ir = 3

                        If _ADz.ADfadnr <> 0 And _ADz._ADadtype <> "F" Then
                            If Len(_CTf.CTPtxt1) > 1 Then
                                If _CTf.CTPtxt2 <> "" Then
                                    ' Name 
                                    AnredeZ(3) = vbLf & Trim(_CTf.CTPtxt2 & " " & _ADf.ADvnf2 & " " & _ADf.ADznf1)
                                    If _CTf.CTPtxt3 <> "" Then
                                        ' Professor im Namen 
                                        AnredeZ(3) = AnredeZ(3) & ", " & _CTf.CTPtxt3
                                    End If
                                Else
                                    AnredeZ(3) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1 & ", " & _CTf.CTPtxt3)
                                End If
                            Else
                                AnredeZ(3) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1)
                            End If
                            ir = 4
                            ' When the two slot lengths add up to less than 45, both names share
                            ' slot 2, joined by " und ", and Substring(1) drops slot 3's leading
                            ' vbLf. Example: lengths 15 and 13 give 28, so ir returns to 3. Longer
                            ' pairs stay on two lines, with " und " ending the first.
                            If Len(Trim(AnredeZ(2))) + Len(Trim(AnredeZ(3))) < 45 Then
                                AnredeZ(2) = AnredeZ(2) & " und " & AnredeZ(3).Substring(1)
                                AnredeZ(3) = ""
                                ir = 3
                            Else
                                AnredeZ(2) = AnredeZ(2) & " und"
                            End If
                        End If

                    Else
                        ' And binds tighter than Or. A non-F record qualifies when ADanrede,
                        ' converted to a number, is below 100, or when ADvnf2 contains "und" after
                        ' its first character. Qualifying records get first and last name in slot
                        ' 2 plus the partner lines. Others get ADznf1 and ADvnf2 in separate
                        ' slots.
                        If logKzFirma = False And _ADz.ADanrede < 100 Or logKzFirma = False And _ADz.ADvnf2.IndexOf("und") > 0 Then
                            ir = 3
                            AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1)
                            AnredeF(2) = AnredeZ(2)
                            If _ADz.ADfadnr <> 0 And _ADz._ADadtype <> "F" Then
                                If Len(_CTf.CTPtxt1) > 1 Then
                                    If _CTf.CTPtxt2 <> "" Then
                                        AnredeZ(3) = vbLf & Trim(_CTf.CTPtxt2 & " " & _ADf.ADvnf2 & " " & _ADf.ADznf1)
                                        If _CTf.CTPtxt3 <> "" Then
                                            AnredeZ(3) = AnredeZ(3) & ", " & _CTf.CTPtxt3
                                        End If
                                    Else
                                        AnredeZ(3) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1 & ", " & _CTf.CTPtxt3)
                                    End If
                                Else
                                    AnredeZ(3) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1)
                                End If
                                ir = 4
                                If Len(Trim(AnredeZ(2))) + Len(Trim(AnredeZ(3))) < 45 Then
                                    AnredeZ(2) = AnredeZ(2) & " und " & AnredeZ(3).Substring(1)
                                    AnredeZ(3) = ""
                                    ir = 3
                                Else
                                    AnredeZ(2) = AnredeZ(2) & " und"
                                End If
                            End If
                        Else
                            ir = 3
                            AnredeZ(2) = vbLf & Trim(_ADz.ADznf1)
                            If _ADz.ADvnf2 <> "" Then
                                AnredeZ(3) = vbLf & Trim(_ADz.ADvnf2)
                                ir = ir + 1
                            End If
                            AnredeF(2) = AnredeZ(2)
                            AnredeF(3) = AnredeZ(3)
                        End If
                    End If


                Else
                    ' K U N D E N 
                    Dim lzvnf As String
                    ' NL/BE in mode P: slot 1 carries the salutation word and the initials form
                    ' together, so ir starts at 2.
                    If Len(_ADz.ADvnf2) > 0 Then
                        Try
                            lzvnf = Left(_ADz.ADvnf2.Split(" ").GetValue(0), 1) & ". "
                            Try
                                lzvnf = Trim(lzvnf) & Left(_ADz.ADvnf2.Split(" ").GetValue(1), 1) & ". " & _ADz.ADznf1
                            Catch ex As Exception
                                lzvnf = lzvnf & _ADz.ADznf1
                            End Try
                        Catch ex As Exception
                            lzvnf = Left(_ADz.ADvnf2, 1) & ". " & _ADz.ADznf1
                        End Try
                    Else
                        lzvnf = _ADz.ADznf1
                    End If


                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            AnredeZ(1) = Trim(lzAnrede & " " & _CTz.CTPtxt2 & " " & lzvnf)
                        Else
                            AnredeZ(1) = Trim(lzAnrede & " " & lzvnf)
                        End If
                        ir = 2
                    Else
                        ' Untitled NL/BE: a non-F record with a code below 100 gets a single line.
                        ' Otherwise slot 1 holds the salutation word, and slots 2 and 3 hold
                        ' ADznf1 and ADvnf2.
                        If logKzFirma = False And _ADz.ADanrede < 100 Then
                            ir = 2
                            AnredeZ(1) = Trim(lzAnrede & " " & lzvnf)
                        Else
                            AnredeZ(1) = Trim(_CANz.CTPtxt2)
                            ir = 3
                            AnredeZ(2) = vbLf & Trim(_ADz.ADznf1)
                            If _ADz.ADvnf2 <> "" Then
                                AnredeZ(3) = vbLf & Trim(_ADz.ADvnf2)
                                ir = ir + 1
                            End If
                        End If
                    End If
                    ' NL/BE has no partner merge, so the solo block equals the full block here.
                    AnredeF(1) = AnredeZ(1)
                    AnredeF(2) = AnredeZ(2)
                    AnredeF(3) = AnredeZ(3)
                End If
                '
                i = ir - 1

                ' i was set to the last name slot just above, so aaAnschrFax stops before the
                ' street.
                If Len(Trim(_ADz.ADstrasse)) > 0 Then
                    AnredeZ(ir) = vbLf & Trim(_ADz.ADstrasse)
                    AnredeF(ir) = AnredeZ(ir)
                    ir = ir + 1
                End If

                If Len(Trim(_ADz.ADstrobjekt)) > 0 Then
                    AnredeZ(ir) = vbLf & Trim(_ADz.ADstrobjekt)
                    AnredeF(ir) = AnredeZ(ir)
                    ir = ir + 1
                End If
                ' The town is upper-cased for NL/BE records when gUSRland is NL, and for any
                ' country other than gUSRland. A foreign country then gets its own upper-cased
                ' name line from the LAND table.
                If (_ADz.ADland = "NL" Or _ADz.ADland = "BE") And gUSRland = "NL" Then
                    AnredeZ(ir) = vbLf & Trim(_ADz.ADplz & " " & _ADz.ADort.ToUpper)
                    AnredeF(ir) = AnredeZ(ir)
                Else
                    AnredeZ(ir) = vbLf & Trim(_ADz.ADplz & " " & _ADz.ADort)
                    If _ADz.ADland <> gUSRland Then
                        AnredeZ(ir) = vbLf & Trim(_ADz.ADplz & " " & _ADz.ADort.ToUpper)
                    End If
                    AnredeF(ir) = AnredeZ(ir)
                End If
                If _ADz.ADland <> gUSRland Then
                    ir = ir + 1
                    AnredeZ(ir) = vbLf & Trim(LadeCodebezeichnung_2("LAND", _ADz.ADland, "A").ToUpper)
                    AnredeF(ir) = AnredeZ(ir)
                End If
                'Fax Privat/Firma im aA 
                If logKzFirma = False Then
                    aaFax = _ADz.ADfaxp
                Else
                    aaFax = _ADz.ADfaxf
                End If

                aaLand = _ADz.ADland
                aaPlz = _ADz.ADplz

                ' Bereite Anschrift auf.....
                If Len(Trim(_ADz.ADstrobjekt)) = 0 Then
                    ' Street and object share one line, separated by ", ", with the place on the
                    ' next line. The town is upper-cased when the country differs from gUSRland.
                    aaStrasseOrt = _ADz.ADstrasse & vbLf & _ADz.ADplz & " " & _ADz.ADort
                    If aaLand <> gUSRland Then
                        aaStrasseOrt = _ADz.ADstrasse & vbLf & _ADz.ADplz & " " & _ADz.ADort.ToUpper
                    End If
                    aaStrasse = _ADz.ADstrasse
                Else
                    aaStrasseOrt = _ADz.ADstrasse & ", " & _ADz.ADstrobjekt & vbLf & _ADz.ADplz & " " & _ADz.ADort
                    If aaLand <> gUSRland Then
                        aaStrasseOrt = _ADz.ADstrasse & ", " & _ADz.ADstrobjekt & vbLf & _ADz.ADplz & " " & _ADz.ADort.ToUpper
                    End If
                    aaStrasse = _ADz.ADstrasse & ", " & _ADz.ADstrobjekt
                End If

                aaOrt = Trim(_ADz.ADplz & " " & _ADz.ADort)
                ' aaOrt uses gFirmaLand rather than gUSRland for the foreign test, then adds the
                ' upper-cased country name as a second line. aaOrt1z turns that into "PLZ TOWN,
                ' COUNTRY".
                If _ADz.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADz.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADz.ADort)

                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")


            End If

            ' ZUSATZKENNZEICHEN = F VOLLE FIRMEN ANSCHRIFT
            '
            ' ZUSATZKENNZEICHEN = H Firma mit Personenname 
            '
            If nZUSKZ = "F" Or nZUSKZ = "H" Then
                ' Modes F and H reload _CANz with the linked record's salutation row. Only one
                ' mode branch runs, so the record's own row is not needed again. Slot 1 holds that
                ' salutation word, followed by the linked record's ADznf1 and optional ADvnf2. The
                ' person line follows: aaName for F, or the ZUSENDEKENNZEICHEN prefix directly
                ' followed by aaName for H.
                _CANz = _CANz.Lade_CODE_POS("ANREDE_" & _ADf.ADsprache, _ADf.ADanrede)
                If _CANz Is Nothing Then
                    _CANz = New CODE_POS
                    _CANz = _CANz.Lade_CODE_POS("ANREDE", _ADf.ADanrede)
                End If
                If _CANz Is Nothing Then _CANz = New CODE_POS
                '
                ' Firma produzieren 
                '
                AnredeZ(1) = Trim(_CANz.CTPtxt2)

                AnredeZ(2) = vbLf & Trim(_ADf.ADznf1)
                ir = 3
                If _ADf.ADvnf2 <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADvnf2)
                    ir = ir + 1
                End If

                Select Case nZUSKZ
                    Case "F"
                        AnredeZ(ir) = vbLf & Trim(aaName)
                    Case "H"
                        AnredeZ(ir) = vbLf & Trim(_CZKz.CTPtxt2 & aaName)
                End Select
                ir = ir + 1

                ' i ends at the person line, so the fax block holds the linked name and the
                ' person. AnredeF is not filled in this mode, so aaAnschriftSolo gets nothing from
                ' it.
                i = ir - 1
                If _ADf.ADstrasse <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrasse)
                    ir = ir + 1
                End If
                If _ADf.ADstrobjekt <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrobjekt)
                    ir = ir + 1
                End If
                If (_ADf.ADland = "NL" Or _ADf.ADland = "BE") And gUSRland = "NL" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                Else
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort)
                    If _ADf.ADland <> gUSRland Then
                        AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                    End If
                End If
                If _ADf.ADland <> gUSRland Then
                    ir = ir + 1
                    AnredeZ(ir) = vbLf & Trim(LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper)
                End If
                'Fax Privat/Firma im aA 
                aaFax = _ADz.ADfaxf
                ' Fax priority: the record's own firm fax, then the linked record's firm fax, then
                ' its private fax.
                If aaFax = "" Then aaFax = _ADf.ADfaxf
                If aaFax = "" Then aaFax = _ADf.ADfaxp

                ' In this mode the object part goes on its own line in aaStrasseOrt, and the town
                ' there is not upper-cased.
                If Len(Trim(_ADf.ADstrobjekt)) = 0 Then
                    aaStrasseOrt = _ADf.ADstrasse & vbLf & _ADf.ADplz & " " & _ADf.ADort
                    aaStrasse = _ADf.ADstrasse
                Else
                    aaStrasseOrt = _ADf.ADstrasse & vbLf & _ADf.ADstrobjekt & vbLf & _ADf.ADplz & " " & _ADf.ADort
                    aaStrasse = _ADf.ADstrasse & ", " & _ADf.ADstrobjekt
                End If
                aaPlz = _ADf.ADplz
                aaOrt = Trim(_ADf.ADplz & " " & _ADf.ADort)
                If _ADf.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADf.ADort)
                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")


            End If

            ' ZUSATZKENNZEICHEN = C FIRMEN ANSCHRIFT
            '
            If nZUSKZ = "C" Then
                'Firma produzieren
                If _ADz.ADland <> "NL" And _ADz.ADland <> "BE" Then

                    ' Anrede bei Partnern normalsweise ausfüllen 
                    AnredeZ(1) = Trim(_CANz.CTPtxt2)
                    ' Mode C puts the record's salutation and name in slots 1 and 2; NL/BE uses
                    ' one slot with initials. A "c/o" line with the linked record's name follows,
                    ' then the linked record's street and place.
                    If Len(_CTBz.CTPtxt1) > 1 And _CTBz.CTPtxt2 = "J" Then
                        If Len(AnredeZ(1)) > 0 Then
                            AnredeZ(1) = AnredeZ(1) & " " & _CTBz.CTPtxt1
                        Else
                            AnredeZ(1) = _CTBz.CTPtxt1
                        End If
                    End If

                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            AnredeZ(2) = vbLf & Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                            If _CTz.CTPtxt3 <> "" Then
                                ' Professor im Namen 
                                AnredeZ(2) = AnredeZ(2) & ", " & _CTz.CTPtxt3
                            End If
                        Else
                            AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                        End If
                    Else
                        AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1)
                    End If
                    ir = 3
                Else
                    Dim lzvnf As String
                    If Len(_ADz.ADvnf2) > 0 Then
                        Try
                            lzvnf = Left(_ADz.ADvnf2.Split(" ").GetValue(0), 1) & ". "
                            Try
                                lzvnf = Trim(lzvnf) & Left(_ADz.ADvnf2.Split(" ").GetValue(1), 1) & ". " & _ADz.ADznf1
                            Catch ex As Exception
                                lzvnf = lzvnf & _ADz.ADznf1
                            End Try
                        Catch ex As Exception
                            lzvnf = Left(_ADz.ADvnf2, 1) & ". " & _ADz.ADznf1
                        End Try
                    Else
                        lzvnf = _ADz.ADznf1
                    End If
                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & _CTz.CTPtxt2 & " " & lzvnf)
                        Else
                            AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & lzvnf)
                        End If
                    Else
                        AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & lzvnf)
                    End If
                    ir = 2
                End If
                ' A linked record of type F shows only ADznf1; other records show first and last
                ' name. i is this c/o slot, so aaAnschrFax ends with it.
                If _ADf.ADadtype = "F" Then
                    AnredeZ(ir) = vbLf & Trim("c/o " & _ADf.ADznf1)
                Else
                    AnredeZ(ir) = vbLf & Trim("c/o " & _ADf.ADvnf2 & " " & _ADf.ADznf1)
                End If
                i = ir
                ir = ir + 1
                '
                If _ADf.ADstrasse <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrasse)
                    ir = ir + 1
                End If

                If _ADf.ADstrobjekt <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrobjekt)
                    ir = ir + 1
                End If

                If (_ADf.ADland = "NL" Or _ADf.ADland = "BE") And gUSRland = "NL" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                Else
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort)
                    If _ADf.ADland <> gUSRland Then
                        AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                    End If
                End If
                If _ADf.ADland <> gUSRland Then
                    ir = ir + 1
                    AnredeZ(ir) = vbLf & Trim(LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper)
                End If
                'Fax Privat/Firma im aA 
                aaFax = _ADz.ADfaxf
                If aaFax = "" Then aaFax = _ADf.ADfaxf
                If aaFax = "" Then aaFax = _ADf.ADfaxp

                ' Here aaStrasseOrt, aaPlz and aaOrt come from the record itself, not from the
                ' linked address used in the block.
                If Len(Trim(_ADz.ADstrobjekt)) = 0 Then
                    aaStrasseOrt = _ADz.ADstrasse & vbLf & _ADz.ADplz & " " & _ADz.ADort
                    aaStrasse = _ADz.ADstrasse
                Else
                    aaStrasseOrt = _ADz.ADstrasse & vbLf & _ADz.ADstrobjekt & vbLf & _ADz.ADplz & " " & _ADz.ADort
                    aaStrasse = _ADz.ADstrasse & ", " & _ADz.ADstrobjekt
                End If
                aaPlz = _ADz.ADplz
                aaOrt = Trim(_ADz.ADplz & " " & _ADz.ADort)
                If _ADz.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADz.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADz.ADort)
                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")

            End If

            ' ZUSATZKENNZEICHEN = 2  FIRMEN ANSCHRIFT
            '
            If nZUSKZ = "2" Then
                'Firma produzieren
                If _ADz.ADland <> "NL" And _ADz.ADland <> "BE" Then

                    ' Anrede bei Partnern normalsweise ausfüllen 
                    AnredeZ(1) = Trim(_CANz.CTPtxt2)
                    ' Mode 2 builds the salutation and the record's own name as in P. The
                    ' partner's name follows in the next slot, and street and place come from the
                    ' linked record.
                    If Len(_CTBz.CTPtxt1) > 1 And _CTBz.CTPtxt2 = "J" Then
                        If Len(AnredeZ(1)) > 0 Then
                            AnredeZ(1) = AnredeZ(1) & " " & _CTBz.CTPtxt1
                        Else
                            AnredeZ(1) = _CTBz.CTPtxt1
                        End If
                    End If
                    AnredeF(1) = AnredeZ(1)
                    If _ADz.ADfadnr <> 0 And _ADz._ADadtype <> "F" Then
                        If Trim(_CANz.CTPtxt2) = Trim(_CANf.CTPtxt2) Then
                            ' gleiche Anrede:  Herr, Frau usw. NACHNAME  nur einmal 
                            If Trim(_CANz.CTPtxt2) <> "" Then
                                AnredeZ(1) = "An"
                            End If
                        Else
                            AnredeZ(1) = AnredeZ(1) & " und " & Trim(_CANf.CTPtxt2)
                            If Len(_CTBf.CTPtxt1) > 1 And _CTBf.CTPtxt2 = "J" Then
                                AnredeZ(1) = AnredeZ(1) & " " & _CTBf.CTPtxt1
                            End If
                        End If
                        If Programmoptionen.PARVK6.x2 = "F" Then
                            AnredeZ(1) = "Familie"
                        End If
                    End If
                    '
                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            AnredeZ(2) = vbLf & Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                            If _CTz.CTPtxt3 <> "" Then
                                ' Professor im Namen 
                                AnredeZ(2) = AnredeZ(2) & ", " & _CTz.CTPtxt3
                            End If
                        Else
                            AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                        End If
                    Else
                        AnredeZ(2) = vbLf & Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1)
                    End If
                    AnredeF(2) = AnredeZ(2)
                    ir = 3
                Else
                    Dim lzvnf As String
                    If Len(_ADz.ADvnf2) > 0 Then
                        Try
                            lzvnf = Left(_ADz.ADvnf2.Split(" ").GetValue(0), 1) & ". "
                            Try
                                lzvnf = Trim(lzvnf) & Left(_ADz.ADvnf2.Split(" ").GetValue(1), 1) & ". " & _ADz.ADznf1
                            Catch ex As Exception
                                lzvnf = lzvnf & _ADz.ADznf1
                            End Try
                        Catch ex As Exception
                            lzvnf = Left(_ADz.ADvnf2, 1) & ". " & _ADz.ADznf1
                        End Try
                    Else
                        lzvnf = _ADz.ADznf1
                    End If

                    If Len(_CTz.CTPtxt1) > 1 Then
                        If _CTz.CTPtxt2 <> "" Then
                            AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & _CTz.CTPtxt2 & " " & lzvnf)
                        Else
                            AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & lzvnf)
                        End If
                    Else
                        AnredeZ(1) = Trim(_CANz.CTPtxt2 & " " & lzvnf)
                    End If
                    ir = 2
                End If

                '
                If _ADz.ADfadnr <> 0 And _ADz._ADadtype <> "F" Then
                    If Len(_CTf.CTPtxt1) > 1 Then
                        If _CTf.CTPtxt2 <> "" Then
                            ' Name 
                            AnredeZ(ir) = vbLf & Trim(_CTf.CTPtxt2 & " " & _ADf.ADvnf2 & " " & _ADf.ADznf1)
                            If _CTf.CTPtxt3 <> "" Then
                                ' Professor im Namen 
                                AnredeZ(ir) = AnredeZ(ir) & ", " & _CTf.CTPtxt3
                            End If
                        Else
                            AnredeZ(ir) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1 & ", " & _CTf.CTPtxt3)
                        End If
                    Else
                        AnredeZ(ir) = vbLf & Trim(_ADf.ADvnf2 & " " & _ADf.ADznf1)
                    End If
                    ' The same 45-character rule as in mode P, applied to slots ir-1 and ir.
                    ' Afterwards ir advances, and i points at a slot that stays empty; empty slots
                    ' are left out when the blocks are joined.
                    If (Len(Trim(AnredeZ(ir - 1))) + Len(Trim(AnredeZ(ir)))) < 45 Then
                        AnredeZ(ir - 1) = AnredeZ(ir - 1) & " und " & AnredeZ(ir).Substring(1)
                        AnredeZ(ir) = ""
                        ir = ir - 1
                    Else
                        AnredeZ(ir - 1) = AnredeZ(ir - 1) & " und"
                    End If
                    ir = ir + 1
                End If
                i = ir

                ir = ir + 1
                '
                If _ADf.ADstrasse <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrasse)
                    AnredeF(ir) = AnredeZ(ir)
                    ir = ir + 1
                End If

                If _ADf.ADstrobjekt <> "" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADstrobjekt)
                    AnredeF(ir) = AnredeZ(ir)
                    ir = ir + 1
                End If

                If (_ADf.ADland = "NL" Or _ADf.ADland = "BE") And gUSRland = "NL" Then
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                    AnredeF(ir) = AnredeZ(ir)
                Else
                    AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort)
                    If _ADf.ADland <> gUSRland Then
                        AnredeZ(ir) = vbLf & Trim(_ADf.ADplz & " " & _ADf.ADort.ToUpper)
                    End If
                    AnredeF(ir) = AnredeZ(ir)
                End If
                If _ADf.ADland <> gUSRland Then
                    ir = ir + 1
                    AnredeZ(ir) = vbLf & Trim(LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper)
                    AnredeF(ir) = AnredeZ(ir)
                End If
                'Fax Firma im aA 
                aaFax = _ADz.ADfaxf
                ' The same fax priority as in modes F and C.
                If aaFax = "" Then aaFax = _ADf.ADfaxf
                If aaFax = "" Then aaFax = _ADf.ADfaxp
                '
                If Len(Trim(_ADf.ADstrobjekt)) = 0 Then
                    aaStrasseOrt = _ADf.ADstrasse & vbLf & _ADf.ADplz & " " & _ADf.ADort
                    aaStrasse = _ADf.ADstrasse
                Else
                    aaStrasseOrt = _ADf.ADstrasse & vbLf & _ADf.ADstrobjekt & vbLf & _ADf.ADplz & " " & _ADf.ADort
                    aaStrasse = _ADf.ADstrasse & ", " & _ADf.ADstrobjekt
                End If
                aaPlz = _ADf.ADplz
                aaOrt = Trim(_ADf.ADplz & " " & _ADf.ADort)
                If _ADf.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADf.ADort)
                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")
            End If

            ' Each non-empty slot is appended in slot order. Because slots 2 and above start with
            ' vbLf, the result is a line-broken block.
            For ir = 1 To 8
                If AnredeZ(ir) <> "" Then
                    aaAnschrift = aaAnschrift + AnredeZ(ir)
                End If
                If AnredeF(ir) <> "" Then
                    aaAnschriftSolo = aaAnschriftSolo + AnredeF(ir)
                End If
            Next

            ' aaAnschriftWVadr leaves out slot 1, the salutation. Substring(1) then drops the
            ' first character, which is the vbLf of the first appended slot.
            For ir = 2 To 8
                If AnredeZ(ir) <> "" Then
                    aaAnschriftWVadr = aaAnschriftWVadr + AnredeZ(ir)
                End If
            Next
            aaAnschriftWVadr = aaAnschriftWVadr.Substring(1)
            ' Only the slots up to i, as set by the chosen mode.
            For ir = 1 To i
                If AnredeZ(ir) <> "" Then
                    aaAnschrFax = aaAnschrFax + AnredeZ(ir)
                End If
            Next

            ' Ersetze Zeilenumbruch für 1 zeilige Ausgaben 
            If Len(aaAnschriftWVadr) > 0 Then aaAnschriftWVadr1z = aaAnschriftWVadr.Replace(vbLf, ", ")

            ' Verarbeite führenden Zeilenumbruch 
            If aaAnschrift.StartsWith(vbLf) Then aaAnschrift = aaAnschrift.Remove(0, 1)
            ' A block starts with vbLf when slot 1 is empty, for example when there is no
            ' salutation word; that one character is removed.
            If aaAnschrFax.StartsWith(vbLf) Then aaAnschrFax = aaAnschrFax.Remove(0, 1)
            If aaAnschriftWVadr.StartsWith(vbLf) Then aaAnschriftWVadr = aaAnschriftWVadr.Remove(0, 1)

            ' Wie oben nur ohne LAND und Firma 
            '
            Dim AnredeZV(8) As String

            ' ZUSATZKENNZEICHEN = P
            If nZUSKZ = "P" Then
                ' Compact P block: slot 1 holds the name without a salutation word. A type F
                ' record, or a code of 100 or more, splits ADznf1 and ADvnf2 into two slots and
                ' moves ir to 3.
                ir = 2
                If Len(_CTz.CTPtxt1) > 1 Then
                    If _CTz.CTPtxt2 <> "" Then
                        AnredeZV(1) = Trim(_CTz.CTPtxt2 & " " & _ADz.ADvnf2 & " " & _ADz.ADznf1)
                        If _CTz.CTPtxt3 <> "" Then
                            ' Professor im Namen 
                            AnredeZV(1) = AnredeZV(1) & ", " & _CTz.CTPtxt3
                        End If
                    Else
                        AnredeZV(1) = Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1 & ", " & _CTz.CTPtxt3)
                    End If
                Else
                    If logKzFirma = False And _ADz.ADanrede < 100 Then
                        AnredeZV(1) = Trim(_ADz.ADvnf2 & " " & _ADz.ADznf1)
                    Else
                        AnredeZV(1) = Trim(_ADz.ADznf1)
                        If _ADz.ADvnf2 <> "" Then
                            AnredeZV(2) = vbLf & Trim(_ADz.ADvnf2)
                            ir = 3
                        End If
                    End If
                End If

                ' Street and place share one line, with ADland in front of the postal code.
                ' Example: street "Main St 1", land "XX", postal code "123" and town "Town" give
                ' "Main St 1, XX 123 Town".
                If _ADz.ADstrasse <> "" Then
                    AnredeZV(ir) = vbLf & Trim(_ADz.ADstrasse) & ", " & Trim(_ADz.ADland & " " & _ADz.ADplz & " " & _ADz.ADort)
                Else
                    AnredeZV(ir) = vbLf & Trim(_ADz.ADland & " " & _ADz.ADplz & " " & _ADz.ADort)
                End If
                ir = ir + 1

                ' Phone and fax go into one slot, as "T: ..." and/or "F: ..." on separate lines.
                ' Private records use ADtelp and ADfaxp, type F records use ADtelf and ADfaxf.
                ' When both are empty, the slot stays empty.
                If logKzFirma = False Then
                    If _ADz.ADtelp <> "" And _ADz.ADfaxp <> "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADz.ADtelp & vbLf & "F: " & _ADz.ADfaxp
                    End If
                    If _ADz.ADtelp <> "" And _ADz.ADfaxp = "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADz.ADtelp
                    End If
                    If _ADz.ADtelp = "" And _ADz.ADfaxp <> "" Then
                        AnredeZV(ir) = vbLf & "F: " & _ADz.ADfaxp
                    End If
                Else
                    If _ADz.ADtelf <> "" And _ADz.ADfaxf <> "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADz.ADtelf & vbLf & "F: " & _ADz.ADfaxf
                    End If
                    If _ADz.ADtelf <> "" And _ADz.ADfaxf = "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADz.ADtelf
                    End If
                    If _ADz.ADtelf = "" And _ADz.ADfaxf <> "" Then
                        AnredeZV(ir) = vbLf & "F: " & _ADz.ADfaxf
                    End If
                End If
                '
                aaPlz = _ADz.ADplz
                ' aaPlz and aaOrt are recomputed from the record itself with the same gFirmaLand
                ' rule as above.
                aaOrt = Trim(_ADz.ADplz & " " & _ADz.ADort)
                If _ADz.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADz.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADz.ADort)
                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")

            End If

            ' ZUSATZKENNZEICHEN = F
            '
            ' ZUSATZKENNZEICHEN = H Firma mit Personenname 
            '
            If nZUSKZ = "F" Or nZUSKZ = "H" Then
                '
                ' Firma produzieren 
                '
                AnredeZV(1) = Trim(_ADf.ADznf1)
                ' Compact F/H block: the linked record's ADznf1 and optional ADvnf2, then the
                ' person line as in the full block, then the linked record's location line. A
                ' phone/fax slot is added only when the linked record has a firm phone or firm
                ' fax.
                ir = 2
                If _ADf.ADvnf2 <> "" Then
                    AnredeZV(2) = vbLf & Trim(_ADf.ADvnf2)
                    ir = 3
                End If

                Select Case nZUSKZ
                    Case "F"
                        AnredeZV(ir) = vbLf & Trim(aaName)
                    Case "H"
                        AnredeZV(ir) = vbLf & Trim(_CZKz.CTPtxt2 & aaName)
                End Select
                ir = ir + 1

                If _ADf.ADstrasse <> "" Then
                    AnredeZV(ir) = vbLf & Trim(_ADf.ADstrasse) & ", " & Trim(_ADf.ADland & " " & _ADf.ADplz & " " & _ADf.ADort)
                Else
                    AnredeZV(ir) = vbLf & Trim(_ADf.ADland & " " & _ADf.ADplz & " " & _ADf.ADort)
                End If
                If _ADf.ADtelf <> "" Or _ADf.ADfaxf <> "" Then
                    ir = ir + 1
                    If _ADf.ADtelf <> "" And _ADf.ADfaxf <> "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADf.ADtelf & vbLf & "F: " & _ADf.ADfaxf
                    End If
                    If _ADf.ADtelf <> "" And _ADf.ADfaxf = "" Then
                        AnredeZV(ir) = vbLf & "T: " & _ADf.ADtelf
                    End If
                    If _ADf.ADtelf = "" And _ADf.ADfaxf <> "" Then
                        AnredeZV(ir) = vbLf & "F: " & _ADf.ADfaxf
                    End If
                End If
                aaPlz = _ADf.ADplz
                aaOrt = Trim(_ADf.ADplz & " " & _ADf.ADort)
                If _ADf.ADland <> gFirmaLand Then
                    aaOrt = aaOrt.ToUpper & vbLf & LadeCodebezeichnung_2("LAND", _ADf.ADland, "A").ToUpper
                End If
                aaOrtsolo = Trim(_ADf.ADort)
                If Len(aaOrt) > 0 Then aaOrt1z = aaOrt.Replace(vbLf, ", ")
            End If


            ' Only modes P, F and H fill AnredeZV, so aaAnschriftWV and its one-line form stay
            ' unset for C and 2.
            For ir = 1 To 8
                If AnredeZV(ir) <> "" Then
                    aaAnschriftWV = aaAnschriftWV + AnredeZV(ir)
                End If
            Next

            ' Einzeilige Produktion mit einzigem Ersatz des Zeilenumbruchs durch ", "
            '
            If Len(aaStrasseOrt) > 0 Then aaStrasseOrt1z = aaStrasseOrt.Replace(vbLf, ", ")

            If Len(aaAnschriftWV) > 0 Then aaAnschriftWV1z = aaAnschriftWV.Replace(vbLf, ", ")

            ' The place comes first, then the street. Example: aaOrt "123 TOWN" + vbLf + "COUNTRY"
            ' with aaStrasse "Main St 1" gives "123 TOWN, COUNTRY, Main St 1".
            If Len(aaOrt) > 0 Then aaOrtStrasse1z = aaOrt.Replace(vbLf, ", ") & ", " & aaStrasse

            ' Verarbeite führenden Zeilenumbruch 
            If Len(aaAnschriftWV) > 0 Then If aaAnschriftWV.StartsWith(vbLf) Then aaAnschriftWV = aaAnschriftWV.Remove(0, 1)

        Catch ex As Exception
            ' An exception inside the block ends construction with the fields assigned so far. It
            ' shows the parameters and the exception text in a message box, and the exception is
            ' not passed on to the caller.
            MsgBox(nADNR & "|" & nZUSKZ & "|" & nPrimary & "|" & nFirst & vbNewLine & ex.ToString, MsgBoxStyle.Critical, "Fehler in Adresse_aufbereitet")
        End Try

    End Sub

End Class
