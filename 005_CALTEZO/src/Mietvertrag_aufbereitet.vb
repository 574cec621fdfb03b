' Loads one rental contract by its number and flattens it, together with its project, its linked
' addresses and its rented units, into public fields for use as contract text. The constructor
' does all the work in a fixed order. It reads the contract and the project first, then the first
' and an optional second tenant directly from address records, then the unit rows, whose amounts
' are summed and whose unit numbers are grouped into residential, parking and other lists. Fee,
' honorarium and electricity amounts are derived from those sums. Formatted address objects then
' supply names, bank lines, salutations, the tenant address block and the landlord data.
Imports GCON.syFunktionen
Imports GCON.syKonstanten


Public Class Mietvertrag_aufbereitet
    Public kaSprache As String
    Public kaAdnr1 As Long
    Public kaAdnr2 As Long
    Public kaAdnr3 As Long
    Public kaAdnr4 As Long
    Public kaAnrede1 As String
    ''' <summary>
    ''' Second code description of the first tenant's salutation code; it is kept private because it
    ''' only feeds the salutation line built in front of kaMieterAnschrift.
    ''' </summary>
    Private kaAnrede1w As String
    Public kaAnrede2 As String
    Private kaAnrede2w As String
    Public kaVname1 As String
    Public kaVname2 As String
    Public kaFname1 As String
    Public kaFname2 As String
    Public kaMname1 As String
    Public kaMname2 As String
    Public kaTitel1 As String
    Public kaTitel2 As String
    Public kaGebdat1 As String
    Public kaGebdat2 As String
    Public kaGebort1 As String
    Public kaGebort2 As String
    Public kaBeruf1 As String
    Public kaBeruf2 As String
    Public kaStaatsb1 As String
    Public kaStaatsb2 As String
    Public kaEmail1 As String
    Public kaEmail2 As String
    Public kaHomepage1 As String
    Public kaHomepage2 As String
    Public kaFamstand1 As String
    Public kafamstand2 As String
    Public kaSvnr1 As String
    Public kaSvnr2 As String
    Public kaStrasse As String
    Public kaStrasse2 As String
    Public kaLand As String
    Public kaLand2 As String
    Public kaPLZ As String
    Public kaPLZ2 As String
    Public kaOrt As String
    Public kaOrt2 As String
    ''' <summary>
    ''' Filled from the formatted address object's aaOrtsolo, next to kaOrt, which holds aaOrt from
    ''' the same object.
    ''' </summary>
    Public kaOrtSolo As String
    Public kaOrt2Solo As String
    Public kaAnschrift1 As String
    Public kaAnschrift2 As String
    ''' <summary>
    ''' The "neu" address variants come from the formatted address objects, while kaAnschrift1 and
    ''' kaAnschrift2 are assembled by hand from the raw address records.
    ''' </summary>
    Public kaAnschrift1neu As String
    Public kaAnschrift2neu As String
    ''' <summary>
    ''' Single-line form of kaAnschrift1 or kaAnschrift2, with each line feed replaced by ", ".
    ''' </summary>
    Public kaAnschrift1einz As String
    Public kaAnschrift2einz As String
    Public kaLandBez1 As String
    Public kaLandBez2 As String
    Public kaDatum As Date

    Public Vertragsbeginn As Date
    Public Vertragsende As Date
    Public Laufzeit As Long
    Public KündigungMonate As Long
    Public KündigungErste As Date
    Public Kaution As Double
    Public Kautionlaufzeit As Date
    Public Mietfälligkeit As Long
    Public MVKdatum As Date
    Public MVKbeginn As Date
    Public MVKende As Date
    Public MVKlaufzeit As Long
    Public MVKkuendigung As Long
    Public MVKkuendigung1 As Date
    Public MVKkaution As Double
    Public MVKkautionlfz As Date
    Public MVKmietfaelligkeit As Long
    Public MVKvpi As String
    Public MVKbemerkungen As String
    Public kaBemerkungen As String

    Public kaMieterAnschrift As String
    Public kaMieterKomplett As String
    Public kaVermieterAnschrift As String
    Public kaVermieterBriefanrede As String
    Public kaVermieterTelEmail As String
    Public kaVermieterName As String
    Public kaVermieterStrasseOrt As String
    Public kaTelefon1 As String
    Public kaTelefon2 As String
    Public kaTelefonFirma1 As String
    Public kaTelefonFirma2 As String
    Public kaName1Komplett As String
    Public kaName2Komplett As String
    Public kaMieter1 As String
    Public kaMieter2 As String
    Public kaMieter1kurz As String
    Public kaMieter2kurz As String
    Public kaMieterkurz As String
    Public kaMieter1de As String
    Public kaMieter2de As String
    Public kaTel1 As String
    Public kaTel2 As String
    Public kaMobil1 As String
    Public kaMobil2 As String
    Public kaTel1Firma As String
    Public kaTel2Firma As String
    Public kaMobil1Firma As String
    Public kaMobil2Firma As String
    Public kaFax1 As String
    Public kaFax2 As String
    Public kaProjektnr As Long
    Public kaVertragsnr As Long
    ''' <summary>
    ''' Every unit row of the contract in output order: all residential units first, then all
    ''' others, each group in the order of the unit query.
    ''' </summary>
    Public kaTops As New System.Collections.ArrayList
    ''' <summary>
    ''' Residential units (third unit-type text "1"), keyed by the 1-based loop position, so
    ''' GetByIndex returns them in query order.
    ''' </summary>
    Public kaTopsW As New System.Collections.SortedList
    ''' <summary>
    ''' Every unit whose third unit-type text is not "1"; this also includes the entries of
    ''' kaTopsTG2 and kaTopsRest.
    ''' </summary>
    Public kaTopsTG As New System.Collections.SortedList
    ''' <summary>
    ''' Subset of kaTopsTG whose fifth unit-type text is "P"; only these add to the ...TG amount
    ''' totals.
    ''' </summary>
    Public kaTopsTG2 As New System.Collections.SortedList
    Public kaTopsRest As New System.Collections.SortedList
    Public kaTopsListe As String
    Public kaTopsWListe As String
    Public kaTopsListeP As String
    Public kaTopsListeAP As String
    Public kaTGListe As String
    Public kaTGListeP As String
    Public kaTGListeAP As String
    Public kaTG2Liste As String
    Public kaRestListe As String
    Public kaTopGeschoss As String
    Public kaBaulos As String
    Public kaBaulosAnschrift As String
    Public kaTopnetto As Double
    Public kaTopnettoBK As Double
    Public kaTopnettoTG As Double
    Public kaTopmwst As Double
    Public kaTopmwstBK As Double
    Public kaTopmwstTG As Double
    Public kaTopbrutto As Double
    Public kaTopbruttoBK As Double
    Public kaTopbruttoTG As Double
    Public kaBKanzahl As Long
    ''' <summary>
    ''' Sums of the units' "A" amounts; if their gross total stays zero they are replaced by the
    ''' ordinary totals after the unit loop.
    ''' </summary>
    Public kxTopnetto As Double
    Public kxTopmwst As Double
    Public kxTopbrutto As Double
    Public kaHonorarNetto As Double
    Public kaHonorarMwStp As Double
    Public kaHonorarMwSt As Double
    Public kaHonorarBrutto As Double
    Public kxHonorarNetto As Double
    Public kxHonorarMwStp As Double
    Public kxHonorarMwSt As Double
    Public kxHonorarBrutto As Double
    Public kaTopmwstproz As Double
    Public kaVertragsgebühr As Double
    Public kaVertragskosten As Double
    Public kaFAgebühr As Double
    Public kaStromakonto As Double

    Public raAdresse As String
    Public raName1 As String
    Public raName2 As String
    Public raName1oA As String
    Public raName2oA As String
    Public raBanrede1 As String
    Public raBanrede2 As String
    Public raBanrede As String
    Public raBank As String
    Public raKonto As String
    Public raKontoWortlaut As String
    Public raBankBIC As String
    Public raKontoIBAN As String
    Public raKontoKomplett As String
    Public raKontobezeichnung As String
    Public raKonto3z As String
    Public raKonto1z As String

    Public vBank As String
    Public vKonto As String
    Public vKontoWortlaut As String
    Public vBankBIC As String
    Public vKontoIBAN As String
    Public vKontoKomplett As String
    Public vKonto3z As String
    Public vKonto1z As String

    Public baBankNamenMieter As String
    Public baBankNamenMieteroA As String
    Public raUid1 As String
    Public raUid2 As String

    Public xTop1 As String
    Public xTop1art As String
    Public xTop2 As String
    Public xTop2art As String
    Public xStrasse As String
    Public xPlz As String
    Public xOrt As String

    ''' <summary>
    ''' Record objects used as readers: each Read_ or Lade_ call returns a new record that replaces
    ''' the field's value.
    ''' </summary>
    Private rMVK As New CALTEZO.MVERTRAG
    Private rPJ As New CALTEZO.PROJEKT
    Private rAD As New CALTEZO.ADRESSE
    Private MVT As New CALTEZO.MVERTRAG_TOPListe
    Private rMVT As New CALTEZO.MVERTRAG_TOP
    Private rTOP As New CALTEZO.TOPS

    ''' <summary>
    ''' Builds every field from the contract number. If the contract cannot be read, the constructor
    ''' returns at once, all fields keep their default values and every collection stays empty.
    ''' </summary>
    Sub New(ByVal nVERTRAGSNR As Long)
        Dim cnt As Integer
        Dim asAnschrift(3) As String
        kaFname2 = ""

        ' rMVK becomes Nothing when no contract exists, which is why the method stops before
        ' anything else is read from it.
        rMVK = rMVK.Read_MVERTRAG(nVERTRAGSNR)
        If rMVK Is Nothing Then Return
        rPJ = rPJ.Read_PROJEKT(rMVK.MVKprojektnr)
        xStrasse = rPJ.PJstrasse
        xPlz = rPJ.PJplz
        xOrt = rPJ.PJort
        With rMVK
            kaAdnr1 = .MVKadnr
            kaAdnr2 = .MVKadnr2
            kaAdnr3 = .MVKadnr3
            kaAdnr4 = .MVKadnr4
            kaProjektnr = .MVKprojektnr
            kaVertragsnr = .MVKvertragsnr
            MVKdatum = .MVKdatum
            MVKbeginn = .MVKbeginn
            MVKende = .MVKende
            MVKlaufzeit = Convert.ToInt64(.MVKlaufzeit)
            MVKkuendigung = .MVKkuendigung
            MVKkuendigung1 = .MVKkuendigung1
            MVKkaution = Convert.ToDouble(.MVKkaution)
            MVKkautionlfz = .MVKkautionLfz
            MVKmietfaelligkeit = .MVKmietfaelligkeit
            MVKbemerkungen = .MVKbemerkungen
            ' Index text from the "MVINDEX" code table, looked up with the project's country as
            ' the last argument, whereas the tenant lookups below pass "A" or the tenant's
            ' language.
            MVKvpi = A_BO.LadeCodebezeichnung("MVINDEX", .MVKvpi, rPJ.PJland)
        End With

        ' The first tenant's record also sets kaSprache, which the second tenant's family status
        ' and citizenship lookups reuse.
        rAD = rAD.Read_ADRESSE(rMVK.MVKadnr, False)
        kaSprache = rAD.ADsprache
        kaAnrede1 = A_BO.LadeCodebezeichnung("ANREDE", rAD.ADanrede, "A")
        kaAnrede1w = A_BO.LadeCodebezeichnung_2("ANREDE", rAD.ADanrede, "A")
        kaVname1 = Trim(rAD.ADvnf2)
        kaFname1 = Trim(rAD.ADznf1)
        kaMname1 = Trim(rAD.ADledname)
        kaFamstand1 = A_BO.LadeCodebezeichnung("FAMILIENSTAND", rAD.ADfamstand, kaSprache)
        kaTel1 = Trim(rAD.ADtelp)
        kaMobil1 = Trim(rAD.ADmobil1)
        kaTel1Firma = Trim(rAD.ADtelf)
        kaMobil1Firma = Trim(rAD.ADmobil2)
        kaFax1 = Trim(rAD.ADfaxp)
        ' The private fax number is preferred; the company fax is used only when the private one
        ' is empty after trimming.
        If kaFax1 = "" Then kaFax1 = rAD.ADfaxf
        ' Birth dates not after 1900 are not formatted, so kaGebdat1 keeps its default value and
        ' later shows as empty text.
        If rAD.ADgebdatum > #1/1/1900# Then kaGebdat1 = Format(rAD.ADgebdatum, gGebDatfmt)
        kaGebort1 = rAD.ADgebort
        kaSvnr1 = rAD.ADsvnr
        kaBeruf1 = Trim(rAD.ADberuf)
        kaStaatsb1 = A_BO.LadeCodebezeichnung("STAATSBÜRGERSCH", rAD.ADstaatsb, kaSprache)
        kaTitel1 = A_BO.LadeCodebezeichnung("TITEL", rAD.ADtitel, "A")
        kaLandBez1 = A_BO.LadeCodebezeichnung_2("LAND", rAD.ADland, "A").ToUpper
        kaTelefon1 = Trim(rAD.ADtelp)
        ' Private phone and first mobile number are joined as "phone | mobile"; if the phone is
        ' empty the mobile stands alone. Example: "0123" and "0456" give "0123 | 0456".
        If kaTelefon1 = "" Then
            kaTelefon1 = Trim(rAD.ADmobil1)
        Else
            If rAD.ADmobil1.Length > 0 Then kaTelefon1 = kaTelefon1 & " | " & Trim(rAD.ADmobil1)
        End If
        kaTelefonFirma1 = Trim(rAD.ADtelf)
        If kaTelefonFirma1 = "" Then
            kaTelefonFirma1 = Trim(rAD.ADmobil2)
        Else
            If rAD.ADmobil2.Length > 0 Then kaTelefonFirma1 = kaTelefonFirma1 & " | " & Trim(rAD.ADmobil2)
        End If
        kaEmail1 = rAD.ADemail
        kaHomepage1 = rAD.ADinternet
        ' asAnschrift is used from index 1 to 3, and index 0 stays unused. Only the street goes in
        ' without a leading line feed. If the street is empty, the address therefore starts with a
        ' line feed.
        cnt = 1
        If rAD.ADstrasse <> "" Then
            asAnschrift(1) = Trim(rAD.ADstrasse)
            cnt = 2
        End If
        If rAD.ADstrobjekt <> "" Then
            asAnschrift(cnt) = Chr(10) & Trim(rAD.ADstrobjekt)
            cnt += 1
        End If
        If rAD.ADort <> "" Then
            ' Only addresses outside the country in gUSRland get the country code placed before
            ' the postal code.
            If rAD.ADland <> gUSRland Then
                asAnschrift(cnt) = Chr(10) & Trim(rAD.ADland & " " & rAD.ADplz & " " & rAD.ADort)
            Else
                asAnschrift(cnt) = Chr(10) & Trim(rAD.ADplz & " " & rAD.ADort)
            End If
        End If
        ' Empty slots are skipped, so an address without object line has no blank line in between.
        For cnt = 1 To 3
            If asAnschrift(cnt) <> "" Then kaAnschrift1 = kaAnschrift1 & asAnschrift(cnt)
        Next

        ' Title code row: a CTPtxt1 longer than one character counts as a title; CTPtxt2 is put in
        ' front of the name and CTPtxt3 is put after it following a comma.
        Dim rTitel1 As New CALTEZO.CODE_POS
        rTitel1 = rTitel1.Lade_CODE_POS("TITEL", rAD.ADtitel)
        With rTitel1
            If Len(.CTPtxt1) > 1 Then
                If .CTPtxt2 <> "" Then
                    kaName1Komplett = Trim(.CTPtxt2 & " " & rAD.ADvnf2 & " " & rAD.ADznf1)
                    If .CTPtxt3 <> "" Then kaName1Komplett = kaName1Komplett & ", " & .CTPtxt3
                Else
                    kaName1Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1 & ", " & .CTPtxt3)
                End If
            Else
                kaName1Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)
            End If
        End With
        kaMieter1 = kaName1Komplett
        ' Short form is the first initial, a dot and the surname with no space in between; without
        ' a first name only the surname is used.
        If Len(rAD.ADvnf2) > 0 Then kaMieter1kurz = Mid(rAD.ADvnf2, 1, 1) & "." & rAD.ADznf1 Else kaMieter1kurz = rAD.ADznf1
        If rAD.ADledname <> "" Then kaName1Komplett = kaName1Komplett & ", geb. " & rAD.ADledname
        ' The birth date in parentheses is always appended, so with no formatted date the text
        ' ends in " ()".
        kaName1Komplett = kaName1Komplett & " (" & kaGebdat1 & ")"
        kaBemerkungen = rAD.ADbemerkung

        ' A second tenant number of zero means a single tenant, and every field ending in 2 keeps
        ' its default value.
        If rMVK.MVKadnr2 <> 0 Then
            rAD = rAD.Read_ADRESSE(rMVK.MVKadnr2, False)
            kaAnrede2 = A_BO.LadeCodebezeichnung("ANREDE", rAD.ADanrede, "A")
            kaAnrede2w = A_BO.LadeCodebezeichnung_2("ANREDE", rAD.ADanrede, "A")
            kaVname2 = Trim(rAD.ADvnf2)
            kaFname2 = Trim(rAD.ADznf1)
            kaMname2 = Trim(rAD.ADledname)
            kafamstand2 = A_BO.LadeCodebezeichnung("FAMILIENSTAND", rAD.ADfamstand, kaSprache)
            kaTel2 = Trim(rAD.ADtelp)
            kaMobil2 = Trim(rAD.ADmobil1)
            kaTel2Firma = Trim(rAD.ADtelf)
            kaMobil2Firma = Trim(rAD.ADmobil2)
            kaFax2 = Trim(rAD.ADfaxp)
            If kaFax2 = "" Then kaFax2 = rAD.ADfaxf
            If rAD.ADgebdatum > #1/1/1900# Then kaGebdat2 = Format(rAD.ADgebdatum, gGebDatfmt)
            kaGebort2 = rAD.ADgebort
            kaSvnr2 = rAD.ADsvnr
            kaBeruf2 = Trim(rAD.ADberuf)
            kaStaatsb2 = A_BO.LadeCodebezeichnung("STAATSBÜRGERSCH", rAD.ADstaatsb, kaSprache)
            kaTitel2 = A_BO.LadeCodebezeichnung("TITEL", rAD.ADtitel, "A")
            kaLandBez2 = A_BO.LadeCodebezeichnung_2("LAND", rAD.ADland, "A").ToUpper
            kaTelefon2 = Trim(rAD.ADtelp)
            If kaTelefon2 = "" Then
                kaTelefon2 = Trim(rAD.ADmobil1)
            Else
                If rAD.ADmobil1.Length > 0 Then kaTelefon2 = kaTelefon2 & " | " & Trim(rAD.ADmobil1)
            End If
            kaTelefonFirma2 = Trim(rAD.ADtelf)
            If kaTelefonFirma2 = "" Then
                kaTelefonFirma2 = Trim(rAD.ADmobil2)
            Else
                If rAD.ADmobil2.Length > 0 Then kaTelefonFirma2 = kaTelefonFirma2 & " | " & Trim(rAD.ADmobil2)
            End If
            kaEmail2 = rAD.ADemail
            kaHomepage2 = rAD.ADinternet
            ' ReDim clears the slots left by the first tenant, so none of their lines can leak
            ' into kaAnschrift2.
            ReDim asAnschrift(3)
            cnt = 1
            If rAD.ADstrasse <> "" Then
                asAnschrift(1) = Trim(rAD.ADstrasse)
                cnt = 2
            End If
            If rAD.ADstrobjekt <> "" Then
                asAnschrift(cnt) = Chr(10) & Trim(rAD.ADstrobjekt)
                cnt += 1
            End If
            If rAD.ADort <> "" Then
                If rAD.ADland <> gUSRland Then
                    asAnschrift(cnt) = Chr(10) & Trim(rAD.ADland & " " & rAD.ADplz & " " & rAD.ADort)
                Else
                    asAnschrift(cnt) = Chr(10) & Trim(rAD.ADplz & " " & rAD.ADort)
                End If
            End If
            For cnt = 1 To 3
                If asAnschrift(cnt) <> "" Then kaAnschrift2 = kaAnschrift2 & asAnschrift(cnt)
            Next

            Dim rTitel2 As New CALTEZO.CODE_POS
            rTitel2 = rTitel2.Lade_CODE_POS("TITEL", rAD.ADtitel)
            With rTitel2
                If Len(.CTPtxt1) > 1 Then
                    If .CTPtxt2 <> "" Then
                        kaName2Komplett = Trim(.CTPtxt2 & " " & rAD.ADvnf2 & " " & rAD.ADznf1)
                        If .CTPtxt3 <> "" Then kaName2Komplett = kaName2Komplett & ", " & .CTPtxt3
                    Else
                        kaName2Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1 & ", " & .CTPtxt3)
                    End If
                Else
                    kaName2Komplett = Trim(rAD.ADvnf2 & " " & rAD.ADznf1)
                End If
            End With
            kaMieter2 = kaName2Komplett
            If Len(rAD.ADvnf2) > 0 Then kaMieter2kurz = Mid(rAD.ADvnf2, 1, 1) & "." & rAD.ADznf1 Else kaMieter2kurz = rAD.ADznf1
            If rAD.ADledname <> "" Then kaName2Komplett = kaName2Komplett & ", geb. " & rAD.ADledname
            kaName2Komplett = kaName2Komplett & " (" & kaGebdat2 & ")"
            ' The remark of the first tenant wins; the second tenant's remark is used only if the
            ' first is empty.
            If kaBemerkungen = "" Then kaBemerkungen = rAD.ADbemerkung
        End If
        ' Each tenant's hand-built address fills in for the other's when that one is empty; the
        ' copy to the second is made only if a second tenant exists.
        If Len(kaAnschrift1) = 0 And Len(kaAnschrift2) <> 0 Then kaAnschrift1 = kaAnschrift2
        If Len(kaAnschrift2) = 0 And Len(kaAnschrift1) <> 0 And rMVK.MVKadnr2 <> 0 Then kaAnschrift2 = kaAnschrift1
        'MIETVERTRAG_TOP
        gSQLlimit = ""
        ' The sort order decides the loop positions used as keys below, and with them the order of
        ' every unit list and of xTop1 and xTop2.
        gSQLwhere = "WHERE MVTvertragsnr = " & nVERTRAGSNR & " ORDER BY [Abfrage CODE_POS EINHEITENART].CTPtxt3 DESC, [Abfrage CODE_POS EINHEITENART].CTPtxt5 DESC, TOPeinheitennr ASC"
        MVT.Load_MVERTRAG_TOP_Liste(gSQLlimit, gSQLwhere)
        With MVT
            ' The unit list is read with 1-based positions from 1 to Count_MVERTRAG_TOP.
            For cnt = 1 To .Count_MVERTRAG_TOP
                rMVT = .Get_MVERTRAG_TOP(cnt)
                ' The unit record is read as well because it carries the unit number, unit type
                ' and site data, which the contract-unit row does not.
                rTOP = rTOP.Read_TOPS(rMVT.MVTprojektnr, rMVT.MVTeinheitennr, "")
                If cnt = 1 Then
                    xTop1 = rTOP.TOPeinheitennr
                    xTop1art = A_BO.LadeCodebezeichnung("EINHEITENART", rTOP.TOPeinheitenart, "A")
                End If
                If cnt = 2 Then
                    xTop2 = rTOP.TOPeinheitennr
                    xTop2art = A_BO.LadeCodebezeichnung("EINHEITENART", rTOP.TOPeinheitenart, "A")
                End If
                ' Site and site address come from the first unit with a non-empty site. An empty
                ' site address falls back to the project street, checked on every pass.
                If kaBaulos = "" Then
                    kaBaulos = rTOP.TOPbaulos
                    kaBaulosAnschrift = rTOP._BLanschrift
                End If
                If kaBaulosAnschrift = "" Then kaBaulosAnschrift = rPJ.PJstrasse
                ' Units with third unit-type text "1" count as residential; every other value,
                ' empty text included, goes to kaTopsTG.
                If rMVT._TOPeinheitenart3 <> "1" Then
                    kaTopsTG.Add(cnt, rMVT)
                Else
                    kaTopsW.Add(cnt, rMVT)
                    ' The floor text is taken from the first residential unit only.
                    If kaTopGeschoss = "" Then kaTopGeschoss = A_BO.LadeCodebezeichnung("GESCHOSS", rMVT._TOPgeschoss, kaSprache)
                End If
                If rMVT._TOPeinheitenart3 <> "1" Then
                    ' Among the other units, only fifth type text "P" adds to the ...TG totals.
                    ' Example: two "P" units with net 50 each give kaTopnettoTG 100.
                    If rMVT._TOPeinheitenart5 = "P" Then
                        kaTopsTG2.Add(cnt, rMVT)
                        kaTopnettoTG += Convert.ToDouble(rMVT.MVTnetto)
                        kaTopmwstTG += Convert.ToDouble(rMVT.MVTmwst)
                        kaTopbruttoTG += Convert.ToDouble(rMVT.MVTbrutto)
                    Else
                        kaTopsRest.Add(cnt, rMVT)
                    End If
                End If
                ' Every unit adds to the total amounts, whatever its group.
                kaTopnetto += Convert.ToDouble(rMVT.MVTnetto)
                kaTopmwst += Convert.ToDouble(rMVT.MVTmwst)
                kaTopbrutto += Convert.ToDouble(rMVT.MVTbrutto)
                ' kaBKanzahl counts the rows whose second net amount differs from its type's
                ' default value, while the sums below still add every row.
                If rMVT.MVTnetto2 <> Nothing Then kaBKanzahl += 1
                kaTopnettoBK += Convert.ToDouble(rMVT.MVTnetto2)
                kaTopmwstBK += Convert.ToDouble(rMVT.MVTmwst2)
                kaTopbruttoBK += Convert.ToDouble(rMVT.MVTbrutto2)
                kxTopnetto += Convert.ToDouble(rMVT.MVTnettoA)
                kxTopmwst += Convert.ToDouble(rMVT.MVTmwstA)
                kxTopbrutto += Convert.ToDouble(rMVT.MVTbruttoA)
            Next
        End With
        ' A zero "A" gross total means no alternative amounts were entered, so the kx totals copy
        ' the ordinary totals and the kx honorarium uses the same base.
        If kxTopbrutto = 0 Then
            kxTopnetto = kaTopnetto
            kxTopmwst = kaTopmwst
            kxTopbrutto = kaTopbrutto
        End If
        ' Honorarium is a percentage of net rent with fixed 20 % VAT, each rounded to 2 decimals.
        ' Example: net 1000 and MVKhonorar 3 give 30.00 net, 6.00 VAT and 36.00 gross.
        If rMVK.MVKhonorar > 0 Then
            kaHonorarNetto = MathRound(kaTopnetto * Convert.ToDouble(rMVK.MVKhonorar) / 100, 2)
            kaHonorarMwStp = 20
            kaHonorarMwSt = MathRound(kaHonorarNetto * kaHonorarMwStp / 100, 2)
            kaHonorarBrutto = kaHonorarNetto + kaHonorarMwSt
            kxHonorarNetto = MathRound(kxTopnetto * Convert.ToDouble(rMVK.MVKhonorar) / 100, 2)
            kxHonorarMwStp = 20
            kxHonorarMwSt = MathRound(kxHonorarNetto * kxHonorarMwStp / 100, 2)
            kxHonorarBrutto = kxHonorarNetto + kxHonorarMwSt
        End If
        ' Residential units are joined with ", " into three parallel lists: unit numbers,
        ' parification values, and unit-type text 4 directly followed by the parification value.
        For cnt = 1 To kaTopsW.Count
            kaTops.Add(kaTopsW.GetByIndex(cnt - 1))
            If cnt = 1 Then
                kaTopsListe = kaTopsW.GetByIndex(cnt - 1).MVTeinheitennr
                kaTopsListeP = kaTopsW.GetByIndex(cnt - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsW.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsW.GetByIndex(cnt - 1)._TOPparifizierung
            Else
                kaTopsListe = kaTopsListe & ", " & kaTopsW.GetByIndex(cnt - 1).MVTeinheitennr
                kaTopsListeP = kaTopsListeP & ", " & kaTopsW.GetByIndex(cnt - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & ", " & kaTopsW.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsW.GetByIndex(cnt - 1)._TOPparifizierung
            End If
        Next

        ' Captured before " und " and the other units are appended, so kaTopsWListe holds only the
        ' residential parification values.
        kaTopsWListe = kaTopsListeP
        ' The joining " und " is added only when both groups are non-empty. Example: residential 5
        ' and 7 with others P1 and P2 give "5, 7 und P1, P2".
        If Len(kaTopsListe) > 0 And kaTopsTG.Count > 0 Then
            kaTopsListe += " und "
            kaTopsListeP += " und "
            kaTopsListeAP += " und "
        End If
        For cnt = 1 To kaTopsTG.Count
            kaTops.Add(kaTopsTG.GetByIndex(cnt - 1))
            If cnt = 1 Then
                kaTopsListe = kaTopsListe & kaTopsTG.GetByIndex(cnt - 1).MVTeinheitennr
                kaTopsListeP = kaTopsListeP & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & kaTopsTG.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
            Else
                kaTopsListe = kaTopsListe & ", " & kaTopsTG.GetByIndex(cnt - 1).MVTeinheitennr
                kaTopsListeP = kaTopsListeP & ", " & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
                kaTopsListeAP = kaTopsListeAP & ", " & kaTopsTG.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
            End If
        Next
        ' All other units except the last are joined with ", ", and the last follows " und ".
        ' Example: A, B and C give "A, B und C"; a single unit gives just "A".
        For cnt = 1 To kaTopsTG.Count - 1
            If cnt = 1 Then
                kaTGListe = kaTopsTG.GetByIndex(cnt - 1).MVTeinheitennr
                kaTGListeP = kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
                kaTGListeAP = kaTopsTG.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
            Else
                kaTGListe = kaTGListe & ", " & kaTopsTG.GetByIndex(cnt - 1).MVTeinheitennr
                kaTGListeP = kaTGListeP & ", " & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
                kaTGListeAP = kaTGListeAP & ", " & kaTopsTG.GetByIndex(cnt - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(cnt - 1)._TOPparifizierung
            End If
        Next
        If kaTopsTG.Count = 1 Then
            kaTGListe = kaTopsTG.GetByIndex(kaTopsTG.Count - 1).MVTeinheitennr
            kaTGListeP = kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
            kaTGListeAP = kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
        End If
        If kaTopsTG.Count > 1 Then
            kaTGListe = kaTGListe & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1).MVTeinheitennr
            kaTGListeP = kaTGListeP & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
            kaTGListeAP = kaTGListeAP & " und " & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPeinheitenart4 & kaTopsTG.GetByIndex(kaTopsTG.Count - 1)._TOPparifizierung
        End If
        ' Parking units and remaining units are listed one per line (CRLF), with parification
        ' values only.
        For cnt = 1 To kaTopsTG2.Count
            If cnt = 1 Then
                kaTG2Liste = kaTopsTG2.GetByIndex(cnt - 1)._TOPparifizierung
            Else
                kaTG2Liste = kaTG2Liste & vbCrLf & kaTopsTG2.GetByIndex(cnt - 1)._TOPparifizierung
            End If
        Next
        For cnt = 1 To kaTopsRest.Count
            If cnt = 1 Then
                kaRestListe = kaTopsRest.GetByIndex(cnt - 1)._TOPparifizierung
            Else
                kaRestListe = kaRestListe & vbCrLf & kaTopsRest.GetByIndex(cnt - 1)._TOPparifizierung
            End If
        Next

        Dim lMonate As Long
        ' Contract months counted inclusively; a span above 36 or below zero is set to 36.
        lMonate = DateDiff(DateInterval.Month, rMVK.MVKbeginn, rMVK.MVKende) + 1
        If lMonate > 36 Or lMonate < 0 Then lMonate = 36
        kaVertragsgebühr = MathRound(lMonate * (kaTopbrutto + kaTopbruttoBK) * 0.01, 2)
        kaVertragskosten = Convert.ToDouble(rMVK.MVKvertkost)
        ' Fee base is the monthly rent plus service charges; contract costs are grossed up by 1.2
        ' before being added.
        kaVertragsgebühr = BerechneFinanzamtsgebuehr(kaTopbrutto + kaTopbruttoBK, Convert.ToDouble(rMVK.MVKvertkost) * 1.2, rMVK.MVKbeginn, rMVK.MVKende)
        ' The electricity advance, grossed up by 1.2, is added to the service-charge gross after
        ' the fee is computed, so the fee does not include it.
        kaStromakonto = Convert.ToDouble(rMVK.MVKstrom) * 1.2
        kaTopbruttoBK += kaStromakonto
        ' Formatted address objects for both tenants; the second one is built even when no second
        ' tenant exists and its street fields are read below.
        Dim rada As Adresse_aufbereitet = New Adresse_aufbereitet(rMVK.MVKadnr, "P", False, True)
        With rada
            Dim rada2 As Adresse_aufbereitet = New Adresse_aufbereitet(rMVK.MVKadnr2, "P", False, True)
            raName1 = .aaName
            raName1oA = .aaNameoA
            raBanrede1 = .aaAnredeP
            raUid1 = .aaUID
            If rMVK.MVKadnr2 > 0 Then
                raName2oA = rada2.aaNameoA
                raName2 = rada2.aaName
                raBanrede2 = rada2.aaAnredeP
                raUid2 = rada2.aaUID
            End If
            ' A bank account stored on the contract (IBAN not empty) takes priority over the
            ' project's tenant account.
            If Len(rMVK.MVKbankIBAN) > 0 Then
                raBank = Trim(rMVK.MVKbank) & " (BIC: " & rMVK.MVKbankbic & ")"
                raBankBIC = rMVK.MVKbankbic
                raKonto = "IBAN: " & rMVK.MVKbankIBAN
                raKontoIBAN = rMVK.MVKbankIBAN
                raKontoWortlaut = rMVK.MVKbankkonto
                raKonto3z = rMVK.MVKbankkonto & vbCrLf & rMVK.MVKbank & vbCrLf & "BIC " & rMVK.MVKbankbic & ", IBAN " & rMVK.MVKbankIBAN
            Else
                raBank = Trim(rPJ.PJbankMV) & " (BIC: " & rPJ.PJbankbicMV & ")"
                raBankBIC = rPJ.PJbankbicMV
                raKonto = "IBAN: " & rPJ.PJbankibanMV
                raKontoIBAN = rPJ.PJbankibanMV
                raKontoWortlaut = rPJ.PJbankWortlautMV
                raKonto3z = rPJ.PJbankWortlautMV & vbCrLf & rPJ.PJbankMV & vbCrLf & "BIC " & rPJ.PJbankbicMV & ", IBAN " & rPJ.PJbankibanMV
            End If
            ' With every bank field empty the three-line text is CRLF + CRLF + "BIC " + ", IBAN ",
            ' 15 characters, so anything under 20 characters is treated as empty.
            If Len(raKonto3z) < 20 Then raKonto3z = ""
            ' An empty account wording leaves a leading CRLF, which is removed before the one-line
            ' form replaces each CRLF with ", ".
            If raKonto3z.StartsWith(vbCrLf) Then raKonto3z = raKonto3z.Substring(2)
            raKonto1z = raKonto3z.Replace(vbCrLf, ", ")
            raKontoKomplett = raBank & ", " & raKonto
            If Len(raKontoWortlaut) > 0 Then raKontoKomplett += ", lautend auf: " & raKontoWortlaut
            If Trim(raName2).Length > 0 Then baBankNamenMieter = raName1 & " und " & raName2 Else baBankNamenMieter = raName1
            If Trim(raName2oA).Length > 0 Then baBankNamenMieteroA = raName1oA & " und " & raName2oA Else baBankNamenMieteroA = raName1oA
            If rMVK.MVKadnr2 > 0 Then
                ' Equal surnames are named once: "first1 und first2 surname"; otherwise both full
                ' names are joined with " und ".
                If kaFname1 = kaFname2 Then
                    kaMieterkurz = kaVname1 & " und " & kaVname2 & " " & kaFname1
                Else
                    kaMieterkurz = kaVname1 & " " & kaFname1 & " und " & kaVname2 & " " & kaFname2
                End If
            Else
                kaMieterkurz = kaVname1 & " " & kaFname1
            End If
            If Len(kaAnschrift1) > 0 Then kaAnschrift1einz = kaAnschrift1.Replace(vbLf, ", ")
            If Len(kaAnschrift2) > 0 Then kaAnschrift2einz = kaAnschrift2.Replace(vbLf, ", ")
            ' With option PARSY6.x1 = "J" both letter salutations go on one line and the second's
            ' first letter is lowercased, unless the second ends with "!". Otherwise they are
            ' placed on two lines.
            If Trim(raBanrede2).Length > 0 Then
                If Programmoptionen.PARSY6.x1 = "J" Then
                    If Not raBanrede2.EndsWith("!") Then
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
            kaAnschrift1neu = .aaStrasseOrt
            kaAnschrift2neu = rada2.aaStrasseOrt
            Dim bAnredeText As String
            ' Salutation line above the tenant address. Equal, non-empty words for both tenants
            ' become "An"; different words add " und " plus the second, which gives " und X" when
            ' the first is empty. Option PARVK6.x2 = "F" replaces everything with "Familie".
            If Trim(kaAnrede1w) <> "" Then bAnredeText = Trim(kaAnrede1w) Else bAnredeText = ""
            If rMVK.MVKadnr2 <> Nothing Then

                If kaAnrede1w = kaAnrede2w And Trim(kaAnrede1w) <> "" Then
                    bAnredeText = "An"
                End If
                If kaAnrede1w <> kaAnrede2w And Trim(kaAnrede2w) <> "" Then
                    bAnredeText = bAnredeText & " und " & kaAnrede2w
                End If
                If Programmoptionen.PARVK6.x2 = "F" Then
                    bAnredeText = "Familie"
                End If
            End If

            ' A line feed is added only when a salutation line exists, so the name line is not
            ' pushed down without one.
            If Len(bAnredeText) > 0 Then bAnredeText += Chr(10)

            ' When the first address has ADzuskennz "2", there is a second tenant and that tenant
            ' has a city, the second tenant's address becomes the main address and the ...2
            ' address fields stay unset.
            If rada._AD.ADzuskennz <> "2" Or rMVK.MVKadnr2 = 0 Then
                raAdresse = .aaStrasseOrt
                kaStrasse = .aaStrasse
                kaLand = .aaLand
                kaPLZ = .aaPlz
                kaOrt = .aaOrt
                kaOrtSolo = .aaOrtsolo
                kaStrasse2 = rada2.aaStrasse
                kaLand2 = rada2.aaLand
                kaPLZ2 = rada2.aaPlz
                kaOrt2 = rada2.aaOrt
                kaOrt2Solo = rada2.aaOrtsolo
            Else
                If rada2.aaOrt <> "" Then
                    raAdresse = rada2.aaStrasseOrt
                    kaStrasse = rada2.aaStrasse
                    kaLand = rada2.aaLand
                    kaPLZ = rada2.aaPlz
                    kaOrt = rada2.aaOrt
                    kaOrtSolo = rada2.aaOrtsolo
                Else
                    raAdresse = .aaStrasseOrt
                    kaStrasse = .aaStrasse
                    kaLand = .aaLand
                    kaPLZ = .aaPlz
                    kaOrt = .aaOrt
                    kaOrtSolo = .aaOrtsolo
                    kaStrasse2 = rada2.aaStrasse
                    kaLand2 = rada2.aaLand
                    kaPLZ2 = rada2.aaPlz
                    kaOrt2 = rada2.aaOrt
                    kaOrt2Solo = rada2.aaOrtsolo
                End If
            End If
            If rMVK.MVKadnr2 <> Nothing Then

                ' A combined first and last name text over 50 characters puts a line break after "
                ' und ".
                If Len(kaVname1 & " " & kaFname1 & " und " & kaVname2 & " " & kaFname2) > 50 Then
                    kaMieterAnschrift = bAnredeText & raName1oA & " und " & vbLf & raName2oA & vbLf & raAdresse
                    kaMieterKomplett = raName1oA & " und " & vbLf & raName2oA & vbLf & raAdresse
                Else
                    kaMieterAnschrift = bAnredeText & raName1oA & " und " & raName2oA & vbLf & raAdresse
                    kaMieterKomplett = raName1oA & " und " & raName2oA & vbLf & raAdresse
                End If
            Else
                ' For a company, the title and kaFname1 go on the first line and kaVname1 on the
                ' next, instead of the formatted name.
                If .aaKzFirma = True Then
                    kaMieterAnschrift = bAnredeText & (Trim(kaTitel1 & " " & kaFname1 & vbCrLf & kaVname1)) & vbLf & raAdresse
                    kaMieterKomplett = Trim(kaTitel1 & " " & kaFname1 & vbCrLf & kaVname1) & vbLf & raAdresse
                Else
                    kaMieterAnschrift = bAnredeText & raName1oA & vbLf & raAdresse
                    kaMieterKomplett = raName1oA & vbLf & raAdresse
                End If
            End If
            ' CRLF is replaced before lone LF; the other order would turn each CRLF into ", "
            ' followed by a CR.
            kaMieterKomplett = kaMieterKomplett.Replace(vbCrLf, ", ")
            kaMieterKomplett = kaMieterKomplett.Replace(vbLf, ", ")
            ' The country name in capitals is appended only for addresses outside gUSRland.
            If .aaLand <> gUSRland Then
                kaMieterAnschrift = kaMieterAnschrift & vbLf & Trim(A_BO.LadeCodebezeichnung_2("LAND", .aaLand, "A").ToUpper())
            End If
            ' A nonzero third address number counts as True here, so the landlord fields are set
            ' only when it is set.
            If rMVK.MVKadnr3 Then
                ' This local rAD hides the class field of the same name inside this block.
                Dim rAD As CALTEZO.Adresse_aufbereitet = New CALTEZO.Adresse_aufbereitet(rMVK.MVKadnr3, "*", False, True)
                kaVermieterName = rAD.aaNameoA
                kaVermieterAnschrift = rAD.aaAnschrift
                kaVermieterStrasseOrt = rAD.aaStrasseOrt
                kaVermieterBriefanrede = rAD.aaAnrede
                kaVermieterTelEmail = rAD.aaMobil1
                ' lCnt counts the phone entries. The two mobile numbers are tried first, then the
                ' private and company phone, and no more than two phone entries are kept. Example:
                ' mobile 1, private and company phone present give mobile 1 and private phone.
                Dim lCnt As Long = 1
                If kaVermieterTelEmail = "" Then
                    kaVermieterTelEmail = rAD.aaMobil2
                    lCnt = 1
                Else
                    If rAD.aaMobil2 <> "" Then
                        kaVermieterTelEmail = kaVermieterTelEmail & vbCrLf & rAD.aaMobil2
                        lCnt = 2
                    End If
                End If
                If kaVermieterTelEmail = "" Then
                    kaVermieterTelEmail = rAD.aaTelp
                    lCnt = 1
                Else
                    If rAD.aaTelp <> "" And lCnt < 2 Then
                        kaVermieterTelEmail = kaVermieterTelEmail & vbCrLf & rAD.aaTelp
                        lCnt += 1
                    End If
                End If
                If kaVermieterTelEmail = "" Then
                    kaVermieterTelEmail = rAD.aaTelf
                    lCnt = 1
                Else
                    If rAD.aaTelf <> "" And lCnt < 2 Then
                        kaVermieterTelEmail = kaVermieterTelEmail & vbCrLf & rAD.aaTelf
                        lCnt += 1
                    End If
                End If
                ' The e-mail address is always appended when present, so the text has no more than
                ' three lines.
                If kaVermieterTelEmail = "" Then
                    kaVermieterTelEmail = rAD.aaEmail
                Else
                    If rAD.aaEmail <> "" Then kaVermieterTelEmail = kaVermieterTelEmail & vbCrLf & rAD.aaEmail
                End If

                vBank = rAD.aaBank
                vKonto = rAD.aaKonto
                vKontoWortlaut = rAD.aaNameoA
                vBankBIC = rAD.aaKontoBIC
                vKontoIBAN = rAD.aaKontoIBAN
                vKontoKomplett = vBank & ", " & vKonto
                If Len(vKontoWortlaut) > 0 Then vKontoKomplett += ", lautend auf: " & vKontoWortlaut
                vKonto3z = rAD.aaKonto3z
                ' Same empty-text rule and CRLF cleanup as for the tenant account above.
                If Len(vKonto3z) < 20 Then vKonto3z = ""
                If vKonto3z.StartsWith(vbCrLf) Then vKonto3z = vKonto3z.Substring(2)
                vKonto1z = vKonto3z.Replace(vbCrLf, ", ")
                ' A nonzero fourth address adds a second landlord name after " und ".
                If rMVK.MVKadnr4 Then
                    Dim rADv As CALTEZO.Adresse_aufbereitet = New CALTEZO.Adresse_aufbereitet(rMVK.MVKadnr4, "*", False, True)
                    kaVermieterName = kaVermieterName & " und " & rADv.aaNameoA
                End If
            End If

            ' One-line tenant description combining salutation, name, one-line address and the
            ' phone text from the formatted address.
            kaMieter1de = kaAnrede1 & " " & kaMieter1 & ", wohnhaft in " & .aaStrasseOrt1z & ", " & .aaTelefonMobil
            If rMVK.MVKadnr2 <> Nothing Then kaMieter2de = kaAnrede2 & " " & kaMieter2 & ", wohnhaft in " & rada2.aaStrasseOrt1z & ", " & rada2.aaTelefonMobil '14.10.21 extra weil vorher immer kaMieter1de
        End With
    End Sub
    ''' <summary>
    ''' Fee: 1 % of the gross monthly rent times the months plus the contract costs, rounded to 2
    ''' decimals. An end date before 1910 uses 36 months. Otherwise months are counted inclusively
    ''' from calendar months, up to 18 annual rents. Example: rent 800 for 24 months and costs 120
    ''' give 19320, so 193.20.
    ''' </summary>
    Private Function BerechneFinanzamtsgebuehr(bruttomiete As Decimal, vertragskosten As Double, beginn As Date, ende As Date) As Double
        Dim berechnungsgrundlage As Double
        Dim finanzamtsgebuehr As Double

        If ende < #1/1/1910# Then
            berechnungsgrundlage = bruttomiete * 36
        Else
            'Monate berechnen
            Dim monate As Integer = (ende.Year - beginn.Year) * 12 + (ende.Month - beginn.Month) + 1
            berechnungsgrundlage = bruttomiete * monate

            'maximal 18 Jahresmieten
            Dim jahresmieten As Double = bruttomiete * 12
            ' The cap equals 216 monthly rents, so longer terms all pay the same fee.
            Dim berechungsgrundlagemax As Double = jahresmieten * 18
            If berechnungsgrundlage > berechungsgrundlagemax Then
                berechnungsgrundlage = berechungsgrundlagemax
            End If
        End If
        berechnungsgrundlage += vertragskosten

        finanzamtsgebuehr = berechnungsgrundlage * 0.01

        Return Math.Round(finanzamtsgebuehr, 2)

    End Function

End Class
