' Turns a saved Outlook contact into a new CALTEZO address record, and queues sent mail items for
' batch processing. Kontakt_speichern reads the contact into local strings, normalises them
' (name/company swap, address fallback, postal prefixes, phone punctuation, salutation and title
' codes, country codes) and then fills a CALTEZO.ADRESSE. Extra e-mails and phones go through
' neuACI, and the record is handed to ValneRex.ADRESSE_DTL_new. get_Code turns title text into a
' code index from gDTcodepos. SentItemsAdd_ItemAdd only enqueues into MailsOut and starts
' MailTimer once; Mailtimer_Tick drains the queue through Pelvetor_Send while holding a
' per-machine .MailOut file. Both entry points return at once when ERRflag is set.
Imports Outlook = Microsoft.Office.Interop.Outlook

Imports CALTEZO.A_BO
Imports GCON.syFunktionen
Imports GCON.syKonstanten


Partial Public Class Connect : Implements Extensibility.IDTExtensibility2


#Region "Kontakt-Funktionen"

    ''' <summary>
    ''' Works in two Try stages: reading and normalising, then building the record. A failure in the
    ''' first stage jumps to ProcCleanUp, so no record is created. A failure in the second stage is
    ''' reported and logged, and cleanup still runs.
    ''' </summary>
    Private Sub Kontakt_speichern(ByVal nContact As Outlook.ContactItem)

        Dim nLNachname, nVorname, nMiddleName, nTitel, nInfo, nEmail1, nEmail2, nEmail3, _
            nStrasse, nPLZ, nOrt, nLand, _
            nOrganisation, nOStrasse, nOPLZ, nOLand, nOOrt, _
            nTelP1, nTelP2, nTelP3, nMob, nTelF1, nTelF2, nFaxP, nFaxF, nWeb As String
        ' nAnrede is always set by the Select Case through its Case Else. nTitel2 is set only for
        ' the combined title cases; otherwise it stays Nothing, which VB string equality treats as
        ' equal to "" at the Suffix fallback.
        Dim nAnrede, nTitel2 As String
        Dim nNName, nVName As String

        ' When ERRflag is set, nothing is logged or saved for this contact.
        If ERRflag Then Exit Sub

        PrintLog("-------", "--------------------------------------------------------")
        PrintLog("Contact", Now.ToShortTimeString & " | " & Now.ToShortDateString)
        Trace.WriteLine("Contact:" & nContact.FullName)

        Try

#Region "   Daten auslesen"

            ' Every property is copied through CheckDBNull into a local string; all later steps
            ' change only these copies, never the contact itself.
            nLNachname = CheckDBNull(nContact.LastName)
            nVorname = CheckDBNull(nContact.FirstName)
            nMiddleName = CheckDBNull(nContact.MiddleName)
            nTitel = CheckDBNull(nContact.Title)
            nInfo = CheckDBNull(nContact.Body)
            nEmail1 = CheckDBNull(nContact.Email1Address)
            nEmail2 = CheckDBNull(nContact.Email2Address)
            nEmail3 = CheckDBNull(nContact.Email3Address)
            nMob = CheckDBNull(nContact.MobileTelephoneNumber)

            nStrasse = CheckDBNull(nContact.HomeAddressStreet)
            nLand = CheckDBNull(nContact.HomeAddressCountry)
            nPLZ = CheckDBNull(nContact.HomeAddressPostalCode)
            nOrt = CheckDBNull(nContact.HomeAddressCity)

            nTelP1 = CheckDBNull(nContact.HomeTelephoneNumber)
            nTelP2 = CheckDBNull(nContact.Home2TelephoneNumber)
            nFaxP = CheckDBNull(nContact.HomeFaxNumber)

            nOrganisation = CheckDBNull(nContact.CompanyName)
            nOStrasse = CheckDBNull(nContact.BusinessAddressStreet)
            nOLand = CheckDBNull(nContact.BusinessAddressCountry)
            nOPLZ = CheckDBNull(nContact.BusinessAddressPostalCode)
            nOOrt = CheckDBNull(nContact.BusinessAddressCity)

            nTelF1 = CheckDBNull(nContact.BusinessTelephoneNumber)
            nTelF2 = CheckDBNull(nContact.Business2TelephoneNumber)
            nFaxF = CheckDBNull(nContact.BusinessFaxNumber)

            nWeb = CheckDBNull(nContact.WebPage)

            nTelP3 = CheckDBNull(nContact.OtherTelephoneNumber)

            ' Drops the body's last character, e.g. "abc" becomes "ab"; the length check keeps
            ' Substring from getting -1 on an empty body.
            If Len(nInfo) >= 1 Then
                nInfo = nInfo.Substring(0, Len(nInfo) - 1)
            End If

            nInfo = Replace(nInfo, Chr(10) & Chr(13) & Chr(10) & Chr(13), "")
            ' Double quotes in the remark become single quotes, e.g. say "hi" becomes say 'hi'.
            nInfo = Replace(nInfo, Chr(34), Chr(39))

            'Organisation in Nachname verschieben ...
            If nLNachname = "" And nOrganisation <> "" Then
                nLNachname = nOrganisation
                nOrganisation = ""
            End If

            'Private Adresse analysieren ...
            '***********************************************
            If nStrasse = "" And nLand = "" And nPLZ = "" And nOrt = "" Then
                nStrasse = nOStrasse
                nLand = nOLand
                nPLZ = nOPLZ
                nOrt = nOOrt

            ElseIf nLNachname <> "" And nOrganisation <> "" Then

                ' Otherwise, for a person with a company, the company and business address are
                ' kept as CR LF separated lines above a "----" line at the start of the remark.
                nInfo = nOrganisation & Chr(13) & Chr(10) & _
                    nOStrasse & Chr(13) & Chr(10) & _
                    nOLand & " " & nOPLZ & " " & nOOrt & _
                    Chr(13) & Chr(10) & "----" & Chr(13) & Chr(10) & _
                    nInfo

            End If

            ' Double spaces are collapsed before "Herrn" becomes "Herr", so "Herrn  Dr." becomes
            ' "Herr Dr." and matches a case below.
            If Len(nTitel) > 0 Then
                nTitel = nTitel.Replace("  ", " ")
                nTitel = nTitel.Replace("Herrn", "Herr")
            End If

            If Len(nPLZ) > 0 Then
                ' A country prefix on the postal code sets nLand, e.g. "A-1010" gives nPLZ "1010"
                ' and nLand "A"; the same applies to "CH" and "D".
                If nPLZ.StartsWith("A-") Or nPLZ.StartsWith("A ") Then
                    nPLZ = nPLZ.Replace("A-", "").Replace("A ", "")
                    nLand = "A"
                End If
                If nPLZ.StartsWith("CH-") Or nPLZ.StartsWith("CH ") Then
                    nPLZ = nPLZ.Replace("CH-", "").Replace("CH ", "")
                    nLand = "CH"
                End If
                If nPLZ.StartsWith("D-") Or nPLZ.StartsWith("D ") Then
                    nPLZ = nPLZ.Replace("D-", "").Replace("D ", "")
                    nLand = "D"
                End If

                ' A long postal field with no city is split at spaces, e.g. "12345 Musterstadt"
                ' (17 chars) gives nPLZ "12345" and nOrt "Musterstadt".
                If nPLZ.Length > 10 AndAlso nOrt = "" AndAlso nPLZ.Contains(" ") Then
                    nOrt = nPLZ.Split(New [Char]() {" "c}).GetValue(1)
                    nPLZ = nPLZ.Split(New [Char]() {" "c}).GetValue(0)
                End If
            End If

            ' Parentheses and slashes are removed from each number but spaces stay, e.g. "(0123)
            ' 456/789" becomes "0123 456789".
            If Len(nTelP1) > 0 Then nTelP1 = nTelP1.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nTelP2) > 0 Then nTelP2 = nTelP2.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nFaxP) > 0 Then nFaxP = nFaxP.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nMob) > 0 Then nMob = nMob.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nTelF1) > 0 Then nTelF1 = nTelF1.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nTelF2) > 0 Then nTelF2 = nTelF2.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nFaxF) > 0 Then nFaxF = nFaxF.Replace("(", "").Replace(")", "").Replace("/", "")
            If Len(nTelP3) > 0 Then nTelP3 = nTelP3.Replace("(", "").Replace(")", "").Replace("/", "")

            ' Exact, case-sensitive match of the cleaned title onto the salutation code; combined
            ' forms also set a short title in nTitel2. Code "3" later selects type "F", and codes
            ' "3" and "5" route the mobile number to ADmobil2.
            Select Case nTitel
                Case "Herrn"
                    nAnrede = "1"
                Case "Mr."
                    nAnrede = "1"
                Case "Herr"
                    nAnrede = "1"
                Case "Frau"
                    nAnrede = "2"
                Case "Firma"
                    nAnrede = "3"
                Case "Familie"
                    nAnrede = "4"
                Case "Herr und Frau"
                    nAnrede = "4"
                Case "Frau und Herr"
                    nAnrede = "4"
                Case "Herr Dr."
                    nAnrede = "1"
                    nTitel2 = "Dr."
                Case "Herr Mag."
                    nAnrede = "1"
                    nTitel2 = "Mag."
                Case "Herr Ing."
                    nAnrede = "1"
                    nTitel2 = "Ing."
                Case "Herr DI"
                    nAnrede = "1"
                    nTitel2 = "DI"
                Case "Herr Dipl.-Ing."
                    nAnrede = "1"
                    nTitel2 = "DI"
                Case "Herr Dipl-Ing"
                    nAnrede = "1"
                    nTitel2 = "DI"
                Case "Frau Dr."
                    nAnrede = "2"
                    nTitel2 = "Dr."
                Case "Frau Mag."
                    nAnrede = "2"
                    nTitel2 = "Mag."
                Case "Doktor"
                    nAnrede = "1"
                    nTitel2 = "Dr."
                Case Else
                    nAnrede = "5"

            End Select

            ' Without a title from the salutation text, the contact's Suffix is used as the title.
            If nTitel2 = "" Then nTitel2 = CheckDBNull(nContact.Suffix)

            ' From here nTitel holds a code index, not text: get_Code gives "0" when no code row
            ' matches, and nTitel is "0" when there is no title at all.
            If Len(nTitel2) > 0 Then
                nTitel = get_Code("TITEL", Trim(nTitel2))
            Else
                nTitel = "0"
            End If

            ' Country names are uppercased and mapped to short codes. DEUTSCHLAND maps only with a
            ' postal code over four characters; with "1234" it stays as is and falls to "A" below.
            If Len(nLand) > 0 Then nLand = nLand.ToUpper()
            If nLand = "DEUTSCHLAND" And Len(nPLZ) > 4 Then
                nLand = "D"
            End If
            If nLand = "GERMANY" Then
                nLand = "D"
            End If
            If nLand = "SCHWEIZ" Then
                nLand = "CH"
            End If
            If nLand = "USA" Then
                nLand = "USA"
            End If
            If nLand = "UNGARN" Then
                nLand = "H"
            End If
            If nLand = "SPANIEN" Then
                nLand = "E"
            End If
            If nLand = "BELGIEN" Then
                nLand = "B"
            End If
            If nLand = "GREAT BRITAIN" Then
                nLand = "GB"
            End If
            If nLand = "ENGLAND" Then
                nLand = "GB"
            End If
            If nLand = "FRANCE" Then
                nLand = "F"
            End If
            If nLand = "NIEDERLANDE" Then
                nLand = "NL"
            End If
            If nLand = "NORWEGEN" Then
                nLand = "N"
            End If
            If nLand = "ÖSTERREICH" Then
                nLand = "A"
            End If
            If nLand = "ITALIEN" Then
                nLand = "I"
            End If
            If nLand = "BELGIEN" Then
                nLand = "B"
            End If
            If nLand = "SCHWEDEN" Then
                nLand = "S"
            End If
            If nLand = "LICHTENSTEIN" Then
                nLand = "FL"
            End If
            If nLand = "LIECHTENSTEIN" Then
                nLand = "FL"
            End If
            If nLand = "LUXEMBURG" Then
                nLand = "L"
            End If
            ' Anything still longer than three characters, or empty, becomes "A", e.g. "Portugal"
            ' becomes "PORTUGAL" (8 chars) and then "A".
            If Len(nLand) > 3 Then
                nLand = "A"
            End If
            If nLand = "" Then nLand = "A"


        Catch ex As Exception
            ' After the message and log entry, GoTo skips record creation entirely.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Kontaktdaten auslesen ...")
            PrintLog("Contact", "-Except: Kontaktdaten auslesen - " & ex.ToString)
            GoTo ProcCleanUp
        End Try

#End Region

#Region "   Adresse anlegen"

        Try
            ' The record number is fetched first because the neuACI calls below key their rows on
            ' it.
            Dim neuKontakt As New CALTEZO.ADRESSE With _
                {
                .ADadnr = GetNewRecordID("AD")
                }


            ' Salutation code "3" makes the record type "F"; every other code gives "P".
            If nAnrede = "3" Then
                neuKontakt.ADadtype = "F"
            Else
                neuKontakt.ADadtype = "P"
            End If

            neuKontakt.ADanrede = nAnrede
            neuKontakt.ADtitel = nTitel
            neuKontakt.ADtitelB = "0"

            ' A last name over 50 chars is split at the first space at or after position 25. For a
            ' 60-char name with a space at position 30, ADznf1 gets chars 1–29 and nVName gets
            ' chars 31 onward, while ADsube gets the first 50 raw chars.
            If Len(nLNachname) > 50 Then
                If InStr(25, nLNachname, " ") > 1 Then
                    nNName = nLNachname.Substring(0, InStr(25, nLNachname, " ") - 1)
                    nVName = nLNachname.Substring(InStr(25, nLNachname, " "))
                    neuKontakt.ADznf1 = Trim(nNName)
                Else
                    neuKontakt.ADznf1 = Trim(nLNachname)
                End If
                ' The split remainder is used as first name only when the contact has no first
                ' name of its own.
                If nVorname = "" Then
                    neuKontakt.ADvnf2 = Trim(nVName)
                Else
                    neuKontakt.ADvnf2 = Trim(Trim(nVorname) & " " & Trim(nMiddleName))
                End If
                neuKontakt.ADsube = nLNachname.Substring(0, 50)
            Else
                neuKontakt.ADznf1 = Trim(nLNachname)
                neuKontakt.ADvnf2 = Trim(Trim(nVorname) & " " & Trim(nMiddleName))
                neuKontakt.ADsube = Trim(Trim(nLNachname) & " " & Trim(nVorname))
            End If
            ' ADsube gets the title's description appended. Then ADsube, ADznf1 and ADvnf2 are
            ' each cut to 50 characters.
            If neuKontakt.ADtitel <> "0" Then neuKontakt.ADsube = neuKontakt.ADsube & ", " & LadeCodebezeichnung("TITEL", neuKontakt.ADtitel)
            If Len(neuKontakt.ADsube) > 50 Then neuKontakt.ADsube = neuKontakt.ADsube.Substring(0, 50)
            If Len(neuKontakt.ADznf1) > 50 Then neuKontakt.ADznf1 = neuKontakt.ADznf1.Substring(0, 50)
            If Len(neuKontakt.ADvnf2) > 50 Then neuKontakt.ADvnf2 = neuKontakt.ADvnf2.Substring(0, 50)

            ' A street over 50 characters keeps its first 50 in ADstrasse and puts the rest in
            ' ADstrobjekt.
            If Len(nStrasse) > 50 Then
                neuKontakt.ADstrasse = nStrasse.Substring(0, 50)
                neuKontakt.ADstrobjekt = nStrasse.Substring(50)
            Else
                neuKontakt.ADstrasse = nStrasse
                neuKontakt.ADstrobjekt = Nothing
            End If
            neuKontakt.ADland = nLand
            neuKontakt.ADplz = nPLZ
            neuKontakt.ADort = nOrt
            ' Fields that Outlook does not supply get fixed defaults: "0" codes, zero flags or
            ' Nothing.
            neuKontakt.ADzuskennz = "P"
            neuKontakt.ADnomail = 0
            neuKontakt.ADledname = Nothing
            neuKontakt.ADberuf = Nothing
            neuKontakt.ADtelp = nTelP1
            neuKontakt.ADfaxp = nFaxP

            neuKontakt.ADtelf = nTelF1
            neuKontakt.ADfaxf = nFaxF
            neuKontakt.ADsipnr = Nothing
            ' The mobile number goes to ADmobil2 for salutation codes "3" and "5", and to ADmobil1
            ' otherwise.
            If neuKontakt.ADanrede = "3" Or neuKontakt.ADanrede = "5" Then
                neuKontakt.ADmobil2 = nMob
            Else
                neuKontakt.ADmobil1 = nMob
            End If
            neuKontakt.ADgebdatum = Nothing
            neuKontakt.ADfamstand = "0"
            neuKontakt.ADstaatsb = "0"
            neuKontakt.ADemail = nEmail1
            neuKontakt.ADinternet = nWeb
            neuKontakt.ADfadnr = 0
            neuKontakt.ADbemerkung = nInfo
            neuKontakt.ADfoto = 0
            neuKontakt.ADbankblz = Nothing
            neuKontakt.ADbank = Nothing
            neuKontakt.ADbankbic = Nothing
            neuKontakt.ADbankkonto = Nothing
            neuKontakt.ADbankiban = Nothing
            neuKontakt.ADfinummer = Nothing
            neuKontakt.ADuid = Nothing
            neuKontakt.ADquelle = "0"
            neuKontakt.ADfunktion = "0"
            neuKontakt.ADloek = Nothing

            ' Second and third e-mails and the further phone numbers become separate AD_CI rows,
            ' each with its type code. These rows are inserted before the address record itself is
            ' passed on, and blank values are skipped.
            neuACI(neuKontakt.ADadnr, "003", nEmail2)
            neuACI(neuKontakt.ADadnr, "004", nEmail3)
            neuACI(neuKontakt.ADadnr, "005", nTelP2)
            neuACI(neuKontakt.ADadnr, "006", nTelF2)
            neuACI(neuKontakt.ADadnr, "999", nTelP3)

            ' Only the constructor call is used; the instance is released right away.
            Dim adr_add As New ValneRex.ADRESSE_DTL_new(neuKontakt)
            adr_add = Nothing

        Catch ex As Exception
            ' AD_CI rows inserted before a failure here are not removed by this method.
            MsgBox(ex.ToString & Chr(13) & Chr(10) & ex.StackTrace, MsgBoxStyle.Exclamation, "Error: Adresse anlegen ...")
            PrintLog("Contact", "-Except: Adresse anlegen - " & ex.ToString)
        End Try

#End Region

' Reached both after normal completion and through the GoTo from the reading stage.
ProcCleanUp:
        Try
            nContact = Nothing
        Catch ex As Exception
        End Try

        PrintLog("Contact", "Ende")

    End Sub

    ''' <summary>
    ''' Inserts one contact-info row. Empty or whitespace-only values are skipped, but a stored
    ''' value is kept untrimmed. Insert_AD_CI is called on the new instance and passed that same
    ''' instance.
    ''' </summary>
    Private Sub neuACI(ByVal nADnr As Long, ByVal nArt As String, ByVal nValue As String)

        If Len(Trim$(nValue)) > 0 Then
            Dim nSCIIns As CALTEZO.AD_CI = New CALTEZO.AD_CI
            nSCIIns.ACIadnr = nADnr
            nSCIIns.ACIart = nArt
            nSCIIns.ACIkontakt = nValue
            nSCIIns.Insert_AD_CI(nSCIIns)
        End If

    End Sub

    ''' <summary>
    ''' Returns the CodeIndex of the last matching row, because the loop overwrites nCI. It returns
    ''' "0" when no row matches and "" on an exception. Single quotes in the text are doubled so the
    ''' filter expression stays valid.
    ''' </summary>
    Private Function get_Code(ByVal nCode As String, ByVal nText As String) As String
        Dim nCI As String
        Dim currRows() As DataRow

        Try
            nCI = "0"
            currRows = gDTcodepos.Select("CodeName = '" & nCode & "' and CodeText = '" & Replace(nText, "'", "''") & "'")
            For Each dbRow As DataRow In currRows
                nCI = dbRow("CodeIndex")
            Next
            get_Code = nCI
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in get_Code")
            get_Code = ""
        End Try
    End Function

#End Region

#Region "Mail-Funktionen"

    ''' <summary>
    ''' Sent items are only queued here. The timer is started once with a 5-second interval, and
    ''' TimerStarted is never reset in this file.
    ''' </summary>
    Private Sub SentItemsAdd_ItemAdd(ByVal Item As Object) Handles SentItemsAdd.ItemAdd
        Trace.WriteLine("SentItemsAdd_ItemAdd")

        If ERRflag Then Exit Sub

        MailsOut.Enqueue(Item)

        If Not (TimerStarted) Then
            MailTimer.Interval = 5000
            MailTimer.Start()
            TimerStarted = True
        End If

    End Sub

    Private Sub Mailtimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailTimer.Tick
        ' While this machine's .MailIn file exists, the tick does nothing and queued mails wait
        ' for a later tick.
        If System.IO.File.Exists(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailIn") Then Exit Sub

        If MailsOut.Count > 0 Then
            ' The timer is stopped while the queue drains and restarted afterwards; a tick with an
            ' empty queue leaves it running.
            MailTimer.Stop()

            ' A .MailOut file holding a timestamp marks this machine as sending for the length of
            ' the loop.
            Dim sw As IO.StreamWriter = New IO.StreamWriter(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailOut")
            sw.WriteLine("[" & Now.ToLongTimeString & ":" & Now.Millisecond & "]")
            sw.Close()

            Dim objNextMail As Object

            While MailsOut.Count > 0
                objNextMail = MailsOut.Dequeue
                Pelvetor_Send(objNextMail)
            End While

            ' The marker is deleted after sending. If it still exists, one more delete is tried
            ' and a note is logged.
            System.IO.File.Delete(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailOut")
            If System.IO.File.Exists(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailOut") Then
                System.IO.File.Delete(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailOut")
                PrintLog("MailOut", "Hinweis: Löschen Lock-Datei <OutlookAddIn_" & System.Environment.MachineName & ".MailOut> war erfolglos ...")
            End If

            MailTimer.Start()

        End If

    End Sub

#End Region

End Class
