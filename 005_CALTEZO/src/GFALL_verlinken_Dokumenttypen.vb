' Each class records a document in the GFALL table for a project, does all of its work in its
' constructor, and hands results back through its public aa* fields. The template classes (AR, MV,
' NT) copy a template from gDokPath into the file store under a name from CreateFileName. They
' then insert a SYSTORE row for the copy, a GFALL row whose GFAstoreid points at that row, and one
' GFALL_VTL row for each positive address number. The link classes (ER, MV_ext, WVNT_ext) read an
' existing SYSTORE row and add only a GFALL row that points at it. MG writes a GFALL row with no
' file. When a constructor leaves early through Exit Sub, the aa* fields keep their defaults (0 or
' Nothing).
Imports CALTEZO.Basisdaten
Imports Vintasoft.Imaging.Wia
Imports GCON
Imports System.IO

''' <summary>
''' Creates an invoice or credit-note entry from a template file. The aa* fields are filled only at
''' the very end of the constructor, so callers can treat aaGfnummer = 0 as "nothing was linked".
''' </summary>
Public Class GFALL_verlinken_AR
    ''' <summary>
    ''' Id of the SYSTORE row for the copied file; the new GFALL row references it through
    ''' GFAstoreid.
    ''' </summary>
    Public aaStoreid As Long
    ''' <summary>
    ''' GF number drawn from A_BO.GetNewRecordID("GF") and used as the key for the GFALL row and its
    ''' GFALL_VTL rows.
    ''' </summary>
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    ''' <summary>
    ''' Full target path of the copy: gFilePath followed directly by the generated file name.
    ''' </summary>
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    ''' <summary>
    ''' Generated file name alone, relative to gFilePath, exactly as stored in STfilename.
    ''' </summary>
    Public aaDocumentOnly As String
    ''' <summary>
    ''' Full path of the template the copy was made from.
    ''' </summary>
    Public aaVorlage As String


    ''' <summary>
    ''' nDOKTYP selects the subject prefix ("SFR" or "SFG") and nREFNBR2 is appended to it. nREFNBR1
    ''' goes into GFmvertragsnr. nADNR and nADNR2 become address links, and nVorlagedok is a
    ''' template path relative to gDokPath.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As String, ByVal nVorlagedok As String)
        ''#############################################################################################################################################
        ''##########   AR-Abfragen Dokument anbinden und Lesen
        ''#############################################################################################################################################
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        ' Read_PROJEKT can yield Nothing; the project number is appended to the subject only after
        ' the Nothing check further down.
        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)
        Dim nSubject As String
        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid As Long
        Dim nGFnummer As Long
        Dim nGFLink As String
        ' Both document types are filed under the single type code "AR", which is later passed to
        ' CreateFileName, and both get an empty GFlink.
        Select Case nDOKTYP
            Case "SFR", "SFG"
                If nDOKTYP = "SFR" Then
                    nSubject = "Rechnung " & nREFNBR2
                End If
                If nDOKTYP = "SFG" Then
                    nSubject = "Gutschrift " & nREFNBR2
                End If
                ' nDOKTYP is overwritten here, so from this point on it is the file-name type code
                ' and no longer the caller's selector.
                nDOKTYP = "AR"
                nGFLink = ""
        End Select
        If nADNR > 0 Then
            ' Builds the title in pipe-separated parts. For example, "SFR" with nREFNBR2 "4711"
            ' gives "Rechnung 4711 | " followed by at most 40 characters of the address text. The
            ' project number is appended next.
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        If Not nPROJEKT_BO Is Nothing Then
            nSubject = Trim(nSubject) & " | " & CStr(nPROJEKT_BO.PJprojektnr)
        End If
        ' Caps the title at 100 characters for both STtitel and GFbezeichnung; shorter titles are
        ' unchanged.
        nSubject = Left(nSubject, 100)
        nQuelle = syKonstanten.gDokPath & "\" & nVorlagedok

        ' A missing template stops the constructor after the message box, before any record id is
        ' drawn and before anything is copied or inserted.
        If syFunktionen.FileExists(nQuelle) = False Then
            MessageBox.Show("Vorlagedokument » " & nQuelle & " « nicht gefunden !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ''#############################################################################################################################################
        ''##########   AR-Abfragen Dokument anbinden
        ''#############################################################################################################################################

        nStoreid = A_BO.GetNewRecordID("ST")
        ' The store id is drawn first, then the GF number. Both go into CreateFileName together
        ' with the project, the type code, the subject and the template path.
        nGFnummer = A_BO.GetNewRecordID("GF")
        nFilename = syFunktionen.CreateFileName(nPROJEKT, nGFnummer, nStoreid, nDOKTYP, nSubject, nQuelle)
        ' The FileInfo is taken from the template, not from the copy; because FileCopy copies the
        ' file as is, its Length and Extension also describe the stored copy.
        Dim fi As New FileInfo(nQuelle)
        ' Ensures the folder "gFilePath\Projekt <nr>" exists before copying.
        ' Directory.CreateDirectory does nothing if the folder is already there.
        nPfad = Trim(syKonstanten.gFilePath & "\Projekt " & nPROJEKT)

        System.IO.Directory.CreateDirectory(nPfad)
        ' No separator is added between gFilePath and nFilename, so any leading separator and
        ' subfolder must come from the string CreateFileName returns.
        nPfad = syKonstanten.gFilePath & nFilename
        ' FileCopy throws if the copy fails; nothing is caught here, so the exception leaves the
        ' constructor before any row is written.
        FileCopy(nQuelle, nPfad)
        ''# DATEI IN ORD
        nSYSTORE.STstoreid = nStoreid
        nSYSTORE.SThnr = 1
        nSYSTORE.STtitel = nSubject
        nSYSTORE.STdatum = Now()
        nSYSTORE.STfilename = nFilename
        nSYSTORE.STfilesize = fi.Length
        ' Stores the extension without its dot; for example ".docx" becomes "docx".
        nSYSTORE.STfiletype = fi.Extension.Substring(1, Len(fi.Extension) - 1)
        ' If the SYSTORE insert reports failure, the constructor stops. The copied file stays in
        ' place, no GFALL row is written and the aa* fields keep their defaults.
        If nSYSTORE.Insert_SYSTORE(nSYSTORE) = False Then Exit Sub

        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFmvertragsnr = nREFNBR1
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = DateTime.Now
        nGFALL.GFsortierung = "0"
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        ' The file type is copied from the store row just written, so the GFALL row and the
        ' SYSTORE row carry the same type.
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        nGFALL.GFlink = nGFLink
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = nVorlagedok
        nGFALL.GFApgm = ""
        ' Ties this GFALL row to the SYSTORE row inserted above; GFAvorlage keeps the template
        ' name as the caller passed it.
        nGFALL.GFAstoreid = nStoreid
        nGFALL.GFAjournal = -1

        nGFALL.Insert_GFALL(nGFALL)
        ' One GFALL_VTL row is written for each positive address number. The same object is reused
        ' for the second insert, with all three fields set again before each call. GFVsort gets
        ' the full address text, while the subject got at most 40 characters of it.
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If
        If nADNR2 > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR2
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If


        ' The results are set only here, after every insert has been attempted. aaGfnrpos is
        ' always 1.
        aaVorlage = nQuelle
        aaDocument = nPfad
        aaDocumentOnly = nFilename

        aaStoreid = nStoreid
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
    End Sub
End Class
''' <summary>
''' Links a document that is already stored (given by store id) to a new GFALL entry; no file is
''' copied and no SYSTORE row is written.
''' </summary>
Public Class GFALL_verlinken_ER
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String


    ''' <summary>
    ''' nREFNBR1 goes into GFwvertragsnr and nREFNBR2 into GFerposnr. nStoreid names the existing
    ''' SYSTORE row, and nERerechnungsnr is added to the subject and stored as GFbemerkung.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long, ByVal nStoreid As Long, nAblagedok As String, nERerechnungsnr As String)
        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B.  Eingangsrechnung verlinken
        ''#############################################################################################################################################
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)
        ' For example, nREFNBR1 = 12 and nREFNBR2 = 3 give "Eingangsrechnung 12-3".
        Dim nSubject As String = "Eingangsrechnung " & nREFNBR1 & "-" & nREFNBR2
        If nADNR > 0 Then
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        ' The project number and the invoice number are appended only when an invoice number is
        ' given. Len of Nothing is 0 in VB, so Nothing also skips this step. Example:
        ' "Eingangsrechnung 12-3 | <address> | <projektnr> | RE-99".
        If Len(nERerechnungsnr) > 0 Then
            nSubject = Trim(nSubject) & " | " & nPROJEKT_BO.PJprojektnr & " | " & nERerechnungsnr
        End If
        nSubject = Left(nSubject, 100)
        ' Replaces the new object with the stored row, whose id, file name and type are reused
        ' below.
        nSYSTORE = nSYSTORE.Read_SYSTORE(nStoreid)
        Dim nAblageVorlage As String
        Dim nAblagePfad As String
        Dim nAblageStoreid As Long = nSYSTORE.STstoreid
        Dim nAblageFilename As String = nSYSTORE.STfilename
        ' Builds the full path the same way the template classes build their target path: the
        ' trimmed gFilePath followed directly by the stored file name.
        nAblagePfad = Trim(syKonstanten.gFilePath) & nAblageFilename

        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B. Eingangsrechnung verlinken
        ''#############################################################################################################################################
        Dim nGFnummer As Long = A_BO.GetNewRecordID("GF")
        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFwvertragsnr = nREFNBR1
        nGFALL.GFerposnr = nREFNBR2
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFbemerkung = nERerechnungsnr
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = DateTime.Now
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        nGFALL.GFsortierung = "0"
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        ' The link type "ER" and the GFAvorlage value "Dokument" are fixed here because no
        ' template is involved.
        nGFALL.GFlink = "ER"
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = "Dokument"
        nGFALL.GFApgm = ""
        ' References the existing store row instead of creating a new one, so the file on disk is
        ' shared, not duplicated.
        nGFALL.GFAstoreid = nAblageStoreid
        nGFALL.GFAjournal = -1
        nGFALL.Insert_GFALL(nGFALL)
        ' Only the one address is linked, and only when nADNR is positive.
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If

        aaVorlage = nAblageVorlage
        aaDocument = nAblagePfad
        aaDocumentOnly = nAblageFilename
        aaStoreid = nAblageStoreid
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1

    End Sub

End Class
''' <summary>
''' Records a defect or a special request as a GFALL entry without any file, linking up to three
''' addresses.
''' </summary>
Public Class GFALL_verlinken_MG
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String

    ''' <summary>
    ''' nTyp "S" marks a special request and any other value a defect. nGFnummer = 0 asks for a new
    ''' GF number, and nDatum becomes GFdatum unchanged. nREFNBR1 and nEINHEIT go into GFmangelId
    ''' and GFeinheitennr.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nEINHEIT As String, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nADNR3 As Long, ByVal nREFNBR1 As Long, ByVal nSubject As String, ByVal nText As String, ByVal nDatum As DateTime, ByVal nGFnummer As Long, ByVal nTyp As String)
        ''#############################################################################################################################################
        ''##########   Mängel und Sonderwünsche 
        ''#############################################################################################################################################
        Dim nCODE_POS As New CODE_POS
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        Dim nAR As New AR
        Dim nDOKVL As New DOKVL
        ' nDOKTYP is forced to "MG" whatever the caller passed.
        nDOKTYP = "MG"
        Dim nBezeichnung As String
        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid As Long
        Dim nGFnr As Long
        Dim nGFLink As String

        nGFLink = "MG"
        ' Cuts the subject to 90 characters before the prefix is added. The label is therefore at
        ' most 98 characters with "Mangel: " and 104 with "Sonderwunsch: ".
        If Len(nSubject) > 90 Then
            nSubject = nSubject.Substring(0, 90)
        End If
        ' The two tests cover every value: only "S" gives "Sonderwunsch", and every other value,
        ' including an empty one, gives "Mangel".
        If nTyp <> "S" Then
            nBezeichnung = "Mangel: " & nSubject

        End If
        If nTyp = "S" Then
            nBezeichnung = "Sonderwunsch: " & nSubject

        End If

        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)

        ''#############################################################################################################################################
        ''##########   Mangel in GFALL offen erfassen
        ''#############################################################################################################################################

        nGFnr = nGFnummer
        ' A nonzero caller number is written as it is; only 0 draws a new number from A_BO.
        If nGFnr = 0 Then
            nGFnr = A_BO.GetNewRecordID("GF")
        End If

        nGFALL.GFgfnummer = nGFnr
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFeinheitennr = nEINHEIT
        nGFALL.GFmangelId = nREFNBR1
        nGFALL.GFbezeichnung = nBezeichnung
        nGFALL.GFbemerkung = nText
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = nDatum
        nGFALL.GFsortierung = "0"
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        ' No store row is read or written in this class, so the file type comes from the freshly
        ' constructed SYSTORE object.
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        nGFALL.GFlink = nGFLink

        ' Unlike the file-based classes, no GFA* fields are set and the entry references no store
        ' id.
        nGFALL.Insert_GFALL(nGFALL)
        ' Up to three address links are written. Each one also sets GFVprojektnr, and each uses
        ' Insert_GFALL_VTL_nocheck instead of Insert_GFALL_VTL.
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVprojektnr = nGFALL.GFprojektnr
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL_nocheck(nGFALL_VTL)
        End If
        If nADNR2 > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVprojektnr = nGFALL.GFprojektnr
            nGFALL_VTL.GFVadnr = nADNR2
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
            nGFALL_VTL.Insert_GFALL_VTL_nocheck(nGFALL_VTL)
        End If
        If nADNR3 > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVprojektnr = nGFALL.GFprojektnr
            nGFALL_VTL.GFVadnr = nADNR3
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR3, False)
            nGFALL_VTL.Insert_GFALL_VTL_nocheck(nGFALL_VTL)
        End If

        ' There is no document, so the path fields are empty and the store id is 0. aaDocumentOnly
        ' is not assigned and stays Nothing.
        aaVorlage = ""
        aaDocument = ""
        aaStoreid = 0
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
        aaZusatzDokument = ""

    End Sub

End Class
''' <summary>
''' Creates a rental-contract document from a template, or one of its follow-up documents, and also
''' reports an optional additional document taken from the template's code entry.
''' </summary>
Public Class GFALL_verlinken_MV
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String

    ''' <summary>
    ''' nDOKTYP selects "MV", "MV1", "MVi" or "MV2". nVorlagedok, when not empty, overrides
    ''' whichever template was found. nGFdatum is optional and is used only when it is later than 1
    ''' Jan 2000.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nREFNBR1 As Long, ByVal nVorlagedok As String, Optional ByVal nGFdatum As DateTime = Nothing)

        Dim nSubject As String
        Dim nGFLink As String
        Dim nCODE_POS As New CODE_POS
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        Dim nDOKVL As New DOKVL

        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)


        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid As Long
        Dim nGFnummer As Long
        ' Each case sets the subject and the type code used for the file name. "MVi" is filed as
        ' "MV1" and "MV2" as "MV4".
        Select Case nDOKTYP
            Case "MV"
                nSubject = "Mietvertrag " & nREFNBR1
                nDOKTYP = "MV"
                nGFLink = "MV"

            Case "MV1"
                ' Template lookup order: first the code group "VORLAGEN_" followed by the
                ' project's PJland2, then the plain "VORLAGEN" group, and finally an empty
                ' CODE_POS so that later field reads do not fail.
                nCODE_POS = nCODE_POS.Lade_CODE_POS("VORLAGEN_" & nPROJEKT_BO.PJland2, "MV1")
                If nCODE_POS Is Nothing Then
                    nCODE_POS = New CODE_POS
                    nCODE_POS = nCODE_POS.Lade_CODE_POS("VORLAGEN", "MV1")
                End If
                If nCODE_POS Is Nothing Then
                    nCODE_POS = New CODE_POS
                End If
                ' A project-specific DOKVL file for area "MV1" replaces CTPtxt1 when it is not
                ' empty. Any exception here is swallowed, including the one raised when
                ' Read_DOKVL_Bereich yields Nothing, and the code-table template is kept.
                Try
                    Dim nDocfile As String = nDOKVL.Read_DOKVL_Bereich(nPROJEKT, "MV1").DVLfile
                    If Len(nDocfile) > 0 Then
                        nCODE_POS.CTPtxt1 = nDocfile
                    End If
                Catch

                End Try

                nSubject = "Mietzinsanpassung "
                nDOKTYP = "MV1"
            Case "MVi"
                ' Uses the caller's template directly, with no code-table lookup; CTPtxt3 and
                ' CTPtxt4 stay at the fresh object's values.
                nCODE_POS.CTPtxt1 = nVorlagedok
                nSubject = "Mietzinsanpassung Vermieter"
                nDOKTYP = "MV1"

            Case "MV2"
                ' Same two-step lookup as "MV1" but with no DOKVL override.
                nCODE_POS = nCODE_POS.Lade_CODE_POS("VORLAGEN_" & nPROJEKT_BO.PJland2, "MV2")
                If nCODE_POS Is Nothing Then
                    nCODE_POS = New CODE_POS
                    nCODE_POS = nCODE_POS.Lade_CODE_POS("VORLAGEN", "MV2")
                End If
                If nCODE_POS Is Nothing Then
                    nCODE_POS = New CODE_POS
                End If
                nSubject = "Jahresaufstellung Miete "
                nDOKTYP = "MV4"

        End Select
        If nADNR > 0 Then
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        If Not nPROJEKT_BO Is Nothing Then
            nSubject = Trim(nSubject) & " | " & CStr(nPROJEKT_BO.PJprojektnr)
        End If
        nSubject = Left(nSubject, 100)
        ' The source starts as CTPtxt1 and any non-empty nVorlagedok wins. For example, "MV1" with
        ' CTPtxt1 "mz.docx" and an empty nVorlagedok gives gDokPath\mz.docx. For "MV" the CODE_POS
        ' is untouched, so nVorlagedok decides.
        nQuelle = syKonstanten.gDokPath & "\" & nCODE_POS.CTPtxt1
        If Len(nVorlagedok) > 0 Then
            nQuelle = syKonstanten.gDokPath & "\" & nVorlagedok
        End If
        ' A missing template ends the constructor before any id is drawn or any file is copied.
        If syFunktionen.FileExists(nQuelle) = False Then
            MessageBox.Show("Vorlagedokument » " & nQuelle & " « nicht gefunden !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' From here on the steps match the invoice class: draw the ids, copy into the project
        ' folder, then insert the SYSTORE row and the GFALL row.
        nStoreid = A_BO.GetNewRecordID("ST")
        nGFnummer = A_BO.GetNewRecordID("GF")
        nFilename = syFunktionen.CreateFileName(nPROJEKT, nGFnummer, nStoreid, nDOKTYP, nSubject, nQuelle)
        Dim fi As New FileInfo(nQuelle)
        nPfad = Trim(syKonstanten.gFilePath & "\Projekt " & nPROJEKT)

        System.IO.Directory.CreateDirectory(nPfad)
        nPfad = syKonstanten.gFilePath & nFilename
        FileCopy(nQuelle, nPfad)
        ''# DATEI IN ORD
        nSYSTORE.STstoreid = nStoreid
        nSYSTORE.SThnr = 1
        nSYSTORE.STtitel = nSubject
        nSYSTORE.STdatum = Now()
        nSYSTORE.STfilename = nFilename
        nSYSTORE.STfilesize = fi.Length
        nSYSTORE.STfiletype = fi.Extension.Substring(1, Len(fi.Extension) - 1)
        ' A failed store insert stops the constructor here, leaving the copied file in place and
        ' no GFALL row.
        If nSYSTORE.Insert_SYSTORE(nSYSTORE) = False Then Exit Sub

        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFmvertragsnr = nREFNBR1
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFgfvorlagenr = -1
        ' The test uses the type code after the Select, so "MV1", "MVi" (now "MV1") and "MV2" (now
        ' "MV4") get -5, while "MV" keeps -1.
        If nDOKTYP <> "MV" Then
            nGFALL.GFgfvorlagenr = -5
        End If
        nGFALL.GFvbez = "Dokument"
        ' An omitted nGFdatum is Nothing, which for DateTime is 1/1/0001; it fails this test and
        ' today's date is used. Either way only the date part is stored, with no time of day.
        If nGFdatum > #1/1/2000# Then
            nGFALL.GFdatum = nGFdatum.Date
        Else
            nGFALL.GFdatum = Now.Date
        End If
        nGFALL.GFsortierung = "0"
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        nGFALL.GFlink = nGFLink
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = nVorlagedok
        nGFALL.GFApgm = ""
        nGFALL.GFAstoreid = nStoreid
        nGFALL.GFAjournal = -1

        nGFALL.Insert_GFALL(nGFALL)
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If
        If nADNR2 > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR2
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If


        aaVorlage = nQuelle
        aaDocument = nPfad
        aaDocumentOnly = nFilename

        aaStoreid = nStoreid
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
        ''############################################################################################################
        ''############    Zusatzdokumente anhängen  ##################################################################
        ''############################################################################################################
        aaZusatzDokument = nCODE_POS.CTPtxt3
        If Len(nCODE_POS.CTPtxt4) > 0 Then
            aaZusatzDokumentTitel = nCODE_POS.CTPtxt4
        Else
            aaZusatzDokumentTitel = nCODE_POS.CTPtxt3
        End If
    End Sub

End Class
''' <summary>
''' Links an already stored rental contract to a new GFALL entry; no file is copied and no SYSTORE
''' row is written.
''' </summary>
Public Class GFALL_verlinken_MV_ext
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String


    ''' <summary>
    ''' nREFNBR1 goes into GFmvertragsnr. nREFNBR2 only extends the subject and is not stored;
    ''' GFerposnr is always 0.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long, ByVal nStoreid As Long)
        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B  Mietvertrag verlinken
        ''#############################################################################################################################################
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)
        Dim nSubject As String
        ' For example, nREFNBR1 = 7 and nREFNBR2 = 2 give "Mietvertrag 7-2"; with nREFNBR2 = 0 the
        ' subject is just "Mietvertrag 7".
        nSubject = "Mietvertrag " & nREFNBR1
        If nREFNBR2 > 0 Then
            nSubject = nSubject & "-" & nREFNBR2
        End If
        If nADNR > 0 Then
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        ' The project number is appended here without the Nothing check that the template classes
        ' use.
        nSubject = Trim(nSubject) & " | " & nPROJEKT_BO.PJprojektnr
        nSubject = Left(nSubject, 100)
        nSYSTORE = nSYSTORE.Read_SYSTORE(nStoreid)
        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid1 As Long
        nStoreid1 = nSYSTORE.STstoreid
        nFilename = nSYSTORE.STfilename
        ' Full path of the stored file, built the same way as in the invoice-link class; it is
        ' returned as aaDocument.
        nQuelle = Trim(syKonstanten.gFilePath) & nFilename

        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B. Mietvertrag
        ''#############################################################################################################################################
        Dim nGFnummer As Long
        nGFnummer = A_BO.GetNewRecordID("GF")
        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFmvertragsnr = nREFNBR1
        nGFALL.GFerposnr = 0
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFbemerkung = ""
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = DateTime.Now
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        nGFALL.GFsortierung = "0"
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        ' The link type is fixed to "MV", matching what the template class sets for its "MV" case.
        nGFALL.GFlink = "MV"
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = "Dokument"
        nGFALL.GFApgm = ""
        nGFALL.GFAstoreid = nStoreid1
        nGFALL.GFAjournal = -1
        nGFALL.Insert_GFALL(nGFALL)
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If

        aaVorlage = nPfad
        aaDocument = nQuelle
        aaDocumentOnly = nFilename
        aaStoreid = nStoreid1
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
    End Sub

End Class
''' <summary>
''' Links an already stored work contract or addendum to a new GFALL entry by store id, using the
''' same steps as the rental-contract link class.
''' </summary>
Public Class GFALL_verlinken_WVNT_ext
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String


    ''' <summary>
    ''' nDOKTYP "WV" or "NT" chooses the subject prefix, and nREFNBR1 goes into GFwvertragsnr. Both
    ''' types are filed with GFlink "WV".
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long, ByVal nStoreid As Long)
        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B  Werkvertrag verlinken
        ''#############################################################################################################################################
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)
        Dim nSubject As String
        ' For example, "NT" with nREFNBR1 = 30 and nREFNBR2 = 1 gives "Werkvertrag-Nachtrag 30-1".
        If nDOKTYP = "WV" Then
            nSubject = "Werkvertrag " & nREFNBR1
        End If
        If nDOKTYP = "NT" Then
            nSubject = "Werkvertrag-Nachtrag " & nREFNBR1
        End If

        If nREFNBR2 > 0 Then
            nSubject = nSubject & "-" & nREFNBR2
        End If
        If nADNR > 0 Then
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        nSubject = Trim(nSubject) & " | " & nPROJEKT_BO.PJprojektnr
        nSubject = Left(nSubject, 100)
        ' Reads the existing store row; its id, file name and file type are reused for the link.
        nSYSTORE = nSYSTORE.Read_SYSTORE(nStoreid)
        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid1 As Long
        nStoreid1 = nSYSTORE.STstoreid
        nFilename = nSYSTORE.STfilename
        nQuelle = Trim(syKonstanten.gFilePath) & nFilename

        ''#############################################################################################################################################
        ''##########   Bestehende Dokumente verlinken z.B. Werkvertrag
        ''#############################################################################################################################################
        Dim nGFnummer As Long
        nGFnummer = A_BO.GetNewRecordID("GF")
        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFwvertragsnr = nREFNBR1
        nGFALL.GFerposnr = 0
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFbemerkung = ""
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = DateTime.Now
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        nGFALL.GFsortierung = "0"
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        ' The link type is "WV" for both document types, so addenda are listed under the same link
        ' type as the contract itself.
        nGFALL.GFlink = "WV"
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = "Dokument"
        nGFALL.GFApgm = ""
        nGFALL.GFAstoreid = nStoreid1
        nGFALL.GFAjournal = -1
        nGFALL.Insert_GFALL(nGFALL)
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If

        aaVorlage = nPfad
        aaDocument = nQuelle
        aaDocumentOnly = nFilename
        aaStoreid = nStoreid1
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
    End Sub

End Class
''' <summary>
''' Creates a contract addendum from a template file, following the same steps as the invoice class:
''' copy, then SYSTORE row, then GFALL row, then address links.
''' </summary>
Public Class GFALL_verlinken_NT
    Public aaStoreid As Long
    Public aaGfnummer As Long
    Public aaGfnrpos As Long
    Public aaDocument As String
    Public aaZusatzDokument As String
    Public aaZusatzDokumentTitel As String
    Public aaDocumentOnly As String
    Public aaVorlage As String


    ''' <summary>
    ''' Only nDOKTYP "NT" sets a subject and a link type. nREFNBR1 goes into GFwvertragsnr and
    ''' nREFNBR2 only into the subject.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long, ByVal nVorlagedok As String)
        ''#############################################################################################################################################
        ''##########   Projekt-NT-Abfragen Dokument anbinden
        ''#############################################################################################################################################
        Dim nSYSTORE As New SYSTORE
        Dim nGFALL As New GFALL
        Dim nGFALL_VTL As New GFALL_VTL
        Dim nPROJEKT_BO As New PROJEKT
        nPROJEKT_BO = nPROJEKT_BO.Read_PROJEKT(nPROJEKT)
        Dim nSubject As String
        Dim nPfad As String
        Dim nQuelle As String
        Dim nFilename As String
        Dim nStoreid As Long
        Dim nGFnummer As Long
        Dim nGFLink As String

        Select Case nDOKTYP
            Case "NT"
                ' For example, nREFNBR1 = 30 and nREFNBR2 = 2 give "Nachtrag 30-2". The file-name
                ' type code stays "NT", while GFlink is "WV".
                nSubject = "Nachtrag " & nREFNBR1 & "-" & nREFNBR2
                nDOKTYP = "NT"
                nGFLink = "WV"
        End Select
        If nADNR > 0 Then
            nSubject = Trim(nSubject) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        If Not nPROJEKT_BO Is Nothing Then
            nSubject = Trim(nSubject) & " | " & nPROJEKT_BO.PJprojektnr
        End If
        nSubject = Left(nSubject, 100)
        nQuelle = syKonstanten.gDokPath & "\" & nVorlagedok

        ' A missing template stops the constructor before any id is drawn or any file is written.
        If syFunktionen.FileExists(nQuelle) = False Then
            MessageBox.Show("Vorlagedokument » " & nQuelle & " « nicht gefunden !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ''#############################################################################################################################################
        ''##########   Projekt-NT-Abfragen Dokument anbinden
        ''#############################################################################################################################################

        nStoreid = A_BO.GetNewRecordID("ST")
        nGFnummer = A_BO.GetNewRecordID("GF")
        nFilename = syFunktionen.CreateFileName(nPROJEKT, nGFnummer, nStoreid, nDOKTYP, nSubject, nQuelle)
        Dim fi As New FileInfo(nQuelle)
        nPfad = Trim(syKonstanten.gFilePath & "\Projekt " & nPROJEKT)

        System.IO.Directory.CreateDirectory(nPfad)
        nPfad = syKonstanten.gFilePath & nFilename
        ' The copy lands at gFilePath followed directly by the generated name, after the project
        ' folder has been created.
        FileCopy(nQuelle, nPfad)
        ''# DATEI IN ORD
        nSYSTORE.STstoreid = nStoreid
        nSYSTORE.SThnr = 1
        nSYSTORE.STtitel = nSubject
        nSYSTORE.STdatum = Now()
        nSYSTORE.STfilename = nFilename
        nSYSTORE.STfilesize = fi.Length
        nSYSTORE.STfiletype = fi.Extension.Substring(1, Len(fi.Extension) - 1)
        ' A failed store insert stops the constructor here; the copied file stays in place and no
        ' GFALL row or address link is written.
        If nSYSTORE.Insert_SYSTORE(nSYSTORE) = False Then Exit Sub

        nGFALL.GFgfnummer = nGFnummer
        nGFALL.GFprojektnr = nPROJEKT
        nGFALL.GFwvertragsnr = nREFNBR1
        nGFALL.GFbezeichnung = nSubject
        nGFALL.GFgfvorlagenr = -1
        nGFALL.GFvbez = "Dokument"
        nGFALL.GFdatum = DateTime.Now
        nGFALL.GFsortierung = "0"
        nGFALL.GFkategorie = "0"
        nGFALL.GFklasse = "0"
        nGFALL.GFfiletype = nSYSTORE.STfiletype
        nGFALL.GFlink = nGFLink
        nGFALL.GFAart = "E"
        nGFALL.GFAvorlage = nVorlagedok
        nGFALL.GFApgm = ""
        nGFALL.GFAstoreid = nStoreid
        nGFALL.GFAjournal = -1

        nGFALL.Insert_GFALL(nGFALL)
        ' Up to two address links are written, each only when its number is positive, using the
        ' checking insert.
        If nADNR > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If
        If nADNR2 > 0 Then
            nGFALL_VTL.GFVgfnummer = nGFALL.GFgfnummer
            nGFALL_VTL.GFVadnr = nADNR2
            nGFALL_VTL.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
            nGFALL_VTL.Insert_GFALL_VTL(nGFALL_VTL)
        End If


        ' The results match the invoice class: template path, target path, bare file name, new
        ' store id, new GF number, and position 1.
        aaVorlage = nQuelle
        aaDocument = nPfad
        aaDocumentOnly = nFilename

        aaStoreid = nStoreid
        aaGfnummer = nGFALL.GFgfnummer
        aaGfnrpos = 1
    End Sub
End Class
