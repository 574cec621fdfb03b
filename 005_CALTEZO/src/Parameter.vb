' Parameter wraps one CODE_POS row, identified by a code name and an index, as plain fields.
' Code_lesen loads that row into x1–x6, z1, z2 and m1. If the row is missing, Code_lesen inserts
' an empty one. Code_schreiben writes another instance's field values back into the row this
' instance loaded, so Code_lesen must run first on the same instance. The two shared routines fill
' the globals in syKonstanten in a fixed order: hard-coded defaults, then "*PAR" rows (inserting
' some when missing), then the current user's BENUTZER_OPT row, then the Parameter instances held
' by Programmoptionen. Because each step overwrites the previous one, the order decides which
' source wins.
Imports GCON

Public Class Parameter
    ''' <summary>
    ''' x1–x6 mirror CTPtxt1–CTPtxt6, z1 and z2 mirror CTPnum1 and CTPnum2 as Double, and m1 mirrors
    ''' CTPmemo1. Code_lesen fills them, and Code_schreiben reads them from the instance passed to
    ''' it.
    ''' </summary>
    Public x1, x2, x3, x4, x5, x6 As String
    Public z1, z2 As Double
    Public m1 As String
    ''' <summary>
    ''' CTPcodename and CTPindex are assigned only when Code_lesen finds an existing row; after a
    ''' fresh insert they keep whatever they held before.
    ''' </summary>
    Private CTPcodename As String
    Private CTPindex As String
    ''' <summary>
    ''' rCP is the row handle shared between Code_lesen and Code_schreiben. It stays Nothing until
    ''' Code_lesen has run on this instance.
    ''' </summary>
    Private rCP As CODE_POS
    ''' <summary>
    ''' Code_lesen reads the row for nCodename/nCode. If the row is absent, it inserts a new row
    ''' with code type "S", re-reads it, and blanks all public fields. If the row exists, it copies
    ''' the stored values into the fields.
    ''' </summary>
    Public Sub Code_lesen(ByVal nCodename As String, ByVal nCode As String)
        rCP = New CODE_POS
        ' The instance created on the previous line only serves to make the call. Read_CODE_POS
        ' returns either the stored row or Nothing, and that result replaces it.
        rCP = rCP.Read_CODE_POS(nCodename, nCode)
        If rCP Is Nothing Then
            rCP = New CODE_POS
            rCP.CTPcodename = nCodename
            rCP.CTPcodeart = "S"
            rCP.CTPindex = nCode
            ' The row is read back after insertion so that rCP refers to the stored row, which
            ' Update_CODE_POS in Code_schreiben later relies on.
            rCP.Insert_CODE_POS(rCP)
            rCP = rCP.Read_CODE_POS(nCodename, nCode)
            ' The fields are cleared explicitly because the instance may still hold values from an
            ' earlier read; a newly created row starts blank.
            x1 = "" : x2 = "" : x3 = "" : x4 = "" : x5 = "" : x6 = ""
            z1 = 0 : z2 = 0 : m1 = ""
        Else
            CTPcodename = rCP.CTPcodename
            CTPindex = rCP.CTPindex
            x1 = rCP.CTPtxt1
            x2 = rCP.CTPtxt2
            x3 = rCP.CTPtxt3
            x4 = rCP.CTPtxt4
            x5 = rCP.CTPtxt5
            x6 = rCP.CTPtxt6
            ' The numeric columns are converted to Double here, and Code_schreiben converts them
            ' back with CDec.
            z1 = CDbl(rCP.CTPnum1)
            z2 = CDbl(rCP.CTPnum2)
            m1 = rCP.CTPmemo1
        End If
    End Sub
    ''' <summary>
    ''' Code_schreiben takes its values from nPAR, not from Me, and writes them into the row this
    ''' instance loaded. Passing Me simply saves the instance's own fields. Without a prior
    ''' Code_lesen, rCP is Nothing and the first assignment fails.
    ''' </summary>
    Public Sub Code_schreiben(ByVal nPAR As Parameter)
        rCP.CTPtxt1 = nPAR.x1
        rCP.CTPtxt2 = nPAR.x2
        rCP.CTPtxt3 = nPAR.x3
        rCP.CTPtxt4 = nPAR.x4
        rCP.CTPtxt5 = nPAR.x5
        rCP.CTPtxt6 = nPAR.x6
        ' CDec raises an OverflowException for Double values outside the Decimal range, so z1 and
        ' z2 must stay within that range.
        rCP.CTPnum1 = CDec(nPAR.z1)
        rCP.CTPnum2 = CDec(nPAR.z2)
        rCP.CTPmemo1 = nPAR.m1
        rCP.Update_CODE_POS(rCP)
    End Sub
    ''' <summary>
    ''' Standardwerte_initialisieren sets the global program settings. Hard-coded defaults come
    ''' first, then the system rows SY1–SY4, VK0, KM2, TAP, I3 and ELB, then the user options, then
    ''' all Programmoptionen instances, and finally the pipe-separated custom options from CU1.
    ''' Later steps overwrite earlier ones.
    ''' </summary>
    Public Shared Sub Standardwerte_initialisieren()
        ' The defaults come first because most of the following checks only switch a value on an
        ' exact "J" or "N". Any other stored text leaves these baselines in place.
        syKonstanten.gMsgfileForward = False
        syKonstanten.gProjektnrDefault = "J"
        syKonstanten.gProjektSicherheit = "0"
        syKonstanten.gSucheGenerisch = True
        syKonstanten.gTelInTermin = False
        syKonstanten.gVtlSelect = False
        syKonstanten.gGFcontrol = "0"
        syKonstanten.gDTOcontrol = "0"
        syKonstanten.gADtelUpdate = "0"
        syKonstanten.gTSTupdate = False
        syKonstanten.gKopieVtlFirma = False
        syKonstanten.gDatfmt = "dd.MM.yyyy"
        syKonstanten.gGebDatfmt = "dd.MM.yyyy"
        syKonstanten.gMwStPosAnleger = True
        syKonstanten.gMwStText = "Umsatzsteuer"
        syKonstanten.gMwStTextKurz = "USt."

        Dim PARSY1 As CODE_POS
        PARSY1 = New CODE_POS
        ' Each *PAR lookup follows the same pattern: a missing row yields Nothing and leaves the
        ' defaults set above.
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY1")
        If Not PARSY1 Is Nothing Then
            Try
                ' The month count is stored positive and kept negative; for example, "6" becomes
                ' -6. Text that cannot be parsed, and a missing SY1 row, both give -2.
                syKonstanten.gParGFseitMonate = Long.Parse(PARSY1.CTPtxt2) * -1
            Catch ex As Exception
                syKonstanten.gParGFseitMonate = -2
            End Try
            ' Only an exact "J" turns message forwarding on, and only an exact "N" turns the
            ' project number default off.
            If PARSY1.CTPtxt3 = "J" Then syKonstanten.gMsgfileForward = True
            If PARSY1.CTPtxt4 = "N" Then syKonstanten.gProjektnrDefault = "N"
        Else
            syKonstanten.gParGFseitMonate = -2
        End If

        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY2")
        If Not PARSY1 Is Nothing Then
            ' A txt1 of "J" maps to security level "1" and "B" maps to "2"; any other value leaves
            ' "0".
            If PARSY1.CTPtxt1 = "J" Then syKonstanten.gProjektSicherheit = "1"
            If PARSY1.CTPtxt1 = "B" Then syKonstanten.gProjektSicherheit = "2"
            syKonstanten.gMailFont = PARSY1.CTPtxt3
            ' An empty font name falls back to "Verdana".
            If syKonstanten.gMailFont = "" Then syKonstanten.gMailFont = "Verdana"
            ' Format renders the number with two digits (for example 9 becomes "09"), and the
            ' assignment relies on implicit conversion. A stored 0 gives "00", which compares
            ' equal to 0, so the size falls back to 11.
            syKonstanten.gMailFontSize = Format(PARSY1.CTPnum1, "00")
            If syKonstanten.gMailFontSize = 0 Then syKonstanten.gMailFontSize = 11
            If PARSY1.CTPtxt4 = "J" Then syKonstanten.gVtlSelect = True
        End If
        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY3")
        If Not PARSY1 Is Nothing Then
            syKonstanten.gADtelUpdate = PARSY1.CTPtxt1
            ' The range check compares strings, not numbers. An empty value sorts below "0" and a
            ' "5" sorts above "2", so both are replaced by "0", while "1" is kept.
            If syKonstanten.gADtelUpdate < "0" Or syKonstanten.gADtelUpdate > "2" Then syKonstanten.gADtelUpdate = "0"
            If PARSY1.CTPtxt2 = "J" Then syKonstanten.gTSTupdate = True
            If PARSY1.CTPtxt3 = "J" Then syKonstanten.gKopieVtlFirma = True
            If Len(PARSY1.CTPtxt4) > 0 Then syKonstanten.gDatfmt = PARSY1.CTPtxt4
        Else
            PARSY1 = New CODE_POS
            PARSY1.CTPcodeart = ""
            PARSY1.CTPcodename = "*PAR"
            PARSY1.CTPindex = "SY3"
            PARSY1.CTPsort = 0
            PARSY1.CTPtxt1 = "2"
            PARSY1.CTPtxt2 = "N"
            PARSY1.CTPtxt3 = "N"
            PARSY1.CTPtxt4 = "dd.MM.yyyy"
            PARSY1.CTPbemerkung = "1: Firmentelefon autom. in Kontakten nachführen? (0-2)" & vbCrLf &
                                  "2: Verkaufsstatus autom. nachführen? (J/N)" & vbCrLf &
                                  "3: Kopieeintrag in Verteiler für Firma autom. erstellen? (J/N)" & vbCrLf &
                                  "4: Datumsformat für Belege"
            PARSY1.Insert_CODE_POS(PARSY1)
        End If
        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY4")
        If Not PARSY1 Is Nothing Then
            ' An empty txt1 is replaced first, so whenever the SY4 row exists gGebDatfmt is taken
            ' from it or set to "dd.MM.yyyy".
            If Len(PARSY1.CTPtxt1) = 0 Then PARSY1.CTPtxt1 = "dd.MM.yyyy"
            If Len(PARSY1.CTPtxt1) > 0 Then syKonstanten.gGebDatfmt = PARSY1.CTPtxt1
            If PARSY1.CTPtxt2 = "N" Then syKonstanten.gMwStPosAnleger = False
            If Len(PARSY1.CTPtxt3) > 0 Then syKonstanten.gMwStText = PARSY1.CTPtxt3
            ' The short tax label changes only for the exact text "Mehrwertsteuer"; any other
            ' custom text keeps "USt.".
            If syKonstanten.gMwStText = "Mehrwertsteuer" Then syKonstanten.gMwStTextKurz = "MwSt"
        Else
            ' A missing SY4 row is inserted with the same values as the hard-coded defaults, so
            ' this run's globals already match it.
            PARSY1 = New CODE_POS
            PARSY1.CTPcodeart = ""
            PARSY1.CTPcodename = "*PAR"
            PARSY1.CTPindex = "SY4"
            PARSY1.CTPsort = 0
            PARSY1.CTPtxt1 = "dd.MM.yyyy"
            PARSY1.CTPtxt2 = "J"
            PARSY1.CTPtxt3 = "Umsatzsteuer"
            PARSY1.CTPtxt4 = ""
            PARSY1.CTPbemerkung = "1: Datumsformat für Geburtsdatum Kaufvertrag" & vbCrLf &
                                  "2: MwSt-Pos für Anleger als eigene Position" & vbCrLf &
                                  "3: Text für Umsatzsteuer in Vertrag/Rechnung" & vbCrLf &
                                  "4: "
            PARSY1.Insert_CODE_POS(PARSY1)
        End If

        Dim PARVK0 As CODE_POS
        PARVK0 = New CODE_POS
        PARVK0 = PARVK0.Read_CODE_POS("*PAR", "VK0")
        If Not PARVK0 Is Nothing Then
            syKonstanten.gGFcontrol = PARVK0.CTPtxt4
            ' gGFcontrol accepts the strings "0" to "3"; anything outside that range by string
            ' comparison becomes "0". The user options below can overwrite it again.
            If syKonstanten.gGFcontrol < "0" Or syKonstanten.gGFcontrol > "3" Then syKonstanten.gGFcontrol = "0"
        End If

        Dim PARKM2 As CODE_POS
        PARKM2 = New CODE_POS
        PARKM2 = PARKM2.Read_CODE_POS("*PAR", "KM2")
        ' gPJAgen defaults to "N" but takes KM2's txt3 unchecked, even when it is empty.
        syKonstanten.gPJAgen = "N"
        If Not PARKM2 Is Nothing Then
            syKonstanten.gPJAgen = PARKM2.CTPtxt3
        End If

        Dim PARTAP As CODE_POS
        PARTAP = New CODE_POS
        PARTAP = PARTAP.Read_CODE_POS("*PAR", "TAP")
        If Not PARTAP Is Nothing Then
            ' The TAPI flags have no reset in the default block. This row can only switch them on,
            ' and the user options below set them both ways.
            If PARTAP.CTPtxt1 = "J" Then syKonstanten.gTAPIactive = True
            If PARTAP.CTPtxt4 = "J" Then syKonstanten.gTAPIunknownMsg = True
        End If
        Dim PARI3 As CODE_POS
        PARI3 = New CODE_POS
        PARI3 = PARI3.Read_CODE_POS("*PAR", "I3")
        If Not PARI3 Is Nothing Then
            If PARI3.CTPtxt1 = "J" Then syKonstanten.gI3misch = True
        End If
        'MwSt-Pos Anleger?
        Dim PARELB As CODE_POS
        PARELB = New CODE_POS
        PARELB = PARELB.Read_CODE_POS("*PAR", "ELB")
        If Not PARELB Is Nothing Then
            ' ELB's txt2 is read after SY4, so an "N" here turns gMwStPosAnleger off even when SY4
            ' left it on.
            If PARELB.CTPtxt2 = "N" Then syKonstanten.gMwStPosAnleger = False
        Else
            ' A missing ELB row is inserted with "C:\TEMP" in txt1 and "C" in txt2. That "C" is
            ' not "N", so the MwSt position setting stays on.
            PARELB = New CODE_POS
            PARELB.CTPcodeart = ""
            PARELB.CTPcodename = "*PAR"
            PARELB.CTPindex = "ELB"
            PARELB.CTPsort = 0
            PARELB.CTPtxt1 = "C:\TEMP"
            PARELB.CTPtxt2 = "C"
            PARELB.Insert_CODE_POS(PARELB)
        End If
        Dim neueBenutzerOption As BENUTZER_OPT
        neueBenutzerOption = New BENUTZER_OPT
        ' The user row is looked up by syKonstanten.gWinUser. When it exists, it unconditionally
        ' replaces gParGFseitMonate, gProjektnrDefault, gVtlSelect, gGFcontrol and both TAPI
        ' flags, so the *PAR values for these only survive when the user has no row.
        neueBenutzerOption = neueBenutzerOption.Read_BENUTZER_OPT(syKonstanten.gWinUser)
        If Not neueBenutzerOption Is Nothing Then
            Try
                ' The months are again negated, with -2 on any parse failure, exactly as for SY1
                ' above.
                syKonstanten.gParGFseitMonate = Long.Parse(neueBenutzerOption.USOcrm2) * -1
            Catch ex As Exception
                syKonstanten.gParGFseitMonate = -2
            End Try
            ' USOcrm3 is copied as is, without the "J"/"N" check applied to SY1.
            syKonstanten.gProjektnrDefault = neueBenutzerOption.USOcrm3
            If neueBenutzerOption.USOcrm4 = "J" Then
                syKonstanten.gVtlSelect = True
            Else
                syKonstanten.gVtlSelect = False
            End If
            syKonstanten.gGFcontrol = neueBenutzerOption.USOvkm1
            If syKonstanten.gGFcontrol < "0" Or syKonstanten.gGFcontrol > "3" Then syKonstanten.gGFcontrol = "0"
            syKonstanten.gDTOcontrol = neueBenutzerOption.USOvkm2
            ' gDTOcontrol accepts only "0" or "1" by string comparison; anything else becomes "0".
            If syKonstanten.gDTOcontrol < "0" Or syKonstanten.gDTOcontrol > "1" Then syKonstanten.gDTOcontrol = "0"
            syKonstanten.gMailDelMov = neueBenutzerOption.USOout1
            If neueBenutzerOption.USOout2 = "J" Then
                syKonstanten.gTelInTermin = True
            Else
                syKonstanten.gTelInTermin = False
            End If
            If neueBenutzerOption.USOout3 = "J" Then
                syKonstanten.gSaveMail = True
            Else
                syKonstanten.gSaveMail = False
            End If
            ' A blank or whitespace-only folder name becomes ""; otherwise the trimmed name is
            ' used.
            If Len(Trim(neueBenutzerOption.USOout4)) = 0 Then
                syKonstanten.gMove2Folder = ""
            Else
                syKonstanten.gMove2Folder = Trim(neueBenutzerOption.USOout4)
            End If
            If neueBenutzerOption.USOtap1 = "J" Then
                syKonstanten.gTAPIactive = True
            Else
                syKonstanten.gTAPIactive = False
            End If
            If neueBenutzerOption.USOtap2 = "J" Then
                syKonstanten.gTAPIunknownMsg = True
            Else
                syKonstanten.gTAPIunknownMsg = False
            End If
            ' gTAPImin is set only in this routine; Standardwerte_AddIn does not read it.
            syKonstanten.gTAPImin = neueBenutzerOption.USOtap3
        End If

        ' Each Code_lesen call inserts any missing row with code type "S". These calls therefore
        ' also create rows, and every Programmoptionen field used here must already hold an
        ' instance.
        Programmoptionen.PARSY1.Code_lesen("*PAR", "SY1")
        Programmoptionen.PARSY2.Code_lesen("*PAR", "SY2")
        Programmoptionen.PARSY3.Code_lesen("*PAR", "SY3")
        Programmoptionen.PARSY4.Code_lesen("*PAR", "SY4")
        Programmoptionen.PARSY5.Code_lesen("*PAR", "SY5")
        Programmoptionen.PARSY6.Code_lesen("*PAR", "SY6")
        Programmoptionen.PARSY7.Code_lesen("*PAR", "SY7")
        Programmoptionen.PARSY8.Code_lesen("*PAR", "SY8")
        Programmoptionen.PARSY9.Code_lesen("*PAR", "SY9")
        ' Parameter is a class, so gPARSY9 refers to the same object as Programmoptionen.PARSY9,
        ' and later changes through either reference are visible through both.
        syKonstanten.gPARSY9 = Programmoptionen.PARSY9
        Programmoptionen.PARVK0.Code_lesen("*PAR", "VK0")
        Programmoptionen.PARVK1.Code_lesen("*PAR", "VK1")
        Programmoptionen.PARVK2.Code_lesen("*PAR", "VK2")
        Programmoptionen.PARVK3.Code_lesen("*PAR", "VK3")
        Programmoptionen.PARVK4.Code_lesen("*PAR", "VK4")
        Programmoptionen.PARVK5.Code_lesen("*PAR", "VK5")
        Programmoptionen.PARVK6.Code_lesen("*PAR", "VK6")
        Programmoptionen.PARKM1.Code_lesen("*PAR", "KM1")
        Programmoptionen.PARKM2.Code_lesen("*PAR", "KM2")
        Programmoptionen.PARKM3.Code_lesen("*PAR", "KM3")
        Programmoptionen.PARKM4.Code_lesen("*PAR", "KM4")
        Programmoptionen.PARKM5.Code_lesen("*PAR", "KM5")
        Programmoptionen.PARKM6.Code_lesen("*PAR", "KM6")
        Programmoptionen.PARKM7.Code_lesen("*PAR", "KM7")
        Programmoptionen.PARKM8.Code_lesen("*PAR", "KM8")
        Programmoptionen.PARKM9.Code_lesen("*PAR", "KM9")
        Programmoptionen.PARPJA.Code_lesen("*PAR", "PJA")
        Programmoptionen.PAROL1.Code_lesen("*PAR", "OL1")
        Programmoptionen.PARPLT.Code_lesen("*PAR", "PLT")
        Programmoptionen.PARTAP.Code_lesen("*PAR", "TAP")
        Programmoptionen.PARMNG.Code_lesen("*PAR", "MNG")
        Programmoptionen.PARKMP.Code_lesen("*PAR", "KMP")
        Programmoptionen.PARELB.Code_lesen("*PAR", "ELB")
        Programmoptionen.PARFB1.Code_lesen("*PAR", "FB1")
        Programmoptionen.PARFB2.Code_lesen("*PAR", "FB2")
        Programmoptionen.PARPC1.Code_lesen("*PAR", "PC1")
        Programmoptionen.PARPC2.Code_lesen("*PAR", "PC2")
        Programmoptionen.PARPC3.Code_lesen("*PAR", "PC3")
        Programmoptionen.PARPC4.Code_lesen("*PAR", "PC4")
        Programmoptionen.PARPC5.Code_lesen("*PAR", "PC5")
        Programmoptionen.PARPJ0.Code_lesen("*PAR", "PJ0")
        Programmoptionen.PARIN1.Code_lesen("*PAR", "IN1")
        Programmoptionen.PARELO.Code_lesen("*PAR", "ELO")
        ' PARSTD is the only entry read from code name "*STD", with index "1".
        Programmoptionen.PARSTD.Code_lesen("*STD", "1")
        Programmoptionen.PARWWW.Code_lesen("*PAR", "WWW")
        ' This must follow the VK0 load above. CLng rounds half to even, so a z1 of 2.5 gives 2
        ' and 3.5 gives 4.
        syKonstanten.gPgmIP = CLng(Programmoptionen.PARVK0.z1)
        ' Row CU1 holds custom options as pipe-separated lists. x1 fills gCustOpt01–10, x2 fills
        ' 11–20, x3 fills 21–30, x4 fills 31–40, x5 fills 41–46, and x6 fills only 51.
        Programmoptionen.PAROPT.Code_lesen("*PAR", "CU1")
        If Programmoptionen.PAROPT.x1 <> "" Then
            ' Split yields one element per segment. A missing position throws and is swallowed,
            ' and an empty segment is skipped, so both leave the earlier value. For example,
            ' "A||C" sets 01 to "A", leaves 02 unchanged, sets 03 to "C", and leaves 04–10
            ' unchanged.
            Dim arrOpt As String() = Programmoptionen.PAROPT.x1.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt01 = arrOpt(0)
            Catch
            End Try
            Try
                If arrOpt(1).Length > 0 Then syKonstanten.gCustOpt02 = arrOpt(1)
            Catch
            End Try
            Try
                If arrOpt(2).Length > 0 Then syKonstanten.gCustOpt03 = arrOpt(2)
            Catch
            End Try
            Try
                If arrOpt(3).Length > 0 Then syKonstanten.gCustOpt04 = arrOpt(3)
            Catch
            End Try
            Try
                If arrOpt(4).Length > 0 Then syKonstanten.gCustOpt05 = arrOpt(4)
            Catch
            End Try
            Try
                If arrOpt(5).Length > 0 Then syKonstanten.gCustOpt06 = arrOpt(5)
            Catch
            End Try
            Try
                If arrOpt(6).Length > 0 Then syKonstanten.gCustOpt07 = arrOpt(6)
            Catch
            End Try
            Try
                If arrOpt(7).Length > 0 Then syKonstanten.gCustOpt08 = arrOpt(7)
            Catch
            End Try
            Try
                If arrOpt(8).Length > 0 Then syKonstanten.gCustOpt09 = arrOpt(8)
            Catch
            End Try
            Try
                ' Only option 10 is converted to a number. Text that CDbl cannot convert throws,
                ' the exception is swallowed, and the previous value stays.
                If arrOpt(9).Length > 0 Then syKonstanten.gCustOpt10 = CDbl(arrOpt(9))
            Catch
            End Try
        End If
        If Programmoptionen.PAROPT.x2 <> "" Then
            Dim arrOpt As String() = Programmoptionen.PAROPT.x2.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt11 = arrOpt(0)
            Catch
            End Try
            Try
                If arrOpt(1).Length > 0 Then syKonstanten.gCustOpt12 = arrOpt(1)
            Catch
            End Try
            Try
                If arrOpt(2).Length > 0 Then syKonstanten.gCustOpt13 = arrOpt(2)
            Catch
            End Try
            Try
                If arrOpt(3).Length > 0 Then syKonstanten.gCustOpt14 = arrOpt(3)
            Catch
            End Try
            Try
                If arrOpt(4).Length > 0 Then syKonstanten.gCustOpt15 = arrOpt(4)
            Catch
            End Try
            Try
                If arrOpt(5).Length > 0 Then syKonstanten.gCustOpt16 = arrOpt(5)
            Catch
            End Try
            Try
                If arrOpt(6).Length > 0 Then syKonstanten.gCustOpt17 = arrOpt(6)
            Catch
            End Try
            Try
                If arrOpt(7).Length > 0 Then syKonstanten.gCustOpt18 = arrOpt(7)
            Catch
            End Try
            Try
                If arrOpt(8).Length > 0 Then syKonstanten.gCustOpt19 = arrOpt(8)
            Catch
            End Try
            Try
                If arrOpt(9).Length > 0 Then syKonstanten.gCustOpt20 = arrOpt(9)
            Catch
            End Try
        End If
        If Programmoptionen.PAROPT.x3 <> "" Then
            Dim arrOpt As String() = Programmoptionen.PAROPT.x3.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt21 = arrOpt(0)
            Catch
            End Try
            Try
                If arrOpt(1).Length > 0 Then syKonstanten.gCustOpt22 = arrOpt(1)
            Catch
            End Try
            Try
                If arrOpt(2).Length > 0 Then syKonstanten.gCustOpt23 = arrOpt(2)
            Catch
            End Try
            Try
                If arrOpt(3).Length > 0 Then syKonstanten.gCustOpt24 = arrOpt(3)
            Catch
            End Try
            Try
                If arrOpt(4).Length > 0 Then syKonstanten.gCustOpt25 = arrOpt(4)
            Catch
            End Try
            Try
                If arrOpt(5).Length > 0 Then syKonstanten.gCustOpt26 = arrOpt(5)
            Catch
            End Try
            Try
                If arrOpt(6).Length > 0 Then syKonstanten.gCustOpt27 = arrOpt(6)
            Catch
            End Try
            Try
                If arrOpt(7).Length > 0 Then syKonstanten.gCustOpt28 = arrOpt(7)
            Catch
            End Try
            Try
                If arrOpt(8).Length > 0 Then syKonstanten.gCustOpt29 = arrOpt(8)
            Catch
            End Try
            Try
                If arrOpt(9).Length > 0 Then syKonstanten.gCustOpt30 = arrOpt(9)
            Catch
            End Try
        End If
        If Programmoptionen.PAROPT.x4 <> "" Then
            Dim arrOpt As String() = Programmoptionen.PAROPT.x4.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt31 = arrOpt(0)
            Catch
            End Try
            Try
                If arrOpt(1).Length > 0 Then syKonstanten.gCustOpt32 = arrOpt(1)
            Catch
            End Try
            Try
                If arrOpt(2).Length > 0 Then syKonstanten.gCustOpt33 = arrOpt(2)
            Catch
            End Try
            Try
                If arrOpt(3).Length > 0 Then syKonstanten.gCustOpt34 = arrOpt(3)
            Catch
            End Try
            Try
                If arrOpt(4).Length > 0 Then syKonstanten.gCustOpt35 = arrOpt(4)
            Catch
            End Try
            Try
                If arrOpt(5).Length > 0 Then syKonstanten.gCustOpt36 = arrOpt(5)
            Catch
            End Try
            Try
                If arrOpt(6).Length > 0 Then syKonstanten.gCustOpt37 = arrOpt(6)
            Catch
            End Try
            Try
                ' gCustOpt37 is forced to exactly three characters, otherwise "NNN". The Catch
                ' covers a Nothing value, whose Length access throws. This normalisation only runs
                ' when x4 is not empty.
                If syKonstanten.gCustOpt37.Length <> 3 Then syKonstanten.gCustOpt37 = "NNN"
            Catch
                syKonstanten.gCustOpt37 = "NNN"
            End Try
            Try
                If arrOpt(7).Length > 0 Then syKonstanten.gCustOpt38 = arrOpt(7)
            Catch
            End Try
            Try
                If arrOpt(8).Length > 0 Then syKonstanten.gCustOpt39 = arrOpt(8)
            Catch
            End Try
            Try
                If arrOpt(9).Length > 0 Then syKonstanten.gCustOpt40 = arrOpt(9)
            Catch
            End Try
        End If
        ' x5 supplies only six positions, so segments beyond the sixth are ignored.
        If Programmoptionen.PAROPT.x5 <> "" Then
            Dim arrOpt As String() = Programmoptionen.PAROPT.x5.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt41 = arrOpt(0)
            Catch
            End Try
            Try
                If arrOpt(1).Length > 0 Then syKonstanten.gCustOpt42 = arrOpt(1)
            Catch
            End Try
            Try
                If arrOpt(2).Length > 0 Then syKonstanten.gCustOpt43 = arrOpt(2)
            Catch
            End Try
            Try
                If arrOpt(3).Length > 0 Then syKonstanten.gCustOpt44 = arrOpt(3)
            Catch
            End Try
            Try
                If arrOpt(4).Length > 0 Then syKonstanten.gCustOpt45 = arrOpt(4)
            Catch
            End Try
            Try
                If arrOpt(5).Length > 0 Then syKonstanten.gCustOpt46 = arrOpt(5)
            Catch
            End Try
        End If
        ' Only the first segment of x6 is used, and it goes to gCustOpt51.
        If Programmoptionen.PAROPT.x6 <> "" Then
            Dim arrOpt As String() = Programmoptionen.PAROPT.x6.Split("|"c)
            Try
                If arrOpt(0).Length > 0 Then syKonstanten.gCustOpt51 = arrOpt(0)
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Standardwerte_AddIn runs the same defaults, SY1–SY3 handling and user overrides as
    ''' Standardwerte_initialisieren. It skips SY4, VK0, KM2, TAP, I3, ELB, gTAPImin and the custom
    ''' options, and loads only seven Programmoptionen entries.
    ''' </summary>
    Public Shared Sub Standardwerte_AddIn()
        syKonstanten.gMsgfileForward = False
        syKonstanten.gProjektnrDefault = "J"
        syKonstanten.gProjektSicherheit = "0"
        syKonstanten.gSucheGenerisch = True
        syKonstanten.gTelInTermin = False
        syKonstanten.gVtlSelect = False
        syKonstanten.gGFcontrol = "0"
        syKonstanten.gDTOcontrol = "0"
        syKonstanten.gADtelUpdate = "0"
        syKonstanten.gTSTupdate = False
        syKonstanten.gKopieVtlFirma = False
        syKonstanten.gDatfmt = "dd.MM.yyyy"
        syKonstanten.gGebDatfmt = "dd.MM.yyyy"
        ' Without the SY4 and ELB reads, gMwStPosAnleger, gMwStText, gMwStTextKurz and gGebDatfmt
        ' keep these hard-coded values in this routine.
        syKonstanten.gMwStPosAnleger = True
        syKonstanten.gMwStText = "Umsatzsteuer"
        syKonstanten.gMwStTextKurz = "USt."

        Dim PARSY1 As CODE_POS
        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY1")
        If Not PARSY1 Is Nothing Then
            Try
                syKonstanten.gParGFseitMonate = Long.Parse(PARSY1.CTPtxt2) * -1
            Catch ex As Exception
                syKonstanten.gParGFseitMonate = -2
            End Try
            If PARSY1.CTPtxt3 = "J" Then syKonstanten.gMsgfileForward = True
            If PARSY1.CTPtxt4 = "N" Then syKonstanten.gProjektnrDefault = "N"
        Else
            syKonstanten.gParGFseitMonate = -2
        End If

        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY2")
        If Not PARSY1 Is Nothing Then
            If PARSY1.CTPtxt1 = "J" Then syKonstanten.gProjektSicherheit = "1"
            If PARSY1.CTPtxt1 = "B" Then syKonstanten.gProjektSicherheit = "2"
            syKonstanten.gMailFont = PARSY1.CTPtxt3
            If syKonstanten.gMailFont = "" Then syKonstanten.gMailFont = "Verdana"
            syKonstanten.gMailFontSize = Format(PARSY1.CTPnum1, "00")
            If syKonstanten.gMailFontSize = 0 Then syKonstanten.gMailFontSize = 11
            If PARSY1.CTPtxt4 = "J" Then syKonstanten.gVtlSelect = True
        End If
        PARSY1 = New CODE_POS
        PARSY1 = PARSY1.Read_CODE_POS("*PAR", "SY3")
        If Not PARSY1 Is Nothing Then
            syKonstanten.gADtelUpdate = PARSY1.CTPtxt1
            If syKonstanten.gADtelUpdate < "0" Or syKonstanten.gADtelUpdate > "2" Then syKonstanten.gADtelUpdate = "0"
            If PARSY1.CTPtxt2 = "J" Then syKonstanten.gTSTupdate = True
            If PARSY1.CTPtxt3 = "J" Then syKonstanten.gKopieVtlFirma = True
            If Len(PARSY1.CTPtxt4) > 0 Then syKonstanten.gDatfmt = PARSY1.CTPtxt4
        Else
            PARSY1 = New CODE_POS
            PARSY1.CTPcodeart = ""
            PARSY1.CTPcodename = "*PAR"
            PARSY1.CTPindex = "SY3"
            PARSY1.CTPsort = 0
            PARSY1.CTPtxt1 = "2"
            PARSY1.CTPtxt2 = "N"
            PARSY1.CTPtxt3 = "N"
            PARSY1.CTPtxt4 = "dd.MM.yyyy"
            PARSY1.CTPbemerkung = "1: Firmentelefon autom. in Kontakten nachführen? (0-2)" & vbCrLf &
                                  "2: Verkaufsstatus autom. nachführen? (J/N)" & vbCrLf &
                                  "3: Kopieeintrag in Verteiler für Firma autom. erstellen? (J/N)" & vbCrLf &
                                  "4: Datumsformat für Belege"
            PARSY1.Insert_CODE_POS(PARSY1)
        End If

        ' The user override block matches the full routine except that gTAPImin is not copied.
        Dim neueBenutzerOption As BENUTZER_OPT
        neueBenutzerOption = New BENUTZER_OPT
        neueBenutzerOption = neueBenutzerOption.Read_BENUTZER_OPT(syKonstanten.gWinUser)
        If Not neueBenutzerOption Is Nothing Then
            Try
                syKonstanten.gParGFseitMonate = Long.Parse(neueBenutzerOption.USOcrm2) * -1
            Catch ex As Exception
                syKonstanten.gParGFseitMonate = -2
            End Try
            syKonstanten.gProjektnrDefault = neueBenutzerOption.USOcrm3
            If neueBenutzerOption.USOcrm4 = "J" Then
                syKonstanten.gVtlSelect = True
            Else
                syKonstanten.gVtlSelect = False
            End If
            syKonstanten.gGFcontrol = neueBenutzerOption.USOvkm1
            If syKonstanten.gGFcontrol < "0" Or syKonstanten.gGFcontrol > "3" Then syKonstanten.gGFcontrol = "0"
            syKonstanten.gDTOcontrol = neueBenutzerOption.USOvkm2
            If syKonstanten.gDTOcontrol < "0" Or syKonstanten.gDTOcontrol > "1" Then syKonstanten.gDTOcontrol = "0"
            syKonstanten.gMailDelMov = neueBenutzerOption.USOout1
            If neueBenutzerOption.USOout2 = "J" Then
                syKonstanten.gTelInTermin = True
            Else
                syKonstanten.gTelInTermin = False
            End If
            If neueBenutzerOption.USOout3 = "J" Then
                syKonstanten.gSaveMail = True
            Else
                syKonstanten.gSaveMail = False
            End If
            If Len(Trim(neueBenutzerOption.USOout4)) = 0 Then
                syKonstanten.gMove2Folder = ""
            Else
                syKonstanten.gMove2Folder = Trim(neueBenutzerOption.USOout4)
            End If
            If neueBenutzerOption.USOtap1 = "J" Then
                syKonstanten.gTAPIactive = True
            Else
                syKonstanten.gTAPIactive = False
            End If
            If neueBenutzerOption.USOtap2 = "J" Then
                syKonstanten.gTAPIunknownMsg = True
            Else
                syKonstanten.gTAPIunknownMsg = False
            End If
        End If

        ' Only these seven entries are loaded here; the other Programmoptionen instances are not
        ' touched by this routine, and missing rows among these seven are inserted by Code_lesen.
        Programmoptionen.PARSY3.Code_lesen("*PAR", "SY3")
        Programmoptionen.PARSY5.Code_lesen("*PAR", "SY5")
        Programmoptionen.PARSY7.Code_lesen("*PAR", "SY7")
        Programmoptionen.PARSY8.Code_lesen("*PAR", "SY8")
        Programmoptionen.PARVK4.Code_lesen("*PAR", "VK4")
        Programmoptionen.PARPJA.Code_lesen("*PAR", "PJA")
        Programmoptionen.PARMNG.Code_lesen("*PAR", "MNG")
    End Sub
End Class
