' Files one Outlook item into the Pelvetor database as a business case (GF). Contacts go straight
' to Kontakt_speichern. Mails and appointments follow one fixed path: resolve the counterpart
' address, let the user pick an address, allocate a case number, write distribution rows, show the
' case dialog, save the item as .msg, copy it into gFilePath, then insert the SYSTORE, GFALL and
' GFALL_AKT rows. After that it may queue the mail for deletion, open forward/reply and send a
' defect notice. It shares state with the rest of Connect through CHKmaildelete, CHKmailforward,
' CHKmailreply, gCmdRC, gMangelMailTo and the ItemDelete queue.
#Region "Imports"
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IO
Imports CALTEZO
Imports GCON.syKonstanten
Imports CALTEZO.A_BO
Imports ValneRex
#End Region

Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Returns False for contacts, for a finished case, and when the mail cast fails. Returns True
    ''' when no address is picked, when the case dialog is cancelled, or when any write between the
    ''' case number and the GFALL_AKT insert fails. Every early exit jumps to Next_MailItem, so
    ''' callers get one flag and no exception for handled failures.
    ''' </summary>
    Private Function Pelvetor_store(ByVal OutlookItem As Object) As Boolean
        Dim lerrorerl As Boolean = False
        ' Reset before anything else so a delete choice from an earlier item cannot reach the
        ' enqueue step below; only the case dialog sets it again.
        CHKmaildelete = False
        Dim lstoreid As Long
        Dim lstoredocfile As String
        Dim lstoredocname As String
        Dim MailIn As Boolean
        Dim AdresseMail As String
        Dim AdresseName As String
        ' OutlookItem ist entweder Kontakt, Mailitem oder Termin
        Dim lclass As String = OutlookItem.Class
        Dim myMailItem As Microsoft.Office.Interop.Outlook.MailItem
        Dim myApptItem As Microsoft.Office.Interop.Outlook.AppointmentItem
        ' lclass holds the numeric class as a string; VB converts it when comparing with the
        ' class values here and below.
        Select Case lclass
            Case Outlook.OlObjectClass.olContact
                Dim mycontact As Microsoft.Office.Interop.Outlook.ContactItem = applicationObject.ActiveExplorer.Selection.Item(1)
                ' Contacts create no case: the item is handed over and the function returns at
                ' once with the result still False.
                Kontakt_speichern(DirectCast(OutlookItem, Microsoft.Office.Interop.Outlook.ContactItem))
                Exit Function
            Case Outlook.OlObjectClass.olMail 'Mailitem
                Try
                    ' If the cast throws, the jump skips all database work and leaves the result
                    ' False.
                    myMailItem = CType(OutlookItem, Microsoft.Office.Interop.Outlook.MailItem)
                Catch e As System.Exception
                    MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: Mail-Select ...")
                    PrintLog("MailIn", "-Except:Mail-Select - " & e.ToString)
                    GoTo Next_MailItem
                End Try
            Case Else
                ' Every class other than contact and mail is treated as an appointment. DirectCast
                ' throws InvalidCastException for anything else, and that exception is not caught
                ' in this function. A blank new mail item carries the appointment's subject and
                ' body, so later code that reads myMailItem (subject, recipients, EntryID) still
                ' has an object to use.
                myMailItem = applicationObject.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
                myApptItem = DirectCast(OutlookItem, Microsoft.Office.Interop.Outlook.AppointmentItem)
                myMailItem.Subject = myApptItem.Subject
                myMailItem.Body = myApptItem.Body
        End Select

        ' Adresse und Name über Mail 
        'http://www.add-in-express.com/forum/read.php?FID=5&TID=8484
        If lclass = Outlook.OlObjectClass.olMail Then
            '###############################################
            ' Fehler -1008501247 -> Zugriff auf EX-Email ...
            ' resolve to SMTP address %H39FE001E
            '###############################################
            PrintLog("MailIn", "Subject: " & myMailItem.Subject)
            PrintLog("MailIn", "AdrSend: " & myMailItem.SenderEmailAddress)
            PrintLog("MailIn", "NamSend: " & myMailItem.SenderName)
            Try
                ' Recipients is 1-based. A mail without recipients throws here; that case is only
                ' logged as undisclosed and processing continues.
                PrintLog("MailIn", "AdrRecv: " & myMailItem.Recipients(1).Address)
                PrintLog("MailIn", "NamRecv: " & myMailItem.Recipients(1).Name)
            Catch e As System.Exception
                PrintLog("MailIn", "AdrRecv:  undisclosed recipients")
            End Try

            '------------------
            ' Absender oder Empfänger ?
            If myMailItem.ReceivedByName <> "" Then
                ' A non-empty ReceivedByName marks a received mail, so the counterpart is the
                ' sender. MailIn stays False here, which later gives template -2 "eMail".
                MailIn = False
                PrintLog("MailIn", "Emailtype = " & myMailItem.SenderEmailType.ToUpper)
                If myMailItem.SenderEmailType.ToUpper = "EX" Then
                    'Exchange Server: -1008501247 -> Zugriff auf EX-Email ...
                    ' resolve to SMTP address %H39FE001E
                    Try
                        ' An "EX" sender holds an Exchange address rather than SMTP. Redemption's
                        ' SafeMailItem reads the sender's SMTP address; if that throws, the raw
                        ' SenderEmailAddress is kept instead.
                        Dim saftem As New Redemption.SafeMailItem
                        saftem.Item = myMailItem
                        AdresseMail = saftem.Sender.SMTPAddress  '<--- Works like a charm
                        saftem = Nothing
                    Catch ex As System.Exception
                        PrintLog("MailIn", "Error resolving EX:" + ex.ToString)
                        AdresseMail = myMailItem.SenderEmailAddress
                    End Try
                Else
                    AdresseMail = myMailItem.SenderEmailAddress
                End If
                '------------
                'Adresse den Absender eintragen
                '------------
                AdresseName = myMailItem.SenderName
            Else
                ' With no ReceivedByName the mail is treated as sent, so the first recipient is
                ' the counterpart. MailIn True later selects template -3 "eMail Out".
                MailIn = True
                If myMailItem.Recipients(1).AddressEntry.Type = "EX" Then
                    'Exchange Server: -1008501247 -> Zugriff auf EX-Email
                    Try
                        Dim saftem As New Redemption.SafeMailItem
                        saftem.Item = myMailItem
                        ' For an Exchange recipient the SMTP form is read through Redemption's
                        ' property access on recipient 1; on failure the Outlook Address value is
                        ' used as is.
                        AdresseMail = CStr(saftem.Recipients.Item(1).Fields(&H39FE001E)) '<--- Works like a charm
                        saftem = Nothing
                    Catch ex As System.Exception
                        PrintLog("MailIn", "Error resolving EX:" + ex.ToString)
                        AdresseMail = myMailItem.Recipients(1).Address
                    End Try
                Else
                    AdresseMail = myMailItem.Recipients(1).Address
                End If
                '------------
                'Adresse den Empfänger eintragen
                '------------
                AdresseName = myMailItem.Recipients(1).Name
            End If
            PrintLog("MailIn", "Adresse = " & AdresseMail)
        Else
            ' Appointments have no counterpart address, so the selection dialog opens with empty
            ' search values.
            AdresseMail = ""
            AdresseName = ""
        End If
        '###############################################
        ' Show Addressen
        '###############################################

        Dim ItemADadresse As New Adresse_SEL_ADemail_show(AdresseMail, AdresseName)
        ' ErgADadnr 0 means the dialog returned without a chosen address. The jump happens before
        ' a case number exists, so nothing has to be deleted.
        If ItemADadresse.ErgADadnr = 0 Then
            ' Show Addressen
            PrintLog("MailIn", "---Exit: Keine Adresse ausgewählt")
            lerrorerl = True
            GoTo Next_MailItem
        End If

        '------------------
        'Geschäftsfall in GFALL anlegen
        '------------------
        Dim NewGFall As New GFALL
        Dim VTLCollect As New GFALL_VTL

        ' Get a unique number for this new GF
        Try
            ' The new case number keys every row written below. From here until the GFALL_AKT
            ' insert, each failure path and the dialog cancel call Geschäftsfall_löschen with it
            ' before jumping to cleanup.
            NewGFall.GFgfnummer = A_BO.GetNewRecordID("GF")

            Try
                VTLCollect.GFVgfnummer = NewGFall.GFgfnummer
                ' The first distribution row is always the address picked in the selection dialog,
                ' whatever the mail direction. Its sort text comes from GetF_ADsube.
                VTLCollect.GFVadnr = ItemADadresse.ErgADadnr
                VTLCollect.GFVsort = ADRESSE.GetF_ADsube(ItemADadresse.ErgADadnr, True)
                VTLCollect.GFVzuskennz = "P"
                VTLCollect.GFVkopie = 0

                PrintLog("MailIn", "Name   : " & VTLCollect.GFVsort)
                ' On a False return the case is deleted and processing stops;
                ' Kopieverteiler_schreiben runs only after a successful insert.
                If VTLCollect.Insert_GFALL_VTL_nocheck(VTLCollect) = False Then
                    PrintLog("MailIn", "-Error bei Insert_GFALL_VTL (insert 1.Record)")
                    Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                    lerrorerl = True
                    GoTo Next_MailItem
                End If
                Kopieverteiler_schreiben(VTLCollect)
            Catch e As System.Exception
                MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_VTL ...")
                PrintLog("MailIn", "-Except:Writing GFALL_VTL (1) - " & e.ToString)

                ' Delete the GF from the database
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                lerrorerl = True
                GoTo Next_MailItem
            End Try
            '------------------
            'Evt. weitere Adressen aus Recipients übernehmen
            '------------------
            Try
                ' Recipients from index 2 upward are added as further distribution rows, and index
                ' 1 is left out. For an appointment myMailItem is the blank created item, so Count
                ' is 0 and this block is skipped.
                If myMailItem.Recipients.Count > 1 Then
                    PrintLog("MailIn", "Anzahl Empfänger = " & myMailItem.Recipients.Count)
                    For i As Integer = 2 To myMailItem.Recipients.Count
                        PrintLog("MailIn", "Recv " & Format(i, "00") & ": " & myMailItem.Recipients(i).Address)
                        PrintLog("MailIn", "Name " & Format(i, "00") & ": " & myMailItem.Recipients(i).Name)

                        Dim CCAdresse As String = myMailItem.Recipients(i).Address
                        Dim CCName As String = myMailItem.Recipients(i).Name

                        If Left(CCAdresse, 1) = "'" Then
                            CCAdresse = CCAdresse.Substring(1, CCAdresse.Length - 2)
                        End If
                        If Len(CCName) > 0 Then
                            CCName = CCName.Replace("'", "")
                        End If

                        VTLCollect.GFVgfnummer = NewGFall.GFgfnummer
                        ' VTLCollect is reused for every recipient. Only the case number and
                        ' address number are set each round; sort, flag and copy values are set
                        ' below only when an address was found.
                        VTLCollect.GFVadnr = CALTEZO.ADRESSE.GetF_ADadnr(CCAdresse, CCName)

                        ' Exchange-Adresse über Redemption auflösen
                        If VTLCollect.GFVadnr = 0 Then
                            Trace.WriteLine("nicht gefunden: " & CCAdresse)
                            Try
                                ' When the plain lookup finds nothing, the recipient's SMTP
                                ' address is read through Redemption at the same index i and
                                ' looked up again. Failures are only traced and leave GFVadnr at
                                ' 0.
                                Dim MSmail As New Redemption.SafeMailItem
                                MSmail.Item = myMailItem

                                Try
                                    Trace.WriteLine("MAIL: " & MSmail.Recipients.Item(i).Fields(&H39FE001E))
                                    CCAdresse = CStr(MSmail.Recipients.Item(i).Fields(&H39FE001E)) '<--- Works like a charm
                                    VTLCollect.GFVadnr = CALTEZO.ADRESSE.GetF_ADadnr(CCAdresse, CCName)
                                Catch ex As System.Exception
                                    Trace.WriteLine("Fehler bei Zugriff auf &H39FE001E :" & ex.ToString)
                                End Try
                                MSmail = Nothing
                            Catch ex As System.Exception
                                PrintLog("MailOut", "* Error resolving EX:" + ex.ToString)
                            End Try
                        End If
                        PrintLog("MailIn", "Adresse: " & CCAdresse & " | Name: " & CCName)

                        ' Recipients that still resolve to 0 are skipped with just the log line
                        ' above; they neither stop the case nor add a row.
                        If VTLCollect.GFVadnr <> 0 Then
                            VTLCollect.GFVsort = ADRESSE.GetF_ADsube(VTLCollect.GFVadnr, True)
                            VTLCollect.GFVzuskennz = "P"
                            VTLCollect.GFVkopie = 0

                            PrintLog("MailIn", "Name " & Format(i, "00") & ": " & VTLCollect.GFVsort)
                            ' A failed insert for any further recipient deletes the whole case,
                            ' not only this row.
                            If VTLCollect.Insert_GFALL_VTL_nocheck(VTLCollect) = False Then
                                PrintLog("MailIn", "-Error bei Insert_GFALL_VTL (insert weitere)")
                                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                                lerrorerl = True
                                GoTo Next_MailItem
                            End If
                            Kopieverteiler_schreiben(VTLCollect)
                        End If
                    Next
                End If

            Catch e As System.Exception
                MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_VTL (2) ...")
                PrintLog("MailIn", "-Except:Writing GFALL_VTL (2) - " & e.ToString)

                ' Delete the GF from the database
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                lerrorerl = True
                GoTo Next_MailItem
            End Try
            '##############################################################

            ' VTL beendet
            ' Jetzt sollte der Absender auch drin stehen
            '##############################################################
            Trace.WriteLine("MailIn" & vbTab & "... GFALL_VTL fertig geschrieben")
            ' The distribution step is finished here; only the case record is used from now on.
            VTLCollect = Nothing
            Trace.WriteLine("MailIn" & vbTab & "... Body aufbereiten")

            'Bezeichnung und Bemerkungstext (= Betreff und Bodytext der eMail)
            NewGFall.GFbezeichnung = LTrim(Left(myMailItem.Subject, 100))
            If lclass = Outlook.OlObjectClass.olMail Then
                ' Extract_Bodytext has a mail overload and an appointment overload; the class
                ' decides which one fills the remark.
                NewGFall.GFbemerkung = Extract_Bodytext(myMailItem)
            End If
            ' Only mails and appointments get a remark text from the body.
            If lclass = Outlook.OlObjectClass.olAppointment Then
                NewGFall.GFbemerkung = Extract_Bodytext(myApptItem)
            End If
            ' Now is only the fallback. Mails take ReceivedTime and appointments their Start, so
            ' the dialog opens with the item's own date.
            NewGFall.GFdatum = Now
            If lclass = Outlook.OlObjectClass.olMail Then
                NewGFall.GFdatum = myMailItem.ReceivedTime
                'Geschäftsfallvorlagen-Nr
                NewGFall.GFgfvorlagenr = -2
                NewGFall.GFvbez = "eMail"

                ' Template numbers by type: received mail -2 "eMail", sent mail -3 "eMail Out",
                ' appointment -4 "Termin".
                If MailIn = True Then
                    NewGFall.GFgfvorlagenr = -3
                    NewGFall.GFvbez = "eMail Out"
                End If
            Else
                NewGFall.GFdatum = myApptItem.Start
                NewGFall.GFgfvorlagenr = -4
                NewGFall.GFvbez = "Termin"
            End If

            ' Sorting, category and class start as "0". Only category is passed to the dialog, and
            ' the dialog's values replace category and class below.
            NewGFall.GFsortierung = "0"

            'Kategorie
            NewGFall.GFkategorie = "0"
            NewGFall.GFklasse = "0"

            ' Show Geschäftsfall
            Dim GFitem As New ValneRex.GFALL_DTL_show(CLng(lclass), CStr(NewGFall.GFgfnummer), NewGFall.GFbezeichnung, NewGFall.GFbemerkung, NewGFall.GFdatum, NewGFall.GFprojektnr, NewGFall.GFkategorie)
            ' The dialog reports through the shared gCmdRC; "exit" is a user cancel. The case
            ' number is already allocated, so it is deleted here.
            If gCmdRC = "exit" Then
                PrintLog("MailIn", "---Exit: Benutzerabbruch")

                ' Delete the GF from the database
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                GFitem = Nothing
                lerrorerl = True
                GoTo Next_MailItem
            End If
            PrintLog("MailIn", "GFall " & NewGFall.GFgfnummer & " | " & NewGFall.GFbezeichnung)

            'Bezeichnung und Bemerkungstext (= Betreff und Bodytext der eMail)
            NewGFall.GFbezeichnung = GFitem.GFXbezeichnung
            NewGFall.GFbemerkung = GFitem.GFXbemerkung
            'Datum verändert ?
            NewGFall.GFdatum = GFitem.GFXdatum
            'Sortierungswert 
            NewGFall.GFsortierung = "0"
            ' Values edited in the dialog replace the prepared defaults, while sorting is forced
            ' back to "0". Project, defect id and confidentiality come only from the dialog.
            NewGFall.GFprojektnr = GFitem.GFXprojektnr
            'Kategorie
            NewGFall.GFkategorie = GFitem.GFXkategorie
            NewGFall.GFklasse = GFitem.GFXklasse
            NewGFall.GFmangelId = GFitem.GFXmangelid
            NewGFall.GFvertraulich = GFitem.GFXvertraulich
            '------------
            'Löschen nach Erstellung als GF
            CHKmaildelete = GFitem.GFXmaildelete
            ' These three dialog choices go into shared fields, which the deletion, forward and
            ' reply steps after the database writes read.
            CHKmailforward = GFitem.GFXforward
            CHKmailreply = GFitem.GFXreply

            '------------
            If lclass = Outlook.OlObjectClass.olAppointment Then
                ' The appointment is stamped with the company and case number, for example
                ' FirmaAktuell "12" and case 4711 give "*12|4711". It is saved at once, while the
                ' case rows are still being written.
                myApptItem.BillingInformation = "*" & FirmaAktuell & "|" & NewGFall.GFgfnummer
                myApptItem.Save()
            End If

        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: GFALL_DTL ...")
            PrintLog("MailIn", "-Except:GFALL-Eingabe - " & e.ToString)
            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try
        '###############################################################
        ' Create Store with Blob
        '###############################################################

        ' Instanz der StoreKlasse
        Dim newSTORE As New SYSTORE
        Dim filename As String
        Try
            'Store als MSG-Datei im Temp-Verzeichnis anlegen
            If Len(myMailItem.EntryID) > 32 Then
                ' Long EntryIDs are cut to their last 20 characters to keep the temp file name
                ' short; a 140-character id yields Substring(120). Shorter ids are used whole.
                filename = gUserApplPath & "\temp\" & myMailItem.EntryID.Substring(myMailItem.EntryID.Length - 20) & ".msg"
            Else
                filename = gUserApplPath & "\temp\" & myMailItem.EntryID & ".msg"
            End If
            ' CreateDirectory does nothing when the folder exists. It must run before SaveAs,
            ' which cannot create missing folders.
            Directory.CreateDirectory(gUserApplPath & "\temp")

            If lclass = Outlook.OlObjectClass.olMail Then
                ' SaveAs without a type argument writes the item in Outlook's default .msg format
                ' to the temp path.
                myMailItem.SaveAs(filename)
            End If
            If lclass = Outlook.OlObjectClass.olAppointment Then
                myApptItem.SaveAs(filename)
            End If

        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: Save as ...")
            PrintLog("MailIn", "-Except:Mail speichern - " & e.ToString)

            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try


        ' Create the information about the file copied to the store
        Dim storeFile As FileInfo = New System.IO.FileInfo(filename)

        Try
            ' Get a unique store id
            lstoreid = A_BO.GetNewRecordID("ST")

            ' A second record id, from the "ST" sequence, names the stored document together with
            ' the case number and title. The same lstoreid links the SYSTORE row and the GFALL_AKT
            ' row below.
            lstoredocname = GCON.syFunktionen.CreateFileName(0, NewGFall.GFgfnummer, lstoreid, "GF", NewGFall.GFbezeichnung) & ".msg"

            ' gFilePath is joined by plain concatenation, so it must already end with a path
            ' separator.
            lstoredocfile = gFilePath & lstoredocname

            Trace.WriteLine("SavedMsgFile=" & filename)
            Trace.WriteLine("DocAblage=" & lstoredocfile)


            'store the file in Pelvetor store - dir /pelvetor/docablage
            FileCopy(filename, lstoredocfile)

            ' Delete the file in the temp dir
            If storeFile.Exists Then
                ' Delete the file in temp after copying to store directory
                storeFile.Delete()
            End If

        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: Filecopy ...")
            PrintLog("MailIn", "-Except:Mailfile Copy - " & e.ToString)
            ' A failed copy deletes the case; the temp file is not removed on this path.
            storeFile = Nothing
            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try

        'Documentenparameter setzen
        Try
            'Store-id
            newSTORE.STstoreid = lstoreid
            newSTORE.SThnr = 1
            'Title of stored file - if none given use GF title (if len>100 cut it off)
            newSTORE.STtitel = Left(myMailItem.Subject, 100)
            If newSTORE.STtitel = "" Then newSTORE.STtitel = NewGFall.GFbezeichnung
            'Current date to store created
            newSTORE.STdatum = Microsoft.VisualBasic.Now
            'Saved file name
            newSTORE.STfileorig = filename
            ' only storename (262/32167/31061.doc)
            newSTORE.STfilename = lstoredocname
            'Size of stored file
            newSTORE.STfilesize = storeFile.Length
            'Extension of file: For example, doc
            newSTORE.STfiletype = storeFile.Extension.Substring(1, Len(storeFile.Extension) - 1)

            ' Save the new document record
            If newSTORE.Insert_SYSTORE(newSTORE) = False Then
                ' Without a SYSTORE row the copied file has no record, so the case is deleted and
                ' processing stops.
                PrintLog("MailIn", "-Error bei Insert_SYSTORE")
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                lerrorerl = True
                GoTo Next_MailItem
            End If

        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: write syStore ...")
            PrintLog("MailIn", "-Except:Writing SYSTORE - " & e.ToString)

            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try

        '###############################################################
        ' Create GF-Akt
        '###############################################################

        ' Instanz der AktKlasse
        Dim NewAkt As New GFALL_AKT

        'geladenen FileType in Geschäftsfall eintragen
        NewGFall.GFfiletype = newSTORE.STfiletype
        ' The GFALL row is written only after the file and its store row exist, so it can take the
        ' file type: extension ".msg" minus its dot via Substring(1, 3) gives "msg".
        Try
            'Dokument zusammen mit dem zugehörigen Geschäftsfall abspeichern
            If NewGFall.Insert_GFALL(NewGFall) = False Then
                PrintLog("MailIn", "-Error bei Insert_GFALL")
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                lerrorerl = True
                GoTo Next_MailItem
            End If

        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL ...")
            PrintLog("MailIn", "-Except:Writing GFALL - " & e.ToString)
            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try

        Try
            NewAkt.GFAgfnummer = NewGFall.GFgfnummer
            NewAkt.GFApos = 1
            ' The act title keeps 50 characters of the subject, while the case title keeps 100; an
            ' empty result falls back to the case title.
            NewAkt.GFAbezeichnung = LTrim(Left(myMailItem.Subject, 50))
            ' if no subject, then use the GF title
            If NewAkt.GFAbezeichnung = "" Then NewAkt.GFAbezeichnung = NewGFall.GFbezeichnung
            NewAkt.GFAart = "E"
            'Saved file name
            NewAkt.GFAvorlage = filename
            NewAkt.GFAjournal = -1
            ' GFAstoreid points the act at the SYSTORE row written above, and GFAvorlage keeps the
            ' temp path, which no longer holds a file after the copy.
            NewAkt.GFAstoreid = lstoreid

            ' Save the GF-Akt
            If NewAkt.Insert_GFALL_AKT(NewAkt) = False Then
                PrintLog("MailIn", "-Error bei Insert_GFALL_AKT")
                ' Delete the GF from the database
                Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
                lerrorerl = True
                GoTo Next_MailItem
            End If


        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_AKT ...")
            PrintLog("MailIn", "-Except:Writing GFALL_AKT - " & e.ToString)
            ' Delete the GF from the database
            Geschäftsfall_löschen(NewGFall.GFgfnummer, 0)
            lerrorerl = True
            GoTo Next_MailItem
        End Try
        '###############################################################
        ' Message aufräumen
        '###############################################################

        ' jetzt queue füllen und löschen
        Try
            ' Deletion is only queued in ItemDelete; the mail stays in Outlook here. Errors are
            ' swallowed and do not change the result, and appointments are never queued.
            If lclass = Outlook.OlObjectClass.olMail And CHKmaildelete Then
                ItemDelete.Enqueue(myMailItem)
            End If
        Catch e As System.Exception
        End Try


        '###############################################################
        ' Forward, Reply an alle Empfänger oder nur an einen Empfänger
        '###############################################################

        Try
            ' Forward and reply apply only to mails. Both flags can be set, in which case two
            ' separate mails are sent after one dialog.
            If (lclass = Outlook.OlObjectClass.olMail And CHKmailforward) Or
                (lclass = Outlook.OlObjectClass.olMail And CHKmailreply) Then

                Dim aADnr As New ArrayList
                If CHKmailreply Then
                    ' A reply is prefilled with the address from the selection dialog; a forward
                    ' starts with an empty address list.
                    aADnr.Add(ItemADadresse.ErgADadnr)
                End If
                Dim aregAkt As New ArrayList
                ' The new store record is the only attachment entry handed to the send dialog.
                aregAkt.Add(newSTORE)

                Dim frm As New FormWindow
                Dim FOR_REP As New eMailversand
                With frm
                    .BringToFront()

                    ' Neu: eMailversand

                    FOR_REP.eMailversand_show(Me, Nothing, _
                                      CHKmailforward, CHKmailreply, NewGFall.GFprojektnr, aADnr, Nothing, _
                                      aregAkt, NewGFall.GFbezeichnung, "", 0, NewGFall.GFvertraulich, NewGFall.GFkategorie, NewGFall.GFklasse)

                    ' The eMailversand control is filled first and then placed into a FormWindow
                    ' sized to it. ShowDialog blocks until the user closes it.
                    .Controls.Add(FOR_REP)
                    .cmdExit.SendToBack()
                    .cmdExit.TabStop = False
                    .Height = FOR_REP.Height
                    .Width = FOR_REP.Width
                    .Text = "   Mailversand"
                    .BringToFront()
                    .ShowDialog()
                End With
                FOR_REP.Dispose()
                frm.Dispose()

                GC.WaitForPendingFinalizers()
                GC.Collect()

                ' The send dialog reports through gCmdRC; only "ok" sends. The addresses, subject,
                ' body and attachments come from the control's fields.
                If gCmdRC = "ok" Then
                    If CHKmailforward Then
                        ' "WG:" and "AW:" are the German forward and reply prefixes handed to
                        ' SendEmail along with the dialog values.
                        SendEmail(FOR_REP.lProjektnr, FOR_REP.lKategorie, FOR_REP.lTO, FOR_REP.lCC, FOR_REP.lBCC, FOR_REP.lSubject, FOR_REP.lBody, _
                                FOR_REP.lATT, FOR_REP.lMangelId, FOR_REP.ForwardMail, FOR_REP.lVertraulich, "WG:", FOR_REP.lKOP, True, FOR_REP.lKlasse)
                    End If
                    If CHKmailreply Then
                        SendEmail(FOR_REP.lProjektnr, FOR_REP.lKategorie, FOR_REP.lTO, FOR_REP.lCC, FOR_REP.lBCC, FOR_REP.lSubject, FOR_REP.lBody, _
                                FOR_REP.lATT, FOR_REP.lMangelId, FOR_REP.ForwardMail, FOR_REP.lVertraulich, "AW:", FOR_REP.lKOP, True, FOR_REP.lKlasse)
                    End If

                End If
                FOR_REP = Nothing
                frm = Nothing
            End If
        Catch e As System.Exception
            ' Forward and reply failures are shown and logged only: the case stays in the database
            ' and the result is unchanged.
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: Mail Forward")
            PrintLog("MailIn", "-Except:MailForward - " & e.ToString)
        End Try

        '###############################################################
        ' Send an info to a service address mangel
        '###############################################################
        Try
            ' The defect picked in the case dialog set gMangelMailTo to its responsible user's
            ' address; without a pick it is empty. Failures here do not change the return value.
            If gMangelMailTo <> "" Then

                ' The defect notice carries no project, category or attachments, and its body
                ' comes from the shared gMangelMailBody.
                SendEmail(0, 0, gMangelMailTo, "", "", "Pelvetor: Neuer Mangel zugewiesen ...", _
                           gMangelMailBody, New ArrayList, 0, "", "N", "", "", False, "0")
            End If
        Catch e As System.Exception
            MsgBox(e.ToString, MsgBoxStyle.Exclamation, "Error: Sendmail (Mangel)")
            PrintLog("MailIn", "-Except:Sendmail (Mangel) - " & e.ToString)
        End Try

' All early exits and the normal path meet here, apart from the contact branch, which returned
' earlier. Each release is wrapped separately so one failure cannot skip the rest.
Next_MailItem:
        '###############################################################
        ' Objekte aufräumen
        '###############################################################
        Try
            Try
                VTLCollect = Nothing
            Catch ex As System.Exception
            End Try
            Try
                NewAkt = Nothing
            Catch ex As System.Exception
            End Try
            Try
                NewGFall = Nothing
            Catch ex As System.Exception
            End Try
            Try
                newSTORE = Nothing
            Catch ex As System.Exception
            End Try
            ' This clears only the local reference; a mail queued in ItemDelete stays referenced
            ' by the queue.
            myMailItem = Nothing
            myApptItem = Nothing
        Catch ex As System.Exception
        End Try

        '###############################################################
        ' Ende
        '###############################################################
        Pelvetor_store = lerrorerl
    End Function
End Class
