' Computes project-wide totals for one project number inside the constructor: areas and counts per
' unit kind, sold and not-handed-over units, revenue sums, investor and sold shares, and cost
' totals from the trade records. New reads the project, walks the project's units from TOPSListe,
' then its contracts from KVERTRAGListe, then runs summing queries over KVERTRAG, GEWERKE and TOPS
' joined to BAULOS on the shared connection gCnn. The class has no other method, so the public
' fields hold the results once New returns. NettoProjekt, fixed before the unit loop, decides
' whether net or gross amounts feed every later sum.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports GCON.ModEinleitung
Imports Infragistics.Win.UltraWinGrid
Imports GCON

''' <summary>
''' Every field starts at zero, False, an empty list or the default Date, and only New fills them.
''' If the project cannot be read, New returns right after setting xxProjektnr, so all totals keep
''' these initial values.
''' </summary>
Public Class Einheiten_Summen
    Public xxProjektnr As Long                 '-Projektnummer

    ''' <summary>
    ''' Counted only for units whose kind code has attribute "A" equal to "1". It is replaced by the
    ''' project's PJeinheiten plus PJgewerbe when the project has no units or xxFLwg ends at zero.
    ''' </summary>
    Public xxTops As Long = 0                 'Anzahl der Wohneinheiten
    Public xxNWges As Double = 0              '-Summe NW
    ''' <summary>
    ''' Sum of TOPnutzwert over building lots whose BLgrundkosten and summed nutzwert are both above
    ''' zero; filled by the BAULOS query near the end of New.
    ''' </summary>
    Public xxNWgesBL As Double = 0
    Public xxNWgesOBH As Double = 0           'Summe NW ohne BH 
    Public xxGBges As Double = 0              '-Summe Grundbuchanteile
    Public xxWohn As Double = 0               'Summe Wohn- und Geschäftsfläche
    Public xxBüro As Double = 0               '    "    Büroflächen
    Public xxGesch As Double = 0              '    "    Gewerbeflächen
    Public xxAuto As Double = 0               '    "    PKW-stellplatzflächen
    Public xxAllg As Double = 0               '    "    Gemeinschaftsflächen/Gänge
    Public xxSonst As Double = 0              '    "    Sonstige Flächen
    Public xxFLges As Double = 0              '-Summe alle Nutzflächen
    ''' <summary>
    ''' Grows only in the "W" and "G" branches of the kind-description switch, not in the raw-code
    ''' fallback. When it stays zero it is replaced by PJeinheitenM2 plus PJgewerbeM2 from the
    ''' project.
    ''' </summary>
    Public xxFLwg As Double = 0               '-Summe Nutzflächen der Wohnungen + Gewerbe
    ''' <summary>
    ''' Nutzflaeche of each unit that has any non-zero value among gross price, net price, nutzwert
    ''' and grundbuchsanteil. In share mode "2" it is the divisor of each unit's area.
    ''' </summary>
    Public xxFLgesRohertrag As Double = 0      '  Summe Flächen mit KV

    Public vxWohn As Double = 0               'Summe Wohn- und Geschäftsfläche vermietbar
    Public vxBüro As Double = 0
    Public vxGesch As Double = 0
    Public vxAuto As Double = 0
    Public vxAllg As Double = 0
    Public vxSonst As Double = 0
    ''' <summary>
    ''' This total and xxFLges skip units of kind "GST" and include every other unit, whatever
    ''' branch of the kind switch it took.
    ''' </summary>
    Public vxFLges As Double = 0              'Summe alle vermietbaren Flächen ohne TeRa
    Public vxTera As Double = 0               'Summe Terrassenflächen

    Public xxErlös As Double = 0              '-Summe Erlöse soll
    Public xxErlösUnverkauft As Double = 0    '  Summe Erlöse unverkauft (Übergabedatum ist nicht gesetzt)
    ''' <summary>
    ''' Differs from xxErlösUnverkauft by its test: status not "4" instead of an unset handover
    ''' date, so a unit can be in one sum and not the other.
    ''' </summary>
    Public xxErlösUnverkauft2 As Double = 0   '  Summe Erlöse unverkauft (Einheitenstatus <> '4')
    Public xxErlösSoll As Double = 0          '-Brutto-Summe Erlöse laut AUFSTELLUNG
    Public xxErlösPlan As Double = 0          '-Brutto-Summe Erlöse Plan
    Public xxErlösPlanUnverkauft As Double = 0 '-Brutto-Summe Erlöse Plan unverkauft
    ''' <summary>
    ''' Derived after all revenue and cost sums are known, from xxErlösSoll and xxPRust; forced to 0
    ''' for net projects and capped at 100.
    ''' </summary>
    Public xxUstProz As Double = 0            'Zu bezahlender MWSt.-Satz (für Nettoprojekte errechnet)
    Public xxErlösWE As Double = 0            '-Summe WE-Erlöse ist
    ''' <summary>
    ''' Built from the marked-up amounts of type "1" contracts, gross or net by contract tax type,
    ''' and then raised by the whole of xxErlös.
    ''' </summary>
    Public xxErlösLiq As Double = 0           '-Summe liquiden u. bereits erhaltenen Erlöse bzw. liquide Erlöse (tatsächliche Einhebungen)

    Public xxVorkalkulation As Double = 0      'Summe der vereinbarten Preise aus den Angebots-Backoffice-Gewerken
    Public xxKostenschaetzung As Double = 0      'Summe der KS-Backoffice-Gewerke
    Public xxPrognose As Double = 0           '-Summe aller Kosten-Prognosebeträge
    Public xxPRust As Double = 0              'Summe Ust. der Kosten-Prognosebeträge
    Public xxGrundkosten As Double = 0           'Summe der Grundkosten (BLGrundkosten, Grundbuchkosten, Widmung)
    Public xxGrundkostenUst As Double = 0
    Public xxGrundkostenBL As Double = 0           'Summe der Baulosgrundkosten
    Public xxGrundkostenKS As Double = 0         'individuelle Grundkostenprognose (inkl. Ust.)
    Public xxPrognoseBK As Double = 0         'Summe aller Prognosebeträge Baukosten-Gewerke
    Public xxPRustBK As Double = 0            'Ust zu xxPrognoseBK
    Public xxPrognoseEK As Double = 0         'Summe alle Prognosebeträge Einrichtungs-Gewerke
    Public xxPRustEK As Double = 0            'Ust zu xxPrognoseEK
    Public xxPrognoseOGK As Double = 0        'Summe aller Prognosebeträge OhneGrundkostenGewerke
    Public xxPRustOGK As Double = 0           'Ust zu xxPrognoseOGK
    Public xxErrichtungskosten As Double = 0      'Summe der Errichtungskosten (PJGrundkosten, BLGrundkosten, Widmung,...)
    Public xxErrichtungskostenUst As Double = 0  'Mehrwertsteueranteil der Errichtungskosten
    Public xxErrichtungskostenKS As Double = 0  'Summe der KS-Kosten ohne Grundkosten

    ''' <summary>
    ''' These counters and areas grow only for units that pass the price test: a gross price, a net
    ''' price in a net project, or any unit of a GU project. Units without a price still add to the
    ''' area sums.
    ''' </summary>
    Public xxAnzahlWE As Long = 0
    Public xxAnzahlWEverkauft As Long = 0
    Public xxAnzahlWEnueberg As Long = 0
    Public xxAnzahlWEnbil As Long = 0
    Public xxFlächeWEnueberg As Double = 0
    Public xxFlächeWEverkauft As Double = 0    '-Fläche der verkauften WE
    Public xxFlächeWEnbil As Double = 0
    Public xxAnzahlGS As Long = 0
    Public xxAnzahlGSverkauft As Long = 0
    Public xxAnzahlGSnueberg As Long = 0
    Public xxAnzahlGSnbil As Long = 0
    Public xxFlächeGSnueberg As Double = 0
    Public xxFlächeGSverkauft As Double = 0
    Public xxFlächeGSnbil As Double = 0
    Public xxAnzahlAP As Long = 0
    Public xxAnzahlAPverkauft As Long = 0
    Public xxAnzahlAPnueberg As Long = 0
    Public xxAnzahlAPnbil As Long = 0
    ''' <summary>
    ''' Parking units that pass the price test are split by raw kind code: "EP" goes here, "CP" to
    ''' yyAnzahlCP, any other parking code to yyAnzahlAP.
    ''' </summary>
    Public yyAnzahlTG As Long = 0
    Public yyAnzahlAP As Long = 0
    Public yyAnzahlCP As Long = 0

    Public ErlBruttoPlan As Double = 0        'Bruttobetrag aller Verträge
    Public ErlBruttoIst As Double = 0 '-
    Public ErlBruttoPrognose As Double = 0    'geschätzter Bruttoerlös
    Public ErlNettoPlan As Double = 0
    Public ErlNettoIst As Double = 0          'Nettobetrag der ausgezahlten Kaufpreise lt. Quittung
    Public ErlNettoPrognose As Double = 0

    ''' <summary>
    ''' After the share loops this value may be replaced by PJnabzvst when that is non-zero, and by
    ''' 100 for GU projects.
    ''' </summary>
    Public xxAnteilAnleger As Double = 0      'Anteil der Anleger in %
    ''' <summary>
    ''' Copy of the computed and rounded investor share taken before the PJnabzvst and GU overrides,
    ''' so both figures are available to callers.
    ''' </summary>
    Public yyAnteilAnleger As Double = 0
    Public xxAnteilVerkauft As Double = 0     'Anteil der verkauften Objekte in % 

    ''' <summary>
    ''' Latest handover date over all units; stays at the default Date when no unit has a later one.
    ''' </summary>
    Public xxLetzteÜbergabe As Date           'Datum der letzten Übergabe

    Public GUauftragssumme As Double = 0      '-bei BTP-Verträgen = Summe KAUFPREIs
    ''' <summary>
    ''' Adds KVKnetto of type "2" contracts whose handover year is 1901 or earlier (unset dates
    ''' included) or the current year or later.
    ''' </summary>
    Public GUauftragNbil As Double = 0        'Sume KAUFPREIS von ungebildeten GU-Verträgen

    Public NettoProjekt As Boolean
    Public GUprojekt As Boolean

    ''' <summary>
    ''' Keyed by building lot. Each value is BLgrundkosten divided by the lot's summed nutzwert, or
    ''' 0 when that sum is not positive. Lots without positive BLgrundkosten get no entry.
    ''' </summary>
    Public NwBaulos As New SortedList
    Public KostenRohertrag As Boolean
    Public xxProjektFertiggestellt As Boolean
    Public xxZinsenKSbrutto As Double = 0
    Public xxZinsenZAbrutto As Double = 0

    ''' <summary>
    ''' nLAND "IT" or nBruttoNetto "Netto" forces net amounts. nLAND "D" selects trade group '1'
    ''' instead of '0' as the land-cost group, and "A" selects the plain GEWGRUPPE code list. nDB
    ''' picks the query variants, nPARSY7x3 "V" lifts the signature requirement for sold units, and
    ''' nMitPrognose False skips the per-trade prognosis.
    ''' </summary>
    Public Sub New(ByVal nPROJEKTNR As Long, Optional ByVal nLAND As String = "", Optional ByVal nPROJEKART As String = "0", Optional ByVal nDB As String = "1", Optional ByVal nPARSY7x3 As String = "", Optional ByVal nBruttoNetto As String = "Brutto", Optional ByVal nMitPrognose As Boolean = True)
        Dim SQLstring As String
        Dim KOMMAND As OleDbCommand
        Dim READER As OleDbDataReader

        xxProjektnr = nPROJEKTNR

        Dim PROJBEZ As New PROJEKT
        ' Without a project record there is no PJbasvst, PJustproz or fallback value to work with,
        ' so New stops here.
        PROJBEZ = PROJBEZ.Read_PROJEKT(nPROJEKTNR)
        If PROJBEZ Is Nothing Then Exit Sub

        ' Attribute "A" of the project-type code controls three flags. "N" clears KostenRohertrag,
        ' so all cost totals are zeroed at the end of New. "GU" sets both NettoProjekt and
        ' GUprojekt.
        KostenRohertrag = True
        If LadeCodebezeichnung("PROJEKTART", nPROJEKART, "A") = "N" Then Me.KostenRohertrag = False
        If LadeCodebezeichnung("PROJEKTART", nPROJEKART, "A") = "GU" Or nLAND = "IT" Then NettoProjekt = True
        If LadeCodebezeichnung("PROJEKTART", nPROJEKART, "A") = "GU" Then GUprojekt = True
        If nBruttoNetto = "Netto" Then NettoProjekt = True

        Dim ustr As Double
        Dim ustp As Integer = Programmoptionen.PARVK3.z2
        ' Two-digit option values become an offset (ustr) and a number of decimals (ustp). The
        ' offset is sized for an amount divided by 100, so the gross-up below adds one hundredth of
        ' it, half a step at ustp decimals. For example 12 adds 0.005 and rounds to 2 decimals, and
        ' 20 subtracts 0.5 and rounds to 0 decimals. Every other value adds nothing and is used
        ' unchanged as the number of decimals.
        Select Case ustp
            Case 0, 1, 2, 4
                ustr = 0
            Case 12 '0,5 auf
                ustr = 0.5
                ustp = 2
            Case 11 '5,00 auf
                ustr = 5
                ustp = 1
            Case 10 '50,00 auf
                ustr = 50
                ustp = 0
            Case 22 '0,5 ab
                ustr = -0.5
                ustp = 2
            Case 21 '5,00 ab
                ustr = -5
                ustp = 1
            Case 20 '50,00 ab
                ustr = -50
                ustp = 0
            Case 3
            Case 5
            Case 6
            Case 7
            Case 8
            Case 9
        End Select

        ' "J" treats the project VAT rate as added on top of the net ("N" as contained in the
        ' gross). This applies to the gross-up of unsigned tax-free units and to the derived
        ' xxUstProz. A blank option counts as "J".
        Dim xxUst As String = Programmoptionen.PARVK4.x3
        If xxUst = "" Then xxUst = "J"

        Dim TopListe As New TOPSListe
        ' All units of the project are loaded once. The same list is walked again later for the
        ' share calculation.
        TopListe.Load_TOPS_Liste("", "WHERE TOPprojektnr = " & nPROJEKTNR, False)

        Dim I As Long
        Dim T As Long
        Dim TOPS As New TOPS

        T = TopListe.Count_TOPS
        For I = 1 To T
            TOPS = TopListe.Get_TOPS(I)

            ' The unit kind is first mapped through its code description. "W", "G", "P" and "S"
            ' are handled directly, and any other description falls to Case Else, which tests the
            ' raw kind code against fixed lists. The lists there do not overlap, so a unit lands
            ' in at most one of them.
            Select Case LadeCodebezeichnung("EINHEITENART", TOPS.TOPeinheitenart)
                Case "W"
                    xxWohn = xxWohn + TOPS.TOPnutzflaeche
                    vxWohn = vxWohn + TOPS.TOPwohnflaeche
                    xxFLwg = xxFLwg + TOPS.TOPnutzflaeche
                    ' Only priced units (or every unit of a GU project) enter the counts and
                    ' xxErlösWE. xxErlösWE takes the stored actual price before missing actual
                    ' prices are filled in further down, so filled values are not part of it.
                    If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                        If Not NettoProjekt Then xxErlösWE = xxErlösWE + TOPS.TOPvkISTbrutto
                        If NettoProjekt Then xxErlösWE = xxErlösWE + TOPS.TOPvkISTnetto
                        xxAnzahlWE = xxAnzahlWE + 1
                        ' Sold needs status "4". The signature date matters only when option
                        ' PARSY7.x3 is "U" and the caller did not pass "V". For example, with
                        ' option "U" and no signature, a status-4 unit is not counted as sold.
                        If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then
                            xxAnzahlWEverkauft = xxAnzahlWEverkauft + 1
                            xxFlächeWEverkauft = xxFlächeWEverkauft + TOPS.TOPnutzflaeche
                        End If
                        ' An unset handover date (before 1901) or one after today counts as not
                        ' handed over. The area added here is TOPwohnflaeche, while the sold area
                        ' above uses TOPnutzflaeche.
                        If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then
                            xxAnzahlWEnueberg = xxAnzahlWEnueberg + 1
                            xxFlächeWEnueberg = xxFlächeWEnueberg + TOPS.TOPwohnflaeche
                        End If

                        ' This test uses the year instead of the day. A handover earlier this year
                        ' is no longer "not handed over" above, but it still counts here. The
                        ' default Date also passes the "before 1901" test.
                        If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then
                            xxAnzahlWEnbil = xxAnzahlWEnbil + 1
                            xxFlächeWEnbil = xxFlächeWEnbil + TOPS.TOPwohnflaeche
                        End If
                    End If

                ' Business units use the same price test, counting and date rules as the "W"
                ' branch, with their own counters.
                Case "G"
                    xxGesch = xxGesch + TOPS.TOPnutzflaeche
                    vxGesch = vxGesch + TOPS.TOPwohnflaeche
                    xxFLwg = xxFLwg + TOPS.TOPnutzflaeche
                    If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                        If Not NettoProjekt Then xxErlösWE = xxErlösWE + TOPS.TOPvkISTbrutto
                        If NettoProjekt Then xxErlösWE = xxErlösWE + TOPS.TOPvkISTnetto
                        xxAnzahlGS = xxAnzahlGS + 1
                        If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then
                            xxAnzahlGSverkauft = xxAnzahlGSverkauft + 1
                            xxFlächeGSverkauft = xxFlächeGSverkauft + TOPS.TOPnutzflaeche
                        End If

                        If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then
                            xxAnzahlGSnueberg = xxAnzahlGSnueberg + 1
                            xxFlächeGSnueberg = xxFlächeGSnueberg + TOPS.TOPwohnflaeche
                        End If

                        If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then
                            xxAnzahlGSnbil = xxAnzahlGSnbil + 1
                            xxFlächeGSnbil = xxFlächeGSnbil + TOPS.TOPwohnflaeche
                        End If

                    End If

                ' Parking units add area and counts but nothing to xxFLwg or xxErlösWE, and no
                ' sold or open areas.
                Case "P"
                    xxAuto = xxAuto + TOPS.TOPnutzflaeche
                    vxAuto = vxAuto + TOPS.TOPwohnflaeche
                    If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                        xxAnzahlAP = xxAnzahlAP + 1
                        If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then xxAnzahlAPverkauft = xxAnzahlAPverkauft + 1
                        If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then xxAnzahlAPnueberg = xxAnzahlAPnueberg + 1
                        If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then xxAnzahlAPnbil = xxAnzahlAPnbil + 1
                        Select Case TOPS.TOPeinheitenart
                            Case "EP"
                                yyAnzahlTG = yyAnzahlTG + 1
                            Case "CP"
                                yyAnzahlCP = yyAnzahlCP + 1
                            Case Else
                                yyAnzahlAP = yyAnzahlAP + 1
                        End Select

                    End If

                ' Units described as "S" add only to the other-area sums; they are never counted
                ' or priced here.
                Case "S"
                    xxSonst = xxSonst + TOPS.TOPnutzflaeche
                    vxSonst = vxSonst + TOPS.TOPwohnflaeche

                Case Else
                    ' Housing codes reached through the fallback add area and counts, but not
                    ' xxFLwg, xxErlösWE or the sold and open area figures that the "W" branch
                    ' keeps.
                    If TOPS.TOPeinheitenart = "W" Or TOPS.TOPeinheitenart = "FW" Or
                        TOPS.TOPeinheitenart = "E" Or TOPS.TOPeinheitenart = "D" Or
                        TOPS.TOPeinheitenart = "DH" Or TOPS.TOPeinheitenart = "RH" Or
                        TOPS.TOPeinheitenart = "MH" Then
                        xxWohn = xxWohn + TOPS.TOPnutzflaeche
                        vxWohn = vxWohn + TOPS.TOPwohnflaeche
                        If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                            xxAnzahlWE = xxAnzahlWE + 1
                            If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then xxAnzahlWEverkauft = xxAnzahlWEverkauft + 1
                            If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then xxAnzahlWEnueberg = xxAnzahlWEnueberg + 1
                            If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then xxAnzahlWEnbil = xxAnzahlWEnbil + 1
                        End If
                    End If

                    ' Same parking handling as the "P" branch, reached by raw code when the
                    ' description did not say "P".
                    If TOPS.TOPeinheitenart = "AP" Or
                        TOPS.TOPeinheitenart = "EP" Or
                        TOPS.TOPeinheitenart = "UP" Or
                        TOPS.TOPeinheitenart = "CP" Or
                        TOPS.TOPeinheitenart = "DP" Or
                        TOPS.TOPeinheitenart = "GBX" Then
                        xxAuto = xxAuto + TOPS.TOPnutzflaeche
                        vxAuto = vxAuto + TOPS.TOPwohnflaeche
                        If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                            xxAnzahlAP = xxAnzahlAP + 1
                            If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then xxAnzahlAPverkauft = xxAnzahlAPverkauft + 1
                            If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then xxAnzahlAPnueberg = xxAnzahlAPnueberg + 1
                            If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then xxAnzahlAPnbil = xxAnzahlAPnbil + 1

                            Select Case TOPS.TOPeinheitenart
                                Case "EP"
                                    yyAnzahlTG = yyAnzahlTG + 1
                                Case "CP"
                                    yyAnzahlCP = yyAnzahlCP + 1
                                Case Else
                                    yyAnzahlAP = yyAnzahlAP + 1
                            End Select
                        End If
                    End If

                    ' Raw codes "G" and "S" reach here only when their code description was not
                    ' "G" or "S". They then count as business units, without xxFLwg.
                    If TOPS.TOPeinheitenart = "G" Or TOPS.TOPeinheitenart = "S" Then
                        xxGesch = xxGesch + TOPS.TOPnutzflaeche
                        vxGesch = vxGesch + TOPS.TOPwohnflaeche
                        If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                            xxAnzahlGS = xxAnzahlGS + 1
                            If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then xxAnzahlGSverkauft = xxAnzahlGSverkauft + 1
                            If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then xxAnzahlGSnueberg = xxAnzahlGSnueberg + 1
                            If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then xxAnzahlGSnbil = xxAnzahlGSnbil + 1

                        End If
                    End If

                    ' Office units add to the office areas but share the business-unit counters
                    ' with "G".
                    If TOPS.TOPeinheitenart = "B" Then
                        xxBüro = xxBüro + TOPS.TOPnutzflaeche
                        vxBüro = vxBüro + TOPS.TOPwohnflaeche
                        If TOPS.TOPvkpreisbrutto > 0 Or (TOPS.TOPvkpreisnetto > 0 And NettoProjekt) Or GUprojekt Then
                            xxAnzahlGS = xxAnzahlGS + 1
                            If TOPS.TOPehstatus = "4" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then xxAnzahlGSverkauft = xxAnzahlGSverkauft + 1
                            If TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe > Now.Date Then xxAnzahlGSnueberg = xxAnzahlGSnueberg + 1
                            If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Or TOPS._KVKuebergabe.Year >= Now.Year Then xxAnzahlGSnbil = xxAnzahlGSnbil + 1
                        End If
                    End If

                    ' Common areas add TOPwohnflaeche to xxAllg and nothing to any lettable sum.
                    If TOPS.TOPeinheitenart = "AF" Then
                        xxAllg = xxAllg + TOPS.TOPwohnflaeche
                    End If

                    If TOPS.TOPeinheitenart = "SR" Or TOPS.TOPeinheitenart = "K" Then
                        xxSonst = xxSonst + TOPS.TOPnutzflaeche
                        vxSonst = vxSonst + TOPS.TOPwohnflaeche
                    End If

            End Select

            ' Whether a unit counts as a top is decided by attribute "A" of its kind code,
            ' independent of the area switch above.
            If LadeCodebezeichnung("EINHEITENART", TOPS.TOPeinheitenart, "A") = "1" Then
                xxTops = xxTops + 1
            End If


            If TOPS.TOPeinheitenart <> "GST" Then
                xxFLges = xxFLges + TOPS.TOPnutzflaeche
                vxFLges = vxFLges + TOPS.TOPwohnflaeche
            End If

            ' A unit with no price, no nutzwert and no grundbuchsanteil is left out of the area
            ' base used by share mode "2".
            If Not (TOPS.TOPvkpreisbrutto = 0 And TOPS.TOPvkpreisnetto = 0 And TOPS.TOPnutzwert = 0 And TOPS.TOPgrundbuchsanteil = 0) Then
                xxFLgesRohertrag += TOPS.TOPnutzflaeche
            End If

            xxNWges += TOPS.TOPnutzwert
            xxGBges += TOPS.TOPgrundbuchsanteil

            ' Kind "BH" is left out of this nutzwert total only; xxNWges above includes it.
            If TOPS.TOPeinheitenart <> "BH" Then
                xxNWgesOBH += TOPS.TOPnutzwert
            End If

            ' Units not yet sold get a missing actual price from the list price plus
            ' TOPvkMODnetto. The net modification is added to both the gross and the net figure.
            ' These values feed the revenue sums below and ErlBruttoPrognose.
            If TOPS.TOPehstatus <> "4" Then
                If TOPS.TOPvkISTbrutto = 0 Then TOPS.TOPvkISTbrutto = TOPS.TOPvkpreisbrutto + TOPS.TOPvkMODnetto
                If TOPS.TOPvkISTnetto = 0 Then TOPS.TOPvkISTnetto = TOPS.TOPvkpreisnetto + TOPS.TOPvkMODnetto
            End If

            ' In net projects the gross fields are overwritten with the net ones. Every later use
            ' of a gross field, ErlBruttoPlan included, therefore carries net amounts.
            If NettoProjekt Then
                TOPS.TOPvkpreisbrutto = TOPS.TOPvkpreisnetto
                TOPS.TOPvkISTbrutto = TOPS.TOPvkISTnetto
            End If

            ' Gross path: xxErlösSoll takes the list price unless PJbasvst is "5", in which case
            ' it takes the actual price.
            If Not NettoProjekt Then
                If PROJBEZ.PJbasvst <> "5" Then
                    xxErlösSoll = xxErlösSoll + TOPS.TOPvkpreisbrutto
                Else
                    xxErlösSoll = xxErlösSoll + TOPS.TOPvkISTbrutto
                End If

                ' A tax-free contract type "2" that counts as signed adds its net amounts to plan
                ' and revenue. An unsigned type "2" unit instead gets its gross actual price
                ' rebuilt from the net before being summed as gross.
                If TOPS._KVKsteuertyp = "2" And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") Then 'steuerfrei
                    xxErlösPlan = xxErlösPlan + TOPS.TOPvkpreisnetto
                    xxErlös = xxErlös + TOPS.TOPvkISTnetto
                Else
                    If TOPS._KVKsteuertyp = "2" Then
                        ' A VAT rate of 0 makes gross equal to net, which also avoids the
                        ' percentage formulas.
                        If PROJBEZ.PJustproz <> 0 Then
                            ' Gross-up on the net, e.g. net 100000 at 20 %: 100000 * 120 / 100
                            ' = 120000, plus one hundredth of ustr, rounded to ustp decimals. If
                            ' xxUst is neither "J" nor "N", the stored gross stays.
                            If xxUst = "J" Then TOPS.TOPvkISTbrutto = syFunktionen.MathRound(TOPS.TOPvkISTnetto * (100 + PROJBEZ.PJustproz) / 100 + ustr / 100.0, ustp)
                            ' Net figure taken as the share left after VAT. For example, net 80000
                            ' at 20 % gives 80000 / 80 * 100 = 100000, plus one hundredth of ustr,
                            ' rounded to ustp decimals.
                            If xxUst = "N" Then TOPS.TOPvkISTbrutto = syFunktionen.MathRound(TOPS.TOPvkISTnetto / (100 - PROJBEZ.PJustproz) * 100 + ustr / 100.0, ustp)
                        Else
                            TOPS.TOPvkISTbrutto = TOPS.TOPvkISTnetto
                        End If
                    End If

                    xxErlösPlan = xxErlösPlan + TOPS.TOPvkpreisbrutto
                    xxErlös = xxErlös + TOPS.TOPvkISTbrutto
                End If


                ' "Unsold" here means no handover date has been set, whatever the unit status. The
                ' next line uses status instead.
                If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Then
                    xxErlösPlanUnverkauft = xxErlösPlanUnverkauft + TOPS.TOPvkpreisbrutto
                    xxErlösUnverkauft = xxErlösUnverkauft + TOPS.TOPvkISTbrutto
                End If
                If TOPS.TOPehstatus <> "4" Then xxErlösUnverkauft2 = xxErlösUnverkauft2 + TOPS.TOPvkISTbrutto

            Else
                ' Net path mirrors the gross path with the net fields. There is no separate
                ' tax-type handling because every amount is already net.
                If PROJBEZ.PJbasvst <> "5" Then
                    xxErlösSoll = xxErlösSoll + TOPS.TOPvkpreisnetto
                Else
                    xxErlösSoll = xxErlösSoll + TOPS.TOPvkISTnetto
                End If

                xxErlösPlan = xxErlösPlan + TOPS.TOPvkpreisnetto
                xxErlös = xxErlös + TOPS.TOPvkISTnetto


                If TOPS._KVKuebergabe = #12:00:00 AM# Or TOPS._KVKuebergabe < #1/1/1901# Then
                    xxErlösPlanUnverkauft = xxErlösPlanUnverkauft + TOPS.TOPvkpreisnetto
                    xxErlösUnverkauft = xxErlösUnverkauft + TOPS.TOPvkISTnetto
                End If
                If TOPS.TOPehstatus <> "4" Then xxErlösUnverkauft2 = xxErlösUnverkauft2 + TOPS.TOPvkISTnetto
            End If

            ' The comparison starts from the default Date, so any set handover date replaces it.
            If TOPS._KVKuebergabe > xxLetzteÜbergabe Then
                xxLetzteÜbergabe = TOPS._KVKuebergabe
            End If

            ' Plan totals include every unit, whatever its price test or status.
            ErlNettoPlan += TOPS.TOPvkpreisnetto
            ErlBruttoPlan += TOPS.TOPvkpreisbrutto

            ' Only units not yet sold add their own actual price to the prognosis. Sold units
            ' enter it through their contracts in the next loop.
            If TOPS.TOPehstatus <> "4" Then

                ErlBruttoPrognose += TOPS.TOPvkISTbrutto
                ErlNettoPrognose += TOPS.TOPvkISTnetto

            End If

        Next

        ' Completed means at least one counted unit and no counted unit still awaiting handover.
        ' Units that failed the price test never affect this.
        If (xxAnzahlWE > 0 Or xxAnzahlGS > 0 Or xxAnzahlAP > 0) And (xxAnzahlWEnueberg = 0 And xxAnzahlGSnueberg = 0 And xxAnzahlAPnueberg = 0) Then xxProjektFertiggestellt = True

        If TopListe.Count_TOPS = 0 Or xxFLwg = 0 Then
            xxFLwg = PROJBEZ.PJeinheitenM2 + PROJBEZ.PJgewerbeM2
            xxTops = PROJBEZ.PJeinheiten + PROJBEZ.PJgewerbe
        End If

        Dim KVListe As New KVERTRAGListe
        ' Contracts of the project: type "1" feeds prognosis, actual payments and liquid revenue.
        ' Any other type adds its KVKnetto to xxErlösSoll, which then also becomes the divisor for
        ' the share calculation below.
        KVListe.Load_KVERTRAG_Liste("", "WHERE KVERTRAG.KVKprojektnr = " & nPROJEKTNR)

        Dim J As Long
        Dim K As Long
        Dim KV As KVERTRAG
        K = KVListe.Count_KVERTRAG
        For J = 1 To K
            KV = KVListe.Get_KVERTRAG(J)
            If KV.KVKvertragsart = "1" Then
                ErlBruttoPrognose += (KV.KVKbrutto + KV.KVKbruttoMP)
                ErlNettoPrognose += (KV.KVKnetto + KV.KVKnettoMP)
                ErlBruttoIst += KV._ZahlungKunde
                ErlNettoIst += KV._ZahlungKundeNetto
                ' Tax type "1" takes the gross marked-up amount and any other type takes the net
                ' one.
                If KV.KVKsteuertyp = "1" Then
                    xxErlösLiq += KV.KVKbruttoMP
                Else
                    xxErlösLiq += KV.KVKnettoMP
                End If
            Else
                xxErlösSoll += KV.KVKnetto
            End If
            KV = Nothing
        Next
        ' This must follow the unit loop, where xxErlös was completed.
        xxErlösLiq += xxErlös

        ' When no unit carries a nutzwert, the grundbuch shares stand in, so share mode "3"
        ' divides by the same base as mode "4".
        If xxNWges = 0 Then xxNWges = xxGBges

        ' Gross projects: each signed unit with a positive actual gross adds its share of the
        ' PJbasvst base. For example, mode "1" with a list price of 250000 out of an xxErlösSoll
        ' of 1000000 adds 25.00 %. Only tax type "2" adds to the investor share, which is rounded
        ' per unit; the sold share is unrounded. Nothing is summed when xxErlösSoll is zero, even
        ' for modes 2 to 4.
        If Not NettoProjekt Then
            If xxErlösSoll <> 0 Then
                K = TopListe.Count_TOPS
                For J = 1 To K
                    TOPS = TopListe.Get_TOPS(J)
                    If (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") And TOPS.TOPvkISTbrutto > 0 Then
                        Select Case PROJBEZ.PJbasvst
                            Case "1"
                                If TOPS._KVKsteuertyp = "2" Then xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPvkpreisbrutto / xxErlösSoll) * 100, 2)
                                xxAnteilVerkauft = xxAnteilVerkauft + TOPS.TOPvkpreisbrutto / xxErlösSoll * 100
                            Case "5"
                                If TOPS._KVKsteuertyp = "2" Then xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPvkISTbrutto / xxErlösSoll) * 100, 2)
                                xxAnteilVerkauft = xxAnteilVerkauft + TOPS.TOPvkISTbrutto / xxErlösSoll * 100

                            Case "2"
                                If TOPS._KVKsteuertyp = "2" Then xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPnutzflaeche / xxFLgesRohertrag) * 100, 2)
                                xxAnteilVerkauft = xxAnteilVerkauft + TOPS.TOPnutzflaeche / xxFLgesRohertrag * 100

                            Case "3"
                                If TOPS._KVKsteuertyp = "2" Then xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPnutzwert / xxNWges) * 100, 2)
                                xxAnteilVerkauft = xxAnteilVerkauft + TOPS.TOPnutzwert / xxNWges * 100

                            Case "4"
                                If TOPS._KVKsteuertyp = "2" Then xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPgrundbuchsanteil / xxGBges) * 100, 2)
                                xxAnteilVerkauft = xxAnteilVerkauft + TOPS.TOPgrundbuchsanteil / xxGBges * 100
                        End Select
                    End If
                Next
            End If

        Else
            If xxErlösSoll <> 0 Then
                K = TopListe.Count_TOPS
                For J = 1 To K
                    TOPS = TopListe.Get_TOPS(J)
                    ' Net projects also require a contract number and count every qualifying unit
                    ' as investor share regardless of tax type. Afterwards the sold share is set
                    ' equal to it.
                    If TOPS._KVKvertragsnr > 0 And (TOPS._KVKunterschrift > #1/1/1900# Or Programmoptionen.PARSY7.x3 <> "U" Or nPARSY7x3 = "V") And TOPS.TOPvkISTnetto > 0 Then
                        Select Case PROJBEZ.PJbasvst
                            Case "1"
                                xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPvkpreisnetto / xxErlösSoll) * 100, 2)

                            Case "5"
                                xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPvkISTnetto / xxErlösSoll) * 100, 2)

                            Case "2"
                                xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPnutzflaeche / xxFLgesRohertrag) * 100, 2)

                            Case "3"
                                xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPnutzwert / xxNWges) * 100, 2)

                            Case "4"
                                xxAnteilAnleger += syFunktionen.MathRound((TOPS.TOPgrundbuchsanteil / xxGBges) * 100, 2)
                        End Select
                    End If
                Next
                xxAnteilVerkauft = xxAnteilAnleger
            End If
        End If


        'Anteil liquide Anleger
        SQLstring = "SELECT KVKbrutto, KVKnetto, KVKuebergabe FROM KVERTRAG WHERE KVKprojektnr = " & nPROJEKTNR & " AND KVKvertragsart = '2'"
        ' Type "2" contracts add their net amount to GUauftragssumme, to GUauftragNbil when not
        ' yet balanced by year, and to the investor share relative to xxErlösSoll.
        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        READER = KOMMAND.ExecuteReader()

        Dim dUebergabe As Date

        While READER.Read
            dUebergabe = CheckDBNull(READER.Item("KVKuebergabe"), enumObjectType.adDate)
            GUauftragssumme += CheckDBNull(READER.Item("KVKnetto"), enumObjectType.DblType)
            ' An unset handover date reads as year 1 and so passes the first test.
            If dUebergabe.Year <= 1901 Or dUebergabe.Year >= Now.Year Then
                GUauftragNbil += CheckDBNull(READER.Item("KVKnetto"), enumObjectType.DblType)
            End If

            ' With a zero xxErlösSoll the investor share is reset to 0 instead of being divided,
            ' discarding anything the unit loop accumulated.
            If xxErlösSoll <> 0 Then
                xxAnteilAnleger += (CheckDBNull(READER.Item("KVKnetto"), enumObjectType.DblType) / xxErlösSoll) * 100
            Else : xxAnteilAnleger = 0
            End If

        End While

        READER.Close()
        ' The final rounding to two decimals happens before yyAnteilAnleger takes its copy and
        ' before the overrides below.
        xxAnteilAnleger = syFunktionen.MathRound(xxAnteilAnleger, 2)
        yyAnteilAnleger = xxAnteilAnleger

        If PROJBEZ.PJnabzvst <> 0 Then xxAnteilAnleger = PROJBEZ.PJnabzvst

        If GUprojekt Then
            xxAnteilAnleger = 100
            xxAnteilVerkauft = 100
        End If

        ' Cost estimate and agreed-price totals over the trades. nDB "1" leaves out groups VVK, SF
        ' and XBE; "2" leaves out only SF. Gross or net columns are chosen by NettoProjekt.
        If nDB = "1" Then
            SQLstring = "SELECT Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWka_brutto) AS SumVKbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto, Sum(GEWERKE.GEWka_netto) AS SumVKnetto FROM GEWERKE WHERE GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe <> 'VVK' and GEWgewgruppe <> 'SF' and GEWgewgruppe <> 'XBE' "
        End If
        If nDB = "2" Then
            SQLstring = "SELECT Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWka_brutto) AS SumVKbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto, Sum(GEWERKE.GEWka_netto) AS SumVKnetto FROM GEWERKE WHERE GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe <> 'SF'"
        End If

        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        READER = KOMMAND.ExecuteReader()
        ' A Sum query without GROUP BY returns one row even when no trade matches; NULL sums go
        ' through CheckDBNull.
        READER.Read()
        If READER.HasRows Then
            If Not NettoProjekt Then
                xxKostenschaetzung = CheckDBNull(READER.Item("SumKSbrutto"), enumObjectType.DblType)
                xxVorkalkulation = CheckDBNull(READER.Item("SumVKbrutto"), enumObjectType.DblType)
            Else
                xxKostenschaetzung = CheckDBNull(READER.Item("SumKSnetto"), enumObjectType.DblType)
                xxVorkalkulation = CheckDBNull(READER.Item("SumVKnetto"), enumObjectType.DblType)
            End If
        End If

        READER.Close()

        ' Land-cost totals come from one trade group: '1' when nLAND is "D", '0' for any other
        ' land.
        SQLstring = "SELECT Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, Sum(GEWERKE.GEWpr_ustA) AS SumPRust, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto, Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto FROM GEWERKE WHERE GEWprojektnr = " & nPROJEKTNR
        If nLAND <> "D" Then
            SQLstring += " and GEWgewgruppe = '0'"
        Else
            SQLstring += " and GEWgewgruppe = '1'"
        End If

        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        READER = KOMMAND.ExecuteReader()
        READER.Read()
        If READER.HasRows Then
            xxGrundkostenKS = CheckDBNull(READER.Item("SumKSbrutto"), enumObjectType.DblType)
            xxGrundkosten = CheckDBNull(READER.Item("SumPRbrutto"), enumObjectType.DblType)
            If NettoProjekt Then
                xxGrundkostenKS = CheckDBNull(READER.Item("SumKSnetto"), enumObjectType.DblType)
                xxGrundkosten = CheckDBNull(READER.Item("SumPRnetto"), enumObjectType.DblType)
            End If
            ' The VAT sum is taken in both net and gross projects; it is added to xxPRust with the
            ' land costs later.
            xxGrundkostenUst = CheckDBNull(READER.Item("SumPRust"), enumObjectType.DblType)
        End If

        READER.Close()
        ' Without land-cost trades, the project's own PJgrundkosten stands in. In net projects
        ' this value comes from the project record unchanged.
        If xxGrundkosten = 0 Then xxGrundkosten = PROJBEZ.PJgrundkosten

        ' When set, this names a land-specific code list and is passed as the positional OleDb
        ' parameter for the "?" in the join on CTPcodename.
        Dim GewGruppeCode As String = ""
        If nDB = "1" Then
            If nLAND = "A" Then
                ' nDB "1": construction costs are trades whose group has CTPtxt4 "E", looked up in
                ' GEWGRUPPE for "A" and in GEWGRUPPE_ plus the land code otherwise. nDB "2"
                ' instead excludes the land group and SF.
                SQLstring = "SELECT Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, Sum(GEWERKE.GEWpr_ustA) AS SumPRust, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto, Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename='GEWGRUPPE' and CTPindex = GEWERKE.GEWgewgruppe WHERE GEWprojektnr = " & nPROJEKTNR & " and CTPtxt4 = 'E'"
            Else
                GewGruppeCode = "GEWGRUPPE_" & nLAND
                SQLstring = "SELECT Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, Sum(GEWERKE.GEWpr_ustA) AS SumPRust, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto, Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename=? and CTPindex = GEWERKE.GEWgewgruppe WHERE GEWprojektnr = " & nPROJEKTNR & " And CTPtxt4 = 'E'"
            End If
        Else
            If nLAND <> "D" Then
                SQLstring = "SELECT Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, Sum(GEWERKE.GEWpr_ustA) AS SumPRust, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto, Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename='GEWGRUPPE' and CTPindex = GEWERKE.GEWgewgruppe WHERE GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('0', 'SF') "
            Else
                GewGruppeCode = "GEWGRUPPE_" & nLAND
                SQLstring = "SELECT Sum(GEWERKE.GEWpr_bruttoA) AS SumPRbrutto, Sum(GEWERKE.GEWpr_ustA) AS SumPRust, Sum(GEWERKE.GEWpr_nettoA) AS SumPRnetto, Sum(GEWERKE.GEWks_brutto) AS SumKSbrutto, Sum(GEWERKE.GEWks_netto) AS SumKSnetto FROM GEWERKE LEFT JOIN CODE_POS on CTPcodename=? and CTPindex = GEWERKE.GEWgewgruppe WHERE GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('1', 'SF') "
            End If
        End If

        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        If GewGruppeCode <> "" Then KOMMAND.Parameters.AddWithValue("?", GewGruppeCode)
        ' If the query fails, xxErrichtungskosten is set to 0 and New carries on with the
        ' remaining totals.
        Try
            READER = KOMMAND.ExecuteReader()
            READER.Read()
            If READER.HasRows Then
                xxErrichtungskostenKS = CheckDBNull(READER.Item("SumKSbrutto"), enumObjectType.DblType)
                xxErrichtungskosten = CheckDBNull(READER.Item("SumPRbrutto"), enumObjectType.DblType)
                If NettoProjekt Then
                    xxErrichtungskosten = CheckDBNull(READER.Item("SumPRnetto"), enumObjectType.DblType)
                    xxErrichtungskostenKS = CheckDBNull(READER.Item("SumKSnetto"), enumObjectType.DblType)
                End If

                xxErrichtungskostenUst = CheckDBNull(READER.Item("SumPRust"), enumObjectType.DblType)
            End If
            READER.Close()
        Catch ex As Exception
            xxErrichtungskosten = 0
        End Try

        ' Capitalised interest is found by the exact trade description; a trade named differently
        ' is not picked up.
        SQLstring = "SELECT Sum(GEWERKE.GEWks_brutto) AS PRbrutto, Sum(GEWERKE.GEWza_brutto) AS ZAbrutto FROM GEWERKE WHERE GEWprojektnr = " & nPROJEKTNR & " AND GEWbezeichnung = 'Aktivierte Zinsen'"

        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        READER = KOMMAND.ExecuteReader()
        READER.Read()
        If READER.HasRows Then
            xxZinsenKSbrutto = CheckDBNull(READER.Item("PRbrutto"), enumObjectType.DblType)
            xxZinsenZAbrutto = CheckDBNull(READER.Item("ZAbrutto"), enumObjectType.DblType)
        End If
        READER.Close()

        'vom BL berechnete Grundkosten
        NwBaulos.Clear()
        ' One row per building lot and land-cost value. Lots with no BAULOS row or non-positive
        ' costs are skipped. For example, costs 300000 over a nutzwert of 1200 store 250 per
        ' nutzwert unit.
        SQLstring = "SELECT TOPbaulos, Sum(TOPnutzwert) AS NW, blgrundkosten  FROM TOPS left join BAULOS  on TOPS.TOPprojektnr = BAULOS.BLprojektnr and TOPS.TOPbaulos = BAULOS.BLbaulos  WHERE TOPprojektnr = " & nPROJEKTNR & " GROUP BY TOPbaulos, BLgrundkosten ORDER BY TOPbaulos"

        KOMMAND = New OleDbCommand(SQLstring, gCnn)
        READER = KOMMAND.ExecuteReader()
        While READER.Read
            If CheckDBNull(READER.Item("BLgrundkosten"), enumObjectType.DblType) > 0 Then
                xxGrundkostenBL = xxGrundkostenBL + CheckDBNull(READER.Item("BLgrundkosten"), enumObjectType.DblType)
                If CheckDBNull(READER.Item("NW"), enumObjectType.DblType) > 0 Then
                    xxNWgesBL = xxNWgesBL + CheckDBNull(READER.Item("NW"), enumObjectType.DblType)
                    NwBaulos.Add(CheckDBNull(READER.Item("TOPbaulos"), enumObjectType.ObjType), CheckDBNull(READER.Item("BLgrundkosten"), enumObjectType.DblType) / CheckDBNull(READER.Item("NW"), enumObjectType.DblType))
                Else : NwBaulos.Add(CheckDBNull(READER.Item("TOPbaulos"), enumObjectType.ObjType), 0)
                End If

            End If
        End While
        READER.Close()

        'berechnete Kostenprognose

        If nMitPrognose Then
            ' Runs only when nMitPrognose is True. Otherwise all prognosis and VAT sums stay zero
            ' and the land costs are not added to xxPrognose, which also leaves xxUstProz at its
            ' "no VAT" value.
            Dim GWListe As New GEWERKEListe
            ' The land-cost group is excluded here because xxGrundkosten is added to the prognosis
            ' after the loop; including it would count land costs twice.
            If nDB = "1" Then
                If nLAND <> "D" Then
                    SQLstring = "WHERE GEWERKE.GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('0', 'VVK', 'SF', 'XBE') ORDER BY GEWgewgruppe, GEWgewerknr"
                Else
                    SQLstring = "WHERE GEWERKE.GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('1', 'VVK', 'SF', 'XBE') ORDER BY GEWgewgruppe, GEWgewerknr"
                End If
            End If
            If nDB = "2" Then
                If nLAND <> "D" Then
                    SQLstring = "WHERE GEWERKE.GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('0', 'SF') ORDER BY GEWgewgruppe, GEWgewerknr"
                Else
                    SQLstring = "WHERE GEWERKE.GEWprojektnr = " & nPROJEKTNR & " and GEWgewgruppe not in ('1', 'SF') ORDER BY GEWgewgruppe, GEWgewerknr"
                End If
            End If
            GWListe.Load_GEWERKE_Liste("", SQLstring)

            Dim GI As Long
            Dim GK As Long
            Dim GEW As GEWERKE
            GK = GWListe.Count_GEWERKE
            Dim PRnetto, PRbrutto, PRust As Double

            For GI = 1 To GK
                GEW = New GEWERKE
                GEW = GWListe.Get_GEWERKE(GI)

                ' Each trade gets one amount triple, starting from the cost estimate. The steps
                ' below may replace it in order, so a later step wins over an earlier one.
                PRnetto = GEW.GEWks_netto
                PRbrutto = GEW.GEWks_brutto
                PRust = GEW.GEWks_ust

                ' With option PARKM8.x4 "J", an awarded trade that has a non-zero prognosis and a
                ' positive _WVvorhanden starts from the prognosis instead.
                If GEW.GEWkzvergeben = -1 And GEW.GEWpr_netto <> 0 And Programmoptionen.PARKM8.x4 = "J" And GEW._WVvorhanden > 0 Then
                    PRnetto = GEW.GEWpr_netto
                    PRbrutto = GEW.GEWpr_brutto
                    PRust = GEW.GEWpr_ust
                End If

                ' For non-negative estimates the larger gross among estimate, prognosis and
                ' invoice wins. For example, estimate 100000, prognosis 120000 and invoice 90000
                ' leave 120000. Negative estimates (credits) take the smaller value instead.
                If GEW.GEWks_netto >= 0 Then

                    If GEW.GEWpr_brutto >= GEW.GEWks_brutto Then
                        PRnetto = GEW.GEWpr_netto
                        PRbrutto = GEW.GEWpr_brutto
                        PRust = GEW.GEWpr_ust
                    End If

                    If GEW.GEWre_brutto >= PRbrutto Then
                        PRnetto = GEW.GEWre_netto
                        PRbrutto = GEW.GEWre_brutto
                        PRust = GEW.GEWre_ust
                    End If
                End If

                If GEW.GEWks_netto < 0 Then
                    If GEW.GEWpr_brutto <= GEW.GEWks_brutto Then
                        PRnetto = GEW.GEWpr_netto
                        PRbrutto = GEW.GEWpr_brutto
                        PRust = GEW.GEWpr_ust
                    End If

                    If GEW.GEWre_brutto <= PRbrutto Then
                        PRnetto = GEW.GEWre_netto
                        PRbrutto = GEW.GEWre_brutto
                        PRust = GEW.GEWre_ust
                    End If
                End If

                ' A settled trade always uses its invoice amounts, overriding the comparisons
                ' above.
                If GEW.GEWkzabgerechnet = -1 Then
                    PRnetto = GEW.GEWre_netto
                    PRbrutto = GEW.GEWre_brutto
                    PRust = GEW.GEWre_ust
                End If
                ' An awarded trade with no vs amount and no invoice under the same option and
                ' _WVvorhanden condition contributes nothing.
                If GEW.GEWkzvergeben = -1 And GEW.GEWvs_netto = 0 And GEW.GEWre_netto = 0 And Programmoptionen.PARKM8.x4 = "J" And GEW._WVvorhanden > 0 Then
                    PRnetto = 0
                    PRbrutto = 0
                    PRust = 0
                End If

                ' Option PARKM2.x6 "F" compares against the fb amounts, any other value against
                ' the za amounts. Both use the same larger-or-smaller rule as the estimate sign.
                If Programmoptionen.PARKM2.x6 = "F" Then
                    If GEW.GEWks_netto >= 0 Then
                        If PRbrutto <= CDbl(GEW.GEWfb_brutto) Then
                            PRnetto = GEW.GEWfb_netto
                            PRbrutto = GEW.GEWfb_brutto
                            PRust = GEW.GEWfb_ust
                        End If
                    Else
                        If PRbrutto >= CDbl(GEW.GEWfb_brutto) Then
                            PRnetto = GEW.GEWfb_netto
                            PRbrutto = GEW.GEWfb_brutto
                            PRust = GEW.GEWfb_ust
                        End If
                    End If
                Else
                    If GEW.GEWks_netto >= 0 Then
                        If PRbrutto <= CDbl(GEW.GEWza_brutto) Then
                            PRnetto = GEW.GEWza_netto
                            PRbrutto = GEW.GEWza_brutto
                            PRust = GEW.GEWza_ust
                        End If
                    Else
                        If PRbrutto >= CDbl(GEW.GEWza_brutto) Then
                            PRnetto = GEW.GEWza_netto
                            PRbrutto = GEW.GEWza_brutto
                            PRust = GEW.GEWza_ust
                        End If
                    End If
                End If

                ' A zero net after all steps falls back to the invoice amounts.
                If PRnetto = 0 Then
                    PRnetto = GEW.GEWre_netto
                    PRbrutto = GEW.GEWre_brutto
                    PRust = GEW.GEWre_ust
                End If

                '----GEWpr_ohneRE
                If Programmoptionen.PARKM9.z1 = 1 Then
                    PRnetto = GEW.GEWpr_nettoA
                    PRust = GEW.GEWpr_ustA
                    PRbrutto = GEW.GEWpr_bruttoA

                End If
                ' Trades marked this way use their agreed-price amounts; this is the last step, so
                ' it overrides every rule above.
                If GEW.GEWkzprks = -1 Then
                    PRnetto = GEW.GEWka_netto
                    PRust = GEW.GEWka_ust
                    PRbrutto = GEW.GEWka_brutto
                End If

                ' The group attribute comes from the project's PJland3 column of the GEWGRUPPE
                ' code. "B" feeds the construction sums and "E" the fit-out sums, while every
                ' trade feeds the totals and the OGK sums.
                If Not NettoProjekt Then
                    xxPrognose += PRbrutto
                    If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "B" Then
                        xxPrognoseBK += PRbrutto
                    End If
                    If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "E" Then
                        xxPrognoseEK += PRbrutto
                    End If
                    xxPrognoseOGK += PRbrutto
                Else
                    xxPrognose += PRnetto
                    If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "B" Then
                        xxPrognoseBK += PRnetto
                    End If
                    If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "E" Then
                        xxPrognoseEK += PRnetto
                    End If
                    xxPrognoseOGK += PRnetto
                End If

                ' VAT sums take the chosen VAT amount in net and gross projects alike.
                xxPRust += PRust
                If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "B" Then
                    xxPRustBK += PRust
                End If
                If LadeCodebezeichnung("GEWGRUPPE", GEW.GEWgewgruppe, PROJBEZ.PJland3) = "E" Then
                    xxPRustEK += PRust
                End If
                xxPRustOGK += PRust
            Next

            ' Land costs join the prognosis here, after the loop excluded their group.
            xxPrognose += xxGrundkosten
            xxPRust += xxGrundkostenUst
        End If

        xxUst = Programmoptionen.PARVK4.x3
        If xxUst = "" Then xxUst = "J"
        ' "J" derives the rate from gross revenue over revenue minus VAT: 1200000 / (1200000 -
        ' 200000) - 1 = 0.2, so 20. "N" gives 200000 / 1200000 * 100 = 16.67. A zero xxErlösSoll
        ' leaves the rate at 0.
        If xxErlösSoll <> 0 Then
            If xxUst = "J" Then
                xxUstProz = ((xxErlösSoll) / (xxErlösSoll - xxPRust) - 1) * 100
            End If

            If xxUst = "N" Then
                xxUstProz = (xxPRust / xxErlösSoll) * 100
            End If
            If xxUstProz > 100 Then
                xxUstProz = 100
            End If
        End If
        If NettoProjekt Then xxUstProz = 0

        ' For project types with attribute "N" all cost totals are cleared after being computed.
        ' Revenue, areas, shares, interest sums, xxNWgesBL and NwBaulos are kept.
        If Me.KostenRohertrag = False Then
            xxVorkalkulation = 0
            xxKostenschaetzung = 0
            xxPrognose = 0
            xxPRust = 0
            xxGrundkosten = 0
            xxGrundkostenUst = 0
            xxGrundkostenBL = 0
            xxGrundkostenKS = 0
            xxPrognoseBK = 0
            xxPRustBK = 0
            xxPrognoseEK = 0
            xxPRustEK = 0
            xxPrognoseOGK = 0
            xxPRustOGK = 0
            xxErrichtungskosten = 0
            xxErrichtungskostenUst = 0
            xxErrichtungskostenKS = 0

        End If

    End Sub

End Class
