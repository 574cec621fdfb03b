' Creates document entries for a project from Word-style templates or from an existing store
' entry. Most paths copy a template from gDokPath under a name built by
' syFunktionen.CreateFileName. They then insert a SYSTORE row, a GFALL row pointing to it through
' GFAstoreid, and up to two GFALL_VTL address links, and report paths and ids through the public
' fields. The order is fixed: ids from A_BO, file copy, store insert, then GFALL and address links
' only if the store insert succeeded. When a constructor shows a message box and leaves early, the
' fields keep their defaults (0 or Nothing).
Imports System.IO
Imports System.Windows.Forms
Imports GCON
Imports GCON.syKonstanten

''' <summary>
''' Works as a result holder: each constructor does all its work at once, and the caller then reads
''' the aa fields.
''' </summary>
Public Class GFALL_verlinken

    ''' <summary>
    ''' Store id of the document: newly drawn in the template constructors, taken from the given
    ''' SYSTORE row in the incoming-invoice constructor, 0 for the temp-only copy.
    ''' </summary>
    Public aaStoreid As Long
    ''' <summary>
    ''' GFALL number of the new link record, or 0 when only a temp copy was made.
    ''' </summary>
    Public aaGfnummer As Long
    ''' <summary>
    ''' Set to 1 whenever a GFALL record was written and to 0 for the temp-only copy.
    ''' </summary>
    Public aaGfnrpos As Long
    ''' <summary>
    ''' Full path of the file to open: gFilePath plus the generated name, or the temp copy path.
    ''' </summary>
    Public aaDocument As String
    ''' <summary>
    ''' Additional document name from CTPtxt3 of the code-table entry; set only by the two
    ''' code-table constructors.
    ''' </summary>
    Public aaZusatzDokument As String
    ''' <summary>
    ''' Title for the additional document: CTPtxt4 when it is non-empty, otherwise the CTPtxt3 name
    ''' itself.
    ''' </summary>
    Public aaZusatzDokumentTitel As String
    ''' <summary>
    ''' The generated name without gFilePath, identical to what is saved in STfilename; the
    ''' temp-only constructor leaves it unset.
    ''' </summary>
    Public aaDocumentOnly As String
    ''' <summary>
    ''' Full path of the template that was copied.
    ''' </summary>
    Public aaVorlage As String

#Region "Verknüpfung Dokumentvorlagen"

    ''' <summary>
    ''' Copies the template file named by nVorlagedok and registers it for a work contract (WV) or a
    ''' special-request invoice or credit note (SFR, SFG). Each GoTo lands on the label that
    ''' directly follows the Select, so control reaches the shared tail there. nADNR and nADNR2 each
    ''' give an address link when greater than 0.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nREFNBR1 As Long, ByVal nVorlagedok As String)
        Dim sto_BO As New SYSTORE
        Dim gfa_BO As New GFALL
        Dim gfv_BO As New GFALL_VTL
        Dim prj_BO As New PROJEKT
        ' The project may come back as Nothing; the description step checks for that before
        ' appending the project number.
        prj_BO = prj_BO.Read_PROJEKT(nPROJEKT)

        Dim nBez As String
        Dim nName As String
        Dim nLink As String

        Select Case nDOKTYP
            Case "WV" 'Werkvertrag
                nBez = "Werkvertrag " & CStr(nREFNBR1)
                nDOKTYP = "WV"
                nLink = "WV"
                GoTo Abarbeiten

            ' Both types are stored under document type AR with reference 0, so GFwvertragsnr ends
            ' up 0 and GFlink empty; only the description tells invoice and credit note apart.
            Case "SFR", "SFG" ' SFR = Sonderwunsch Forderungstyp Rechnung
                If nDOKTYP = "SFR" Then
                    nBez = "Rechnung " & CStr(nREFNBR1)
                End If
                If nDOKTYP = "SFG" Then
                    nBez = "Gutschrift " & CStr(nREFNBR1)
                End If
                nDOKTYP = "AR"
                nREFNBR1 = 0
                nLink = ""
                GoTo Abarbeiten
        End Select

Abarbeiten:
        ' The description grows as prefix, address text and project number, separated by " | ".
        ' The address text is cut to 40 characters here but stored in full in GFVsort.
        If nADNR > 0 Then
            nBez = Trim(nBez) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        If Not prj_BO Is Nothing Then
            nBez = Trim(nBez) & " | " & prj_BO.PJprojektnr
        End If
        ' Caps the description at 100 characters. Example: "Werkvertrag 123" (15) + " | " + 40
        ' address characters + " | " = 61 characters, so a project number of up to 39 characters
        ' still fits; anything beyond is cut from the end.
        nBez = Left(nBez, 100)

        ' nVorlagedok is relative to gDokPath; the same relative value is saved later in
        ' GFAvorlage.
        nName = gDokPath & "\" & nVorlagedok
        ' A missing template stops here, before any id is drawn or file written, so no records
        ' exist and the fields stay empty.
        If Not syFunktionen.FileExists(nName) Then
            MessageBox.Show("Vorlagedokument » " & nName & " « nicht gefunden !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim nNEWStoreID As Long
            Dim nNEWGfnummer As Long
            ' Both new ids go into CreateFileName together with project, type code, description
            ' and template path. Its result is appended directly to gFilePath and saved as
            ' STfilename, so it is a path relative to gFilePath.
            nNEWStoreID = A_BO.GetNewRecordID("ST")
            nNEWGfnummer = A_BO.GetNewRecordID("GF")

            Dim nDOKUMENT As String
            nDOKUMENT = syFunktionen.CreateFileName(nPROJEKT, nNEWGfnummer, nNEWStoreID, nDOKTYP, nBez, nName)

            ' Size and extension are read from the template, not from the copy; they match because
            ' the copy is byte for byte.
            Dim fil As New FileInfo(nName)
            Dim nNewName As String
            Dim strSubFolder As String

            ' Check if the subfolder "Projekt <projekt>" exists
            strSubFolder = Trim(gFilePath & "\Projekt " & nPROJEKT)
            ' If subfolder does not exists, then create it
            Directory.CreateDirectory(strSubFolder)
            ' Set the new filename based on subfolder and new document name
            nNewName = gFilePath & nDOKUMENT

            ' The copy happens before any database insert; if the store insert below fails, the
            ' copied file stays on disk without a matching record.
            FileCopy(nName, nNewName)

            sto_BO.STstoreid = nNEWStoreID
            sto_BO.SThnr = 1
            sto_BO.STtitel = nBez
            sto_BO.STdatum = Now
            sto_BO.STfilename = nDOKUMENT
            sto_BO.STfilesize = fil.Length
            ' Drops the leading dot, e.g. ".docx" (length 5) gives Substring(1, 4) = "docx". A
            ' template without an extension has an empty Extension, and Substring(1, -1) then
            ' throws ArgumentOutOfRangeException.
            sto_BO.STfiletype = fil.Extension.Substring(1, Len(fil.Extension) - 1)

            ' A failed store insert ends the constructor before GFALL is written, so the fields
            ' are not set either.
            If Not sto_BO.Insert_SYSTORE(sto_BO) Then Return

            gfa_BO.GFgfnummer = nNEWGfnummer
            gfa_BO.GFprojektnr = nPROJEKT
            gfa_BO.GFwvertragsnr = nREFNBR1
            gfa_BO.GFbezeichnung = nBez
            ' Fixed at -1 here; the code-table constructor uses -5 for the DZ and RS types
            ' instead.
            gfa_BO.GFgfvorlagenr = -1
            gfa_BO.GFvbez = "Dokument"
            gfa_BO.GFdatum = System.DateTime.Now()
            gfa_BO.GFsortierung = "0"
            gfa_BO.GFkategorie = "0"
            gfa_BO.GFklasse = "0"
            gfa_BO.GFfiletype = sto_BO.STfiletype

            ' "WV" for work contracts and empty for the SFR/SFG branch.
            gfa_BO.GFlink = nLink
            gfa_BO.GFAart = "E"
            gfa_BO.GFAvorlage = nVorlagedok
            gfa_BO.GFApgm = ""
            ' Ties the GFALL row to the SYSTORE row just inserted.
            gfa_BO.GFAstoreid = nNEWStoreID

            gfa_BO.GFAjournal = -1
            gfa_BO.Insert_GFALL(gfa_BO)
            ' The same GFALL_VTL object serves both address links; every field is reassigned
            ' before the second insert, so the second row does not carry values from the first.
            If nADNR > 0 Then
                gfv_BO.GFVgfnummer = gfa_BO.GFgfnummer
                gfv_BO.GFVadnr = nADNR
                gfv_BO.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
                gfv_BO.Insert_GFALL_VTL(gfv_BO)
            End If
            If nADNR2 > 0 Then
                gfv_BO.GFVgfnummer = gfa_BO.GFgfnummer
                gfv_BO.GFVadnr = nADNR2
                gfv_BO.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
                gfv_BO.Insert_GFALL_VTL(gfv_BO)
            End If

            ' These fields are set only on the successful path.
            Me.aaVorlage = nName
            Me.aaDocument = nNewName
            Me.aaDocumentOnly = nDOKUMENT
            Me.aaStoreid = nNEWStoreID
            Me.aaGfnummer = gfa_BO.GFgfnummer
            Me.aaGfnrpos = 1
        End If
    End Sub

    ''' <summary>
    ''' Links an already stored file, read from SYSTORE by nStoreid, as an incoming invoice. No file
    ''' is copied and no store id is drawn; only a new GFALL number is created. nREFNBR1 and
    ''' nREFNBR2 form the description, e.g. 120 and 3 give "Eingangsrechnung 120-3".
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long, ByVal nStoreid As Long, ByVal nAblagedok As String)

        Dim sto_BO As New SYSTORE
        Dim gfa_BO As New GFALL
        Dim gfv_BO As New GFALL_VTL
        Dim prj_BO As New PROJEKT
        prj_BO = prj_BO.Read_PROJEKT(nPROJEKT)

        Dim nBez As String = "Eingangsrechnung " & CStr(nREFNBR1) & "-" & CStr(nREFNBR2)
        If nADNR > 0 Then
            nBez = Trim(nBez) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        nBez = Trim(nBez) & " | " & prj_BO.PJprojektnr
        nBez = Left(nBez, 100)

        sto_BO = sto_BO.Read_SYSTORE(nStoreid)
        Dim nName As String
        Dim nPfad As String
        Dim nDokument As String

        ' The existing store id is reused, so the new GFALL row points at the file the caller
        ' passed in.
        Dim nNEWStoreID As Long = sto_BO.STstoreid
        nDokument = sto_BO.STfilename
        nPfad = Trim(gFilePath) & nDokument
        Dim nNEWGfnummer As Long = A_BO.GetNewRecordID("GF")

        gfa_BO.GFgfnummer = nNEWGfnummer
        gfa_BO.GFprojektnr = nPROJEKT
        ' The first reference goes to GFwvertragsnr and the second to GFerposnr, the same mapping
        ' the code-table constructor uses for payment-release (ZF) documents.
        gfa_BO.GFwvertragsnr = nREFNBR1
        gfa_BO.GFerposnr = nREFNBR2
        gfa_BO.GFbezeichnung = nBez
        gfa_BO.GFgfvorlagenr = -1
        gfa_BO.GFvbez = "Dokument"
        gfa_BO.GFdatum = System.DateTime.Now()
        gfa_BO.GFkategorie = "0"
        gfa_BO.GFklasse = "0"
        gfa_BO.GFsortierung = "0"
        gfa_BO.GFfiletype = sto_BO.STfiletype

        ' Link "ER" is the same value the payment-release types use.
        gfa_BO.GFlink = "ER"
        gfa_BO.GFAart = "E"

        ' No template is involved, so the literal "Dokument" stands in the template column.
        gfa_BO.GFAvorlage = "Dokument"
        gfa_BO.GFApgm = ""
        gfa_BO.GFAstoreid = nNEWStoreID

        gfa_BO.GFAjournal = -1
        gfa_BO.Insert_GFALL(gfa_BO)
        If nADNR > 0 Then
            gfv_BO.GFVgfnummer = gfa_BO.GFgfnummer
            gfv_BO.GFVadnr = nADNR
            gfv_BO.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            gfv_BO.Insert_GFALL_VTL(gfv_BO)
        End If
        Me.aaVorlage = nName
        ' Points at the existing stored file under gFilePath rather than at a new copy.
        Me.aaDocument = nPfad
        Me.aaDocumentOnly = nDokument
        Me.aaStoreid = nNEWStoreID
        Me.aaGfnummer = gfa_BO.GFgfnummer
        Me.aaGfnrpos = 1

    End Sub

#End Region

#Region "Verknüpfung Codetabellen"
    ''' <summary>
    ''' Resolves the template name into code_BO.CTPtxt1 by one of three routes: a DOKVL record
    ''' chosen by number (KK, KI, SW, RES); the VORLAGEN table, optionally overridden by a project
    ''' field or a DOKVL area entry; or the general VORLAGEN entry keyed by the type code itself.
    ''' After that a shared tail validates, copies, inserts and reports results. Many branches
    ''' rewrite nDOKTYP to a normalized code and clear reference numbers, which changes what lands
    ''' in GFkvertragsnr and GFwvertragsnr.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long, ByVal nADNR As Long, ByVal nADNR2 As Long, ByVal nREFNBR1 As Long, ByVal nREFNBR2 As Long)
        Dim code_BO As New CODE_POS
        Dim sto_BO As New SYSTORE
        Dim gfa_BO As New GFALL
        Dim gfv_BO As New GFALL_VTL
        Dim prj_BO As New PROJEKT
        ' Used only by the MP branch to read the sign of the amount.
        Dim ar_BO As New AR
        Dim dokvl_BO As New DOKVL
        prj_BO = prj_BO.Read_PROJEKT(nPROJEKT)

        Dim nBez As String
        Dim nName As String
        Dim nLink As String

        Select Case nDOKTYP
            ' The template name comes from the project's DOKVL record numbered nREFNBR2. Any
            ' exception from that read or from reading DVLfile shows a message and ends the
            ' constructor before anything is written. nREFNBR2 is then cleared, so only nREFNBR1
            ' reaches GFkvertragsnr.
            Case "KK" ' Kaufvertrag aus Kaufkonto (Versand aktivieren)
                Try
                    code_BO.CTPtxt1 = dokvl_BO.Read_DOKVL(nPROJEKT, nREFNBR2).DVLfile
                Catch ex As Exception
                    MsgBox("Dokumentvorlage " & CStr(nREFNBR2) & " nicht gefunden.", , "GFALL_verlinken")
                    Exit Sub
                End Try
                nBez = "Kaufvertrag " & CStr(nREFNBR1)
                nREFNBR2 = 0
                nDOKTYP = "KV"
                nLink = "KV"
            ' Same lookup as KK; only the description differs.
            Case "KI" ' Kaufvertrag aus Inventarkonto (Versand direkt an Kunde)
                Try
                    code_BO.CTPtxt1 = dokvl_BO.Read_DOKVL(nPROJEKT, nREFNBR2).DVLfile
                Catch ex As Exception
                    MsgBox("Dokumentvorlage " & CStr(nREFNBR2) & " nicht gefunden.", , "GFALL_verlinken")
                    Exit Sub
                End Try
                nBez = "Kaufvertrag (Anleger) " & CStr(nREFNBR1)
                nREFNBR2 = 0
                nDOKTYP = "KV"
                nLink = "KV"
            ' Stored under type code SW, but with link "KV" like the purchase-contract types.
            Case "SW" 'Sonderwunsch
                Try
                    code_BO.CTPtxt1 = dokvl_BO.Read_DOKVL(nPROJEKT, nREFNBR2).DVLfile
                Catch ex As Exception
                    MsgBox("Dokumentvorlage " & CStr(nREFNBR2) & " nicht gefunden.", , "GFALL_verlinken")
                    Exit Sub
                End Try
                nBez = "Sonderwunsch/Zusatzauftrag " & CStr(nREFNBR1)
                nREFNBR2 = 0
                nDOKTYP = "SW"
                nLink = "KV"
            ' Looks first in the table VORLAGEN_ followed by the project's PJland2, then in the
            ' general VORLAGEN table, and finally uses an empty CODE_POS so the later empty-name
            ' check reports it. A non-empty PJdokRE2 on the project overrides whatever the table
            ' gave. The type code stays IR.
            Case "IR" 'Invoice-Rechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE2")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE2")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE2.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE2
                End If
                nBez = "Rechnungsbeleg " & CStr(nREFNBR1)
                nREFNBR1 = 0
            ' Same lookup pattern with key RE0 and project override PJdokRE0; the type code stays
            ' AZ or AG as passed.
            Case "AZ", "AG" 'Anzahlung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE0")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE0")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE0.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE0
                End If
                nBez = "Anzahlung " & CStr(nREFNBR1)
                nREFNBR1 = 0
            ' Key RE1 with override PJdokRE1; both spellings are saved as type ZA.
            Case "ZA", "ZAn" 'Zahlungsanforderung (Rapportrechnung)
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE1")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE1")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE1.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE1
                End If
                nBez = "Zahlungsanforderung " & CStr(nREFNBR1)
                nDOKTYP = "ZA"
                nREFNBR1 = 0
            ' nREFNBR2 chooses key RS1 (value 1) or RS2 (value 2). There is no project override
            ' here. For any other value, code_BO stays the instance created at the top, which no
            ' lookup has filled.
            Case "ZAs" 'Zahlungsanforderung Schlussrechnung
                If nREFNBR2 = 1 Then 'Rechnung für Sicherheitseinbehalt
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RS1")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RS1")
                    End If
                End If
                If nREFNBR2 = 2 Then ' Rechnung für restliche Vergütung
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RS2")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RS2")
                    End If
                End If

                nBez = "Zahlungsanforderung (Schlussrechnung) " & CStr(nREFNBR1)
                nDOKTYP = "ZA"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Key RE7 with override PJdokRE7.
            Case "ZAb" 'Abruf-Bankgarantie (Codetabelle RE7)
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE7")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE7")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE7.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE7
                End If
                nBez = "Abruf Bankgarantie " & CStr(nREFNBR1)
                nDOKTYP = "ZA"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Uses the same RE7 entry as ZAb but takes the template from its CTPtxt6 column, with
            ' no project override.
            Case "ZAth" 'Abruf Treuhandzahlung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE7")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE7")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                code_BO.CTPtxt1 = code_BO.CTPtxt6

                nBez = "Abruf Treuhandzahlung " & CStr(nREFNBR1)
                nDOKTYP = "ZA"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Key RZ1; a non-empty DVLfile from the project's DOKVL area "RZ1" replaces the table
            ' value. Exceptions there are swallowed, so the table value (or the empty name)
            ' remains.
            Case "GR" 'Rechnung Gebührenrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ1")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ1")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ1").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try
                nBez = "Rechnung Gebühren " & CStr(nREFNBR1)
                nDOKTYP = "GR"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Incoming TRV (key RZ2) is saved as type TR, while incoming TR takes the RE5 branch
            ' below; the two differ in template and description.
            Case "TRV" 'Teilrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ2")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ2")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ2").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try
                nBez = "Teilrechnung " & CStr(nREFNBR1)
                nDOKTYP = "TR"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Incoming SRV (key RZ3) is saved as type SR, while incoming SR takes the RE6 branch.
            Case "SRV" 'Schlussrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ3")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ3")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ3").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try

                nBez = "Schlussrechnung " & CStr(nREFNBR1)
                nDOKTYP = "SR"
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Reads the AR record numbered nREFNBR1 to choose the template. A gross amount above
            ' 0, e.g. 250, picks RE3 and "Mehrpreisrechnung"; 0 or -250 picks RE4 and
            ' "Gutschrift". The number goes into the description before both references are
            ' cleared.
            Case "MP" ' Mehrpreisrechnung bzw. Gutschrift
                ar_BO = ar_BO.Read_AR(nREFNBR1)
                If ar_BO.ARKbrutto > 0 Then
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE3")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE3")
                    End If
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                    End If
                    If prj_BO.PJdokRE3.Length > 0 Then
                        code_BO.CTPtxt1 = prj_BO.PJdokRE3
                    End If
                    nBez = "Mehrpreisrechnung " & CStr(nREFNBR1)
                Else
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE4")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE4")
                    End If
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                    End If

                    If prj_BO.PJdokRE4.Length > 0 Then
                        code_BO.CTPtxt1 = prj_BO.PJdokRE4
                    End If

                    nBez = "Gutschrift " & CStr(nREFNBR1)
                End If
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' ZFSR tries key ZF2 and ZFGK tries key ZF3, each with a DOKVL area override. Both
            ' references are kept, and at insert time the ZF type maps them to GFwvertragsnr and
            ' GFerposnr. Example: ZFTR with 88 and 2 gives "Zahlungsfreigabe 88-2 | TR".
            Case "ZFER", "ZFTR", "ZFSR", "ZFGK" 'Zahlungsfreigabe
                If nDOKTYP = "ZFSR" Then '"ZF2;"
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "ZF2")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "ZF2")
                    End If
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                    End If
                    Try
                        Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "ZF2").DVLfile
                        If Len(nF) > 0 Then
                            code_BO.CTPtxt1 = nF
                        End If
                    Catch ex As Exception

                    End Try

                End If
                If nDOKTYP = "ZFGK" Then '"ZF3;"
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "ZF3")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "ZF3")
                    End If
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                    End If
                    Try
                        Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "ZF3").DVLfile
                        If Len(nF) > 0 Then
                            code_BO.CTPtxt1 = nF
                        End If
                    Catch ex As Exception

                    End Try

                End If
                '"sonst: ZF1;"
                If (nDOKTYP <> "ZFSR" And nDOKTYP <> "ZFGK") Or Len(code_BO.CTPtxt1) = 0 Then

                    ' Reached for ZFER and ZFTR, and for ZFSR or ZFGK when the specific lookup
                    ' left CTPtxt1 empty. The ZF1 lookup replaces code_BO entirely, and
                    ' PJzfdokument overrides it when non-empty.
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "ZF1")
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                        code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "ZF1")
                    End If
                    If code_BO Is Nothing Then
                        code_BO = New CODE_POS
                    End If
                    If prj_BO.PJzfdokument.Length > 0 Then
                        code_BO.CTPtxt1 = prj_BO.PJzfdokument
                    End If
                End If
                nBez = "Zahlungsfreigabe " & CStr(nREFNBR1) & "-" & CStr(nREFNBR2)
                If nDOKTYP = "ZFTR" Then
                    nBez = nBez & " | TR"
                End If
                If nDOKTYP = "ZFSR" Then
                    nBez = nBez & " | SR"
                End If
                nDOKTYP = "ZF"
                nLink = "ER"
            ' Key RE5 with override PJdokRE5; the type code stays TR or TRE.
            Case "TR", "TRE" 'Teilrechnung Projekterlöse (General Unternehmer)
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE5")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE5")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE5.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE5
                End If

                nBez = "GU Teilrechnung " & CStr(nREFNBR1)
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' Key RE6 with override PJdokRE6.
            Case "SR" 'Schlussrechnung Projekterlöse
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE6")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE6")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE6.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE6
                End If

                nBez = "GU Schlussrechnung " & CStr(nREFNBR1)
                nREFNBR1 = 0
                nREFNBR2 = 0
            ' DOKVL lookup by nREFNBR2 like KK. The description carries no number, and nREFNBR1 is
            ' kept for GFkvertragsnr.
            Case "RES" ' Reservierung
                Try
                    code_BO.CTPtxt1 = dokvl_BO.Read_DOKVL(nPROJEKT, nREFNBR2).DVLfile
                Catch ex As Exception
                    MsgBox("Dokumentvorlage " & CStr(nREFNBR2) & " nicht gefunden.", , "GFALL_verlinken")
                    Exit Sub
                End Try
                nDOKTYP = "RS"
                nBez = "Reservierung"
                nREFNBR2 = 0
            ' The incoming type code is itself the key in the general VORLAGEN table. The
            ' description is built from CTPtxt2 plus nREFNBR1, and the document is saved as type
            ' DZ.
            Case Else 'Codetabelle VORLAGEN
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN", nDOKTYP)
                If Not code_BO Is Nothing Then nBez = code_BO.CTPtxt2 & " " & CStr(nREFNBR1)
                nDOKTYP = "DZ"
                nREFNBR1 = 0
                nREFNBR2 = 0
        End Select
        ' Builds the same description layout as the first constructor: prefix, 40 characters of
        ' address, project number, capped at 100 characters.
        If nADNR > 0 Then
            nBez = Trim(nBez) & " | " & Left(ADRESSE.GetF_ADsube(nADNR, False), 40)
        End If
        If Not prj_BO Is Nothing Then
            nBez = Trim(nBez) & " | " & prj_BO.PJprojektnr
        End If

        nBez = Left(nBez, 100)
        ' A lookup without an empty fallback (ZAs and the general VORLAGEN case) leaves code_BO
        ' Nothing when neither table has the entry.
        If (code_BO Is Nothing) Then
            MessageBox.Show("Vorlagedokument für » " & nBez & " « nicht gefunden !", "Codetabelle VORLAGEN", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' A table entry without a template name, or an empty fallback instance, stops here with
        ' nothing written.
        If code_BO.CTPtxt1 = "" Then
            MessageBox.Show("Vorlagedokument für » " & nBez & " « nicht gefunden !", "Projektstammdaten / Codetabelle VORLAGEN", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Template names are relative to gDokPath, whichever route supplied them.
        nName = gDokPath & "\" & code_BO.CTPtxt1
        If Not syFunktionen.FileExists(nName) Then
            MessageBox.Show("Vorlagedokument » " & nName & " « nicht gefunden !", "Projektstammdaten / Codetabelle VORLAGEN", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim nNEWStoreID As Long
        Dim nNEWGfnummer As Long
        nNEWGfnummer = A_BO.GetNewRecordID("GF")
        nNEWStoreID = A_BO.GetNewRecordID("ST")

        Dim nDOKUMENT As String
        ' Receives the normalized type code, so all payment-request variants produce files under
        ' the same type ZA.
        nDOKUMENT = syFunktionen.CreateFileName(nPROJEKT, nNEWGfnummer, nNEWStoreID, nDOKTYP, nBez, nName)

        Dim fil As New FileInfo(nName)
        Dim nNewName As String
        Dim strSubFolder As String

        ' Check if the subfolder "Projekt <projekt>" exists
        strSubFolder = Trim(gFilePath & "\Projekt " & nPROJEKT)
        ' If subfolder does not exists, then create it
        Directory.CreateDirectory(strSubFolder)
        ' Set the new filename based on subfolder and new document name
        nNewName = gFilePath & nDOKUMENT

        FileCopy(nName, nNewName)

        sto_BO.STstoreid = nNEWStoreID
        sto_BO.SThnr = 1
        sto_BO.STtitel = nBez
        sto_BO.STdatum = Now
        sto_BO.STfilename = nDOKUMENT
        sto_BO.STfilesize = fil.Length
        ' Same extension handling as in the first constructor, including the failure on a template
        ' without an extension.
        sto_BO.STfiletype = fil.Extension.Substring(1, Len(fil.Extension) - 1)

        If Not sto_BO.Insert_SYSTORE(sto_BO) Then Return

        gfa_BO.GFgfnummer = nNEWGfnummer
        gfa_BO.GFprojektnr = nPROJEKT
        ' Example: KK with nREFNBR1 = 15 saves GFkvertragsnr 15 and GFwvertragsnr 0, because
        ' nREFNBR2 was cleared. IR, AZ and the other invoice branches clear nREFNBR1, so both end
        ' up 0.
        If nDOKTYP <> "ZF" Then
            gfa_BO.GFkvertragsnr = nREFNBR1
            gfa_BO.GFwvertragsnr = nREFNBR2
        Else
            gfa_BO.GFkvertragsnr = 0
            gfa_BO.GFwvertragsnr = nREFNBR1
            gfa_BO.GFerposnr = nREFNBR2
        End If
        gfa_BO.GFbezeichnung = nBez
        gfa_BO.GFgfvorlagenr = -1
        ' Documents from the general VORLAGEN entry (DZ) and reservations (RS) get -5; all others
        ' keep -1.
        If nDOKTYP = "DZ" Then
            gfa_BO.GFgfvorlagenr = -5
        End If
        If nDOKTYP = "RS" Then
            gfa_BO.GFgfvorlagenr = -5
        End If
        gfa_BO.GFvbez = "Dokument"
        gfa_BO.GFdatum = System.DateTime.Now()
        gfa_BO.GFsortierung = "0"
        gfa_BO.GFkategorie = "0"
        gfa_BO.GFklasse = "0"
        gfa_BO.GFfiletype = sto_BO.STfiletype

        gfa_BO.GFlink = nLink
        gfa_BO.GFAart = "E"

        ' Saves the resolved template name relative to gDokPath, whichever lookup or override
        ' produced it.
        gfa_BO.GFAvorlage = code_BO.CTPtxt1
        gfa_BO.GFApgm = ""
        gfa_BO.GFAstoreid = nNEWStoreID

        gfa_BO.GFAjournal = -1
        gfa_BO.Insert_GFALL(gfa_BO)
        If nADNR > 0 Then
            gfv_BO.GFVgfnummer = gfa_BO.GFgfnummer
            gfv_BO.GFVadnr = nADNR
            gfv_BO.GFVsort = ADRESSE.GetF_ADsube(nADNR, False)
            gfv_BO.Insert_GFALL_VTL(gfv_BO)
        End If
        If nADNR2 > 0 Then
            gfv_BO.GFVgfnummer = gfa_BO.GFgfnummer
            gfv_BO.GFVadnr = nADNR2
            gfv_BO.GFVsort = ADRESSE.GetF_ADsube(nADNR2, False)
            gfv_BO.Insert_GFALL_VTL(gfv_BO)
        End If

        Me.aaVorlage = nName
        Me.aaDocument = nNewName
        Me.aaDocumentOnly = nDOKUMENT
        Me.aaStoreid = nNEWStoreID
        Me.aaGfnummer = gfa_BO.GFgfnummer
        Me.aaGfnrpos = 1
        ' For the DOKVL routes code_BO is still the instance created at the top, so these values
        ' are whatever that instance holds.
        Me.aaZusatzDokument = code_BO.CTPtxt3
        If Len(code_BO.CTPtxt4) > 0 Then
            Me.aaZusatzDokumentTitel = code_BO.CTPtxt4
        Else
            Me.aaZusatzDokumentTitel = code_BO.CTPtxt3
        End If
    End Sub

    ''' <summary>
    ''' Takes only a type code and a project and copies the resolved template into gTempPath, with
    ''' no ids, file-name generation or database records. The supported types and their lookups
    ''' match the code-table constructor; nBez appears only in the error messages. aaDocumentOnly is
    ''' left unset.
    ''' </summary>
    Public Sub New(ByVal nDOKTYP As String, ByVal nPROJEKT As Long)
        Dim code_BO As New CODE_POS
        Dim sto_BO As New SYSTORE
        Dim gfa_BO As New GFALL
        Dim gfv_BO As New GFALL_VTL
        Dim prj_BO As New PROJEKT
        Dim ar_BO As New AR
        Dim dokvl_BO As New DOKVL
        prj_BO = prj_BO.Read_PROJEKT(nPROJEKT)

        Dim nBez As String
        Dim nName As String
        Dim nLink As String

        Select Case nDOKTYP
            Case "ZA", "ZAn" 'Zahlungsanforderung (Rapportrechnung)
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE1")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE1")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE1.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE1
                End If
                ' Fixed text with a trailing space and no number.
                nBez = "Zahlungsanforderung "
                nDOKTYP = "ZA"
            Case "ZAb" 'Abruf-Bankgarantie (Codetabelle RE7)
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE7")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE7")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                If prj_BO.PJdokRE7.Length > 0 Then
                    code_BO.CTPtxt1 = prj_BO.PJdokRE7
                End If
                nBez = "Abruf Bankgarantie "
                nDOKTYP = "ZA"
            Case "ZAth" 'Abruf Treuhandzahlung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RE7")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RE7")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                code_BO.CTPtxt1 = code_BO.CTPtxt6

                nBez = "Abruf Treuhandzahlung "
                nDOKTYP = "ZA"
            Case "GR" 'Rechnung Gebührenrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ1")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ1")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ1").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try

                nBez = "Rechnung Gebühren "
                nDOKTYP = "GR"
            Case "TRV" 'Teilrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ2")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ2")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ2").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try

                nBez = "Teilrechnung "
                nDOKTYP = "TR"
            Case "SRV" 'Schlussrechnung
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN_" & prj_BO.PJland2, "RZ3")
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                    code_BO = code_BO.Lade_CODE_POS("VORLAGEN", "RZ3")
                End If
                If code_BO Is Nothing Then
                    code_BO = New CODE_POS
                End If
                Try
                    Dim nF As String = dokvl_BO.Read_DOKVL_Bereich(nPROJEKT, "RZ3").DVLfile
                    If Len(nF) > 0 Then
                        code_BO.CTPtxt1 = nF
                    End If
                Catch ex As Exception

                End Try

                nBez = "Schlussrechnung "
                nDOKTYP = "SR"
            Case Else 'Codetabelle VORLAGEN
                code_BO = code_BO.Lade_CODE_POS("VORLAGEN", nDOKTYP)
                ' Same general VORLAGEN lookup as in the code-table constructor; a missing entry
                ' leads to the Nothing check right below.
                If Not code_BO Is Nothing Then nBez = code_BO.CTPtxt2
                nDOKTYP = "DZ"
        End Select
        If code_BO Is Nothing Then
            MessageBox.Show("Vorlagedokument für » " & nBez & " « nicht gefunden !", "Codetabelle VORLAGEN", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If code_BO.CTPtxt1 = "" Then
            MessageBox.Show("Vorlagedokument für » " & nBez & " « nicht gefunden !", "Projektstammdaten / Codetabelle VORLAGEN", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        nName = gDokPath & "\" & code_BO.CTPtxt1
        If Not syFunktionen.FileExists(nName) Then
            MessageBox.Show("Vorlagedokument » " & nName & " « nicht gefunden !", "Codetabelle VORLAGEN / Projektstammdaten", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If


        ' The temp name keeps only the file name part of CTPtxt1. "Rechnung\RE1.docx" has its last
        ' backslash past position 0, so the substring "\RE1.docx" is appended to gTempPath; a
        ' plain "RE1.docx" gets the backslash added in the Else branch.
        Dim strSubFolder As String
        ' Zuerst in temporäre Datei kopieren
        If code_BO.CTPtxt1.LastIndexOf("\") > 0 Then
            strSubFolder = gTempPath & code_BO.CTPtxt1.Substring(code_BO.CTPtxt1.LastIndexOf("\"))
        Else
            strSubFolder = gTempPath & "\" & code_BO.CTPtxt1
        End If
        ' Every call for the same template targets the same temp path.
        FileCopy(nName, strSubFolder)
        Me.aaVorlage = nName
        Me.aaDocument = strSubFolder
        ' Zero ids tell callers that no store or GFALL record exists for this copy.
        Me.aaStoreid = 0
        Me.aaGfnummer = 0
        Me.aaGfnrpos = 0
        Me.aaZusatzDokument = code_BO.CTPtxt3
        If Len(code_BO.CTPtxt4) > 0 Then
            Me.aaZusatzDokumentTitel = code_BO.CTPtxt4
        Else
            Me.aaZusatzDokumentTitel = code_BO.CTPtxt3
        End If
    End Sub

#End Region


End Class
