' Archives an outgoing Outlook mail item as a business case (GFALL) in the Pelvetor database. For
' each archived mail it copies the .msg file into the archive folder and writes a SYSTORE file row
' and a GFALL_AKT action row. It also writes GFALL_VTL distribution rows for the recipients that
' resolve to an address number. The item's BillingInformation and Mileage properties choose the
' route: a pipe-separated tag of 5 to 7 fields plus a Mileage value is archived automatically,
' while other mails can reach a manual route that asks the user and opens a GFALL_DTL_show dialog
' first. Stages are chained by GoTo labels: MailIn marks the item as handled and may delete it,
' MailExit only releases it and closes the database.
Imports System.Windows.Forms
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports CALTEZO
Imports System.Data.OleDb
Imports GCON
Imports ValneRex

Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Item may be any Outlook object; module flags such as CHKmaildelete, CHKoutgoingMail,
    ''' CHKPelvetorContactsOnly and the paths gFilePath and gUserApplPath are shared with the rest
    ''' of Connect and steer the run.
    ''' </summary>
    Private Sub Pelvetor_Send(ByVal Item As Object)
        Dim maileml() As String
        Dim Kategorie, Vertraulich, Klasse, Verknuepfung, filename As String
        Dim FirmaNr, GFnummer, ProjektNr, MangelId, storeid As Long
        Dim Filepath, MailArchiv As String
        Dim GFx As New GFALL
        Dim GFAx As New GFALL_AKT
        Dim SYSx As New SYSTORE
        ' Reset per call so that deletion at MailIn only follows from a successful archive in this
        ' run, never from a flag left by an earlier item.
        CHKmaildelete = False
        Dim origMSGFilepath As String
        Dim manualMailDelete As Boolean = False

        Dim MailToBeSend As Outlook.MailItem
        Try
            ' CType throws for any object that is not a MailItem, and the sub returns before
            ' logging or touching the database.
            MailToBeSend = CType(Item, Outlook.MailItem)
        Catch
            Exit Sub
        End Try

        If MailToBeSend Is Nothing Then
            'tut nichts mehr hier
        Else
            'Pelvetor-Mail wird über GFEMAIL- oder Pelvetor-Empfänger unterdrückt
            Try
                ' Items tagged "GF-EMAIL" are skipped before any log line; a failure reading the
                ' property is swallowed and processing continues.
                If MailToBeSend.BillingInformation = "GF-EMAIL" Then Exit Sub
                If MailToBeSend.BillingInformation = "*Pelvetor*" Then Exit Sub
            Catch ex As Exception
            End Try

            PrintLog("-------", "--------------------------------------------------------")
            PrintLog("MailOut", Now.ToShortTimeString & " | " & Now.ToShortDateString)

            Try
                PrintLog("MailOut", "Sender : " & MailToBeSend.SenderEmailAddress)
            Catch ex As Exception
                PrintLog("MailOut", "Sender : " & ex.ToString())
                ' Returning here skips MailExit, which is harmless because no database connection
                ' has been opened yet.
                Exit Sub
            End Try
            Try
                PrintLog("MailOut", "Subject: " & MailToBeSend.Subject)
            Catch ex As Exception
                PrintLog("MailOut", "Subject: " & ex.ToString())
                Exit Sub
            End Try
            Try
                ' The tag is split on "|"; for example "7|120|B|0|N" gives 5 fields. A Nothing
                ' BillingInformation throws here, and the catch sends the mail to the manual route
                ' when CHKoutgoingMail is set, otherwise straight to MailIn where it is marked as
                ' handled without being archived.
                maileml = MailToBeSend.BillingInformation.Split("|")
            Catch ex As Exception
                If CHKoutgoingMail Then 'Kontakte nicht lesen beim AnmeldeCheck und Settingsanzeige
                    GoTo MailMustBeOut
                Else
                    GoTo MailIn
                End If
            End Try
            If maileml Is Nothing Then
                If CHKoutgoingMail Then
                    GoTo MailMustBeOut
                Else
                    GoTo MailIn
                End If
            End If

            PrintLog("MailOut", "Pelvetor: " & MailToBeSend.BillingInformation)

            'Pelvetor (GF-Vorlage)
            If maileml.Length < 5 Then
                ' Fewer than 5 fields, for example an empty tag or "abgelehnt" (both 1 field),
                ' goes to the manual route only when CHKoutgoingMail is set; otherwise MailExit
                ' leaves the item unmarked.
                If CHKoutgoingMail Then
                    GoTo MailMustBeOut
                Else
                    GoTo MailExit
                End If
            End If
            ' More than 7 fields is handled the same way as too few.
            If maileml.Length > 7 Then
                If CHKoutgoingMail Then
                    GoTo MailMustBeOut
                Else
                    GoTo MailExit
                End If
            End If

            Try
                ' With an empty Mileage the mail goes to the manual route even though its tag has
                ' a valid field count; if reading Mileage fails, the error is ignored and the
                ' automatic route continues.
                If Len(MailToBeSend.Mileage) = 0 Then GoTo MailMustBeOut
            Catch ex As Exception
            End Try

            'gehört nach Pelvetor
            'Belegdaten aus aktuellem Mailfile übernehmen
            FirmaNr = CLng(maileml(0))
            ' Fields 0, 1 and 3 pass through CLng and must be numeric, field 2 stays text. Trace:
            ' "7|120|B|0|N" gives FirmaNr 7, ProjektNr 120, Kategorie "B", MangelId 0.
            ProjektNr = CLng(maileml(1))
            Kategorie = maileml(2)
            MangelId = CLng(maileml(3))
            Try
                Vertraulich = maileml(4)
            Catch ex As Exception
                Vertraulich = "N"
            End Try
            ' Fields 5 and 6 are optional: indexing past the array end throws and the catch
            ' supplies the default. With 5 fields Verknuepfung becomes "" and Klasse "0"; with 6
            ' fields only Klasse defaults.
            Try
                Verknuepfung = maileml(5)
            Catch ex As Exception
                Verknuepfung = ""
            End Try
            Try
                Klasse = maileml(6)
            Catch ex As Exception
                Klasse = "0"
            End Try
            'DB-Verbindung auf Mailempfänger anpassen:
            Try
                Try
                    PrintLog("MailOut", ".. Switch DB-Connections")
                    ' The database is switched to the company from field 0; a False result or an
                    ' exception ends at MailIn, so the item is still marked as done without being
                    ' archived.
                    If SwitchPelvetorDB(FirmaNr) Then
                    Else
                        PrintLog("MailOut", "-- Exit: DB-Switch failed")
                        GoTo MailIn
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                    PrintLog("MailOut", "* Except on DB-Switch - " & ex.ToString())
                    GoTo MailIn
                End Try
                Try
                    ' Duplicate guard: if Mileage names a GF number that Read_GFALL finds, the
                    ' mail is only marked at MailIn. When nothing is found, GFx is replaced
                    ' because Read_GFALL returned Nothing. A non-numeric Mileage makes CLng throw,
                    ' the catch only logs, and GFnummer stays 0 so a new number is drawn below.
                    GFnummer = CLng(MailToBeSend.Mileage)
                    GFx = GFx.Read_GFALL(GFnummer)
                    If GFx Is Nothing Then
                    Else
                        GoTo MailIn
                    End If
                    GFx = New GFALL
                Catch ex As Exception
                    PrintLog("MailOut", "* Except on Mileage - " & ex.ToString())
                End Try

                'origMSGFilepath
                Try
                    ' Temp file name: an EntryID longer than 32 characters contributes only its
                    ' last 20 characters, for example characters 29 to 48 of a 48-character ID;
                    ' shorter IDs are used whole. The temp folder is created first so SaveAs has a
                    ' target.
                    If Len(MailToBeSend.EntryID) > 32 Then
                        origMSGFilepath = gUserApplPath & "\temp\" & MailToBeSend.EntryID.Substring(MailToBeSend.EntryID.Length - 20) & ".msg"
                    Else
                        origMSGFilepath = gUserApplPath & "\temp\" & MailToBeSend.EntryID & ".msg"
                    End If
                    System.IO.Directory.CreateDirectory(gUserApplPath & "\temp")
                    MailToBeSend.SaveAs(origMSGFilepath)
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Save as ...")
                    PrintLog("MailOut", "* Except on MailSaveAs - " & ex.ToString())
                    GoTo MailIn
                End Try
                ' Built after SaveAs; its Length and Extension fill the SYSTORE row below.
                Dim FIx As IO.FileInfo = New System.IO.FileInfo(origMSGFilepath)

                'Mailfile in Pelvetor-Archiv ablegen
                Try
                    ' GFnummer 0 (no usable Mileage) gets a fresh GF ID, and every archived file
                    ' gets a fresh store ID. The archive name comes from CreateFileName with the
                    ' case number, store ID and the first 100 subject characters plus ".msg", and
                    ' the temp copy is removed after copying.
                    If GFnummer = 0 Then GFnummer = A_BO.GetNewRecordID("GF")
                    storeid = A_BO.GetNewRecordID("ST")
                    filename = CreateFileName(0, GFnummer, storeid, "GF", Left(MailToBeSend.Subject, 100)) & ".msg"

                    MailArchiv = gFilePath & filename
                    FileCopy(origMSGFilepath, MailArchiv)
                    If FIx.Exists Then FIx.Delete()
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Filecopy ...")
                    PrintLog("MailOut", " * Except on Mailfile Copy - " & ex.ToString())
                    GoTo MailIn
                End Try

                'Mailfile-Satz zu Geschäftsfall
                Try
                    ' The SYSTORE row ties storeid to the archived file; STfiletype drops the
                    ' leading dot of the extension, so ".msg" becomes "msg".
                    SYSx.STstoreid = storeid
                    SYSx.SThnr = 1
                    SYSx.STtitel = Left(MailToBeSend.Subject, 100)
                    SYSx.STdatum = Now
                    SYSx.STfileorig = origMSGFilepath
                    SYSx.STfilename = filename
                    SYSx.STfilesize = FIx.Length
                    SYSx.STfiletype = FIx.Extension.Substring(1, Len(FIx.Extension) - 1)

                    ' From the GFALL insert onward, each failure calls A_BO.Geschäftsfall_löschen
                    ' with the case number before going to MailIn; failures up to this point do
                    ' not.
                    If SYSx.Insert_SYSTORE(SYSx) Then
                    Else
                        PrintLog("MailOut", "* Error bei Insert_SYSTORE")
                        GoTo MailIn
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write syStore ...")
                    PrintLog("MailOut", "* Except on Writing SYSTORE - " & ex.ToString())
                    GoTo MailIn
                End Try

                'MailHauptsatz
                Try
                    ' Template number -3 with "eMail Out" marks the case as an outgoing mail; the
                    ' description is the first 100 subject characters with leading blanks trimmed,
                    ' and the remark is the text from Extract_Bodytext.
                    GFx.GFgfnummer = GFnummer
                    GFx.GFgfvorlagenr = -3 'eMailImport
                    GFx.GFvbez = "eMail Out"
                    GFx.GFbezeichnung = LTrim(Left(MailToBeSend.Subject, 100))
                    GFx.GFbemerkung = Extract_Bodytext(MailToBeSend)
                    'Prüfen ob manuelles Mail drauf ist, sonst Vorlagen-Defaultwerte verwenden
                    Try
                        GFx.GFprojektnr = ProjektNr
                    Catch
                        GFx.GFprojektnr = 0
                    End Try
                    Try
                        GFx.GFkategorie = Kategorie
                    Catch
                        GFx.GFkategorie = "0"
                    End Try

                    Try
                        GFx.GFmangelId = MangelId
                    Catch
                        GFx.GFmangelId = 0
                    End Try

                    Try
                        GFx.GFvertraulich = Vertraulich
                    Catch
                        GFx.GFvertraulich = "N"
                    End Try
                    Try
                        GFx.GFklasse = Klasse
                    Catch
                        GFx.GFklasse = "0"
                    End Try

                    GFx.GFdatum = Date.Now
                    GFx.GFsortierung = "0"
                    ' Taken from the SYSTORE row, so the file row must be filled before the case
                    ' row.
                    GFx.GFfiletype = SYSx.STfiletype

                    If GFx.Insert_GFALL(GFx) Then
                    Else
                        PrintLog("MailOut", "* Error bei Insert_GFALL")
                        GoTo MailIn
                    End If
                    PrintLog("MailOut", "GFall " & GFx.GFgfnummer & " | " & GFx.GFbezeichnung)
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL ...")
                    PrintLog("MailOut", "* Except on Writing GFALL - " & ex.ToString())
                    A_BO.Geschäftsfall_löschen(GFnummer, 0)
                    GoTo MailIn
                End Try

                'Email als Geschäftsfallaktion
                Try
                    ' The action row is position 1 with art "D" on this route, while the manual
                    ' route writes "E"; its title is limited to 50 subject characters.
                    With GFAx
                        .GFAgfnummer = GFnummer
                        .GFApos = 1
                        .GFAbezeichnung = LTrim(Left(MailToBeSend.Subject, 50))
                        .GFAart = "D"
                        .GFAvorlage = origMSGFilepath
                        .GFAjournal = -1
                        .GFAstoreid = storeid
                    End With
                    If GFAx.Insert_GFALL_AKT(GFAx) Then
                    Else
                        PrintLog("MailOut", "* Error bei Insert_GFALL_AKT")
                        A_BO.Geschäftsfall_löschen(GFnummer, 0)
                        GoTo MailIn
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_AKT ...")
                    PrintLog("MailOut", "* Except on Writing GFALL_AKT - " & ex.ToString())
                    A_BO.Geschäftsfall_löschen(GFnummer, 0)
                    GoTo MailIn
                End Try

                'Geschäftsfallverteiler
                Try
                    Dim r As GFALL_VTL
                    Dim i2 As Integer
                    ' Recipients is a 1-based collection, and the same index i2 is reused for the
                    ' Redemption lookup below.
                    For i2 = 1 To MailToBeSend.Recipients.Count
                        r = New GFALL_VTL
                        PrintLog("MailOut", "Recv " & Format(i2, "00") & ": " & MailToBeSend.Recipients(i2).Address)
                        PrintLog("MailOut", "Name " & Format(i2, "00") & ": " & MailToBeSend.Recipients(i2).Name)

                        'Adresse aus Mail ermitteln
                        Dim tmpAdresse As String = MailToBeSend.Recipients(i2).Address
                        Dim tmpName As String = MailToBeSend.Recipients(i2).Name
                        If Left(tmpAdresse, 1) = "'" Then
                            tmpAdresse = tmpAdresse.Substring(1, tmpAdresse.Length - 2)
                        End If
                        If Len(tmpName) > 0 Then
                            tmpName = tmpName.Replace("'", "")
                        End If
                        r.GFVgfnummer = GFnummer
                        r.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                        'Empfänger nicht gefunden: Exchange?
                        If r.GFVadnr = 0 Then
                            System.Diagnostics.Trace.WriteLine("nicht gefunden: " & tmpAdresse)
                            Try
                                Dim SafeMailItem As New Redemption.SafeMailItem
                                SafeMailItem.Item = Item
                                Try
                                    System.Diagnostics.Trace.WriteLine("MAIL: " & SafeMailItem.Recipients.Item(i2).Fields(&H39FE001E))
                                    tmpAdresse = SafeMailItem.Recipients.Item(i2).Fields(&H39FE001E)
                                    r.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                                Catch ex As Exception
                                    System.Diagnostics.Trace.WriteLine("Fehler bei Zugriff auf &H39FE001E :" & ex.ToString())
                                End Try

                                SafeMailItem = Nothing
                            Catch ex As Exception
                                PrintLog("MailOut", "* Error resolving EX:" & ex.ToString)
                            End Try
                        End If
                        PrintLog("MailOut", "Adresse: " & tmpAdresse & " | Name: " & tmpName)
                        ' Recipients still at 0 get no distribution row.
                        If r.GFVadnr = 0 Then
                            'tut nichts, nicht auf Pelvetor-Empfängerliste
                        Else
                            ' Resolved recipients get a row with GFVsort from GetF_ADsube, marker
                            ' "P" and GFVkopie 0. A failed insert deletes the case and ends at
                            ' MailIn; after a successful insert the row is passed on to
                            ' Kopieverteiler_schreiben.
                            r.GFVsort = ADRESSE.GetF_ADsube(r.GFVadnr, True)
                            r.GFVzuskennz = "P"
                            r.GFVkopie = 0
                            PrintLog("MailOut", "Pelvetor: ==> " & r.GFVsort)
                            If r.Insert_GFALL_VTL_nocheck(r) Then
                            Else
                                PrintLog("MailOut", "* Error bei Insert_GFALL_VTL")
                                A_BO.Geschäftsfall_löschen(GFnummer, 0)
                                GoTo MailIn
                            End If
                            Kopieverteiler_schreiben(r)
                        End If
                    Next
                    'Verknüpfungsverteiler hinzugefügt falls angehangen von Item6 (BillingInformation)
                    Dim zRecip() As String
                    Try
                        ' Tag field 5 holds ";"-separated address numbers. For example "12;45"
                        ' adds rows for 12 and 45 with GFVkopie -1. Insert failures here are only
                        ' logged, and the inner catch keeps errors in this block from aborting the
                        ' archive.
                        If Not (Verknuepfung = "") Then
                            zRecip = Verknuepfung.Split(";")
                            If zRecip.Length > 0 Then
                                For i2 = 1 To zRecip.Length
                                    Dim rGFVVerknd As New GFALL_VTL
                                    rGFVVerknd.GFVgfnummer = GFnummer
                                    rGFVVerknd.GFVadnr = zRecip(i2 - 1)
                                    rGFVVerknd.GFVsort = ADRESSE.GetF_ADsube(rGFVVerknd.GFVadnr, True)
                                    rGFVVerknd.GFVzuskennz = "P"
                                    rGFVVerknd.GFVkopie = -1
                                    PrintLog("MailOut", "Pelvetor: ==> " & rGFVVerknd.GFVsort & "(Verknüpfung)")
                                    If rGFVVerknd.Insert_GFALL_VTL_nocheck(rGFVVerknd) Then
                                    Else
                                        PrintLog("MailOut", "* Error bei Insert_GFALL_VTL")
                                    End If
                                Next
                            End If
                        End If
                    Catch exZ As Exception
                        PrintLog("MailOut", "* Fehler bei Zugriff auf BillingInformation-Element6 " & exZ.ToString())
                    End Try
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_VTL ...")
                    PrintLog("MailOut", "* Except on Writing GFALL_VTL - " & ex.ToString())
                    A_BO.Geschäftsfall_löschen(GFnummer, 0)
                    GoTo MailIn
                End Try

                ' Only after every stage has succeeded does the gDeleteMailOut setting decide
                ' whether MailIn deletes the item.
                CHKmaildelete = gDeleteMailOut

            Catch ex As Exception 'Quit for Billinginfo-Format = ? als Defaultwert 0
                ' Anything escaping the stages above lands here and goes to MailExit, so the item
                ' is left unmarked.
                PrintLog("MailOut", "Pelvetor: FALSE")
                GoTo MailExit
            End Try

            ' The automatic route ends by marking the item at MailIn.
            GoTo MailIn

MailMustBeOut:
            Try
                ' The manual route opens the connection with ConnectPelvetorDB instead of
                ' switching by company; if that fails, the item is marked at MailIn without a
                ' prompt.
                If Not ConnectPelvetorDB() Then
                    PrintLog("MailOut", "---Exit: DB-Verbindung nicht aufgebaut")
                    GoTo MailIn
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                PrintLog("MailOut", "-Except: DB-Connect - " & ex.ToString())
                GoTo MailIn
            End Try
MailOUTNichtPelvetor:
            Trace.WriteLine("Manuell? nur Pelvetor-Kontakte = " & CHKPelvetorContactsOnly)
            ' With the contacts-only setting, the user is asked only if at least one recipient
            ' resolves to an address; the loop jumps out at the first hit. If none resolve,
            ' MailExit leaves the item unmarked and writes nothing. Without the setting, every
            ' mail reaching this point is offered to the user.
            If CHKPelvetorContactsOnly Then
                'mindestens ein Empfänger ist Pelvetor-Kontakt: kurz fragen ...
                PrintLog("MailOut", "Anzahl Empfänger = " & MailToBeSend.Recipients.Count)
                Dim j As Long
                For j = 1 To MailToBeSend.Recipients.Count
                    Dim rGFV As New GFALL_VTL

                    PrintLog("MailOut", "Recv " & Format(j, "00") & ": " & MailToBeSend.Recipients(j).Address)
                    PrintLog("MailOut", "Name " & Format(j, "00") & ": " & MailToBeSend.Recipients(j).Name)

                    'Adresse aus Mail ermitteln
                    Dim tmpAdresse As String = MailToBeSend.Recipients(j).Address
                    Dim tmpName As String = MailToBeSend.Recipients(j).Name
                    If Left(tmpAdresse, 1) = "'" Then
                        tmpAdresse = tmpAdresse.Substring(1, tmpAdresse.Length - 2)
                    End If
                    If Len(tmpName) > 0 Then
                        tmpName = tmpName.Replace("'", "")
                    End If

                    ' Same address cleanup and Redemption fallback as on the automatic route, but
                    ' errors are silently ignored.
                    rGFV.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                    'Empfänger nicht gefunden: Exchange?
                    If rGFV.GFVadnr = 0 Then
                        Trace.WriteLine("nicht gefunden: " & tmpAdresse)
                        Try
                            Dim SafeMailItem As New Redemption.SafeMailItem
                            SafeMailItem.Item = Item
                            Try
                                Trace.WriteLine("MAIL: " & SafeMailItem.Recipients.Item(j).Fields(&H39FE001E))
                                tmpAdresse = SafeMailItem.Recipients.Item(j).Fields(&H39FE001E)
                                rGFV.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                            Catch ex As Exception
                            End Try

                            SafeMailItem = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                    Trace.WriteLine("rGFV.GFVadnr = " & rGFV.GFVadnr)
                    If rGFV.GFVadnr <> 0 Then 'Mail-Empfänger in Pelvetor-Adressen gefunden
                        GoTo MailOUTFrage
                    End If
                Next
                GoTo MailExit
            End If

MailOUTFrage:
            Try
                ' The prompt names the first recipient only; with no recipients, Recipients(1)
                ' throws and the catch goes to MailExit.
                Dim varMailCheck = MsgBox("Das Email an " & vbTab & MailToBeSend.Recipients(1).Name & vbTab & ChrW(&HA0) & vbCrLf & "mit dem Betreff " & vbTab _
                       & MailToBeSend.Subject & vbTab & ChrW(&HA0) & vbCrLf & vbCrLf & "wurde nicht aus Pelvetor erstellt.   Soll es in Pelvetor abgelegt werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Email in Pelvetor ablegen?")
                If varMailCheck = MsgBoxResult.No Then 'Exit
                    ' On No, the subject gets a U+00A0 appended and the tag becomes "abgelehnt", a
                    ' single-field value, and the item is saved without any database record.
                    MailToBeSend.Subject = MailToBeSend.Subject & ChrW(&HA0)
                    MailToBeSend.BillingInformation = "abgelehnt"
                    MailToBeSend.Save()
                    GoTo MailExit
                End If
            Catch ex As Exception
                PrintLog("MailOut", "-Except:AskForOutgoingMail - " & ex.ToString())
                GoTo MailExit
            End Try

MailOUTPelvetor:
            Try
                ' The new GF number is drawn first because the distribution rows written next
                ' reference it before the GFALL row exists.
                GFx.GFgfnummer = A_BO.GetNewRecordID("GF")
                'User-Verteiler:
                Try
                    ' Unknown recipients are skipped. A failed insert deletes the rows already
                    ' written and goes to MailIn.
                    Dim i As Integer
                    For i = 1 To MailToBeSend.Recipients.Count
                        Dim rGFUSER As New GFALL_VTL
                        Dim tmpAdresse As String = MailToBeSend.Recipients(i).Address
                        Dim tmpName As String = MailToBeSend.Recipients(i).Name
                        If Left(tmpAdresse, 1) = "'" Then
                            tmpAdresse = tmpAdresse.Substring(1, tmpAdresse.Length - 2)
                        End If
                        If Len(tmpName) > 0 Then
                            tmpName = tmpName.Replace("'", "")
                        End If

                        rGFUSER.GFVgfnummer = GFx.GFgfnummer
                        rGFUSER.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                        'Empfänger nicht gefunden: Exchange?
                        If rGFUSER.GFVadnr = 0 Then
                            System.Diagnostics.Trace.WriteLine("nicht gefunden: " & tmpAdresse)
                            Try
                                Dim SafeMailItem As New Redemption.SafeMailItem
                                SafeMailItem.Item = Item
                                Try
                                    System.Diagnostics.Trace.WriteLine("MAIL: " & SafeMailItem.Recipients.Item(i).Fields(&H39FE001E))
                                    tmpAdresse = SafeMailItem.Recipients.Item(i).Fields(&H39FE001E)
                                    rGFUSER.GFVadnr = ADRESSE.GetF_ADadnr(tmpAdresse, tmpName)
                                Catch ex As Exception
                                    System.Diagnostics.Trace.WriteLine("Fehler bei Zugriff auf &H39FE001E :" & ex.ToString())
                                End Try

                                SafeMailItem = Nothing
                            Catch ex As Exception
                                PrintLog("MailOut", "* Error resolving EX:" & ex.ToString)
                            End Try
                        End If
                        PrintLog("MailOut", "Adresse: " & tmpAdresse & " | Name: " & tmpName)
                        If rGFUSER.GFVadnr = 0 Then
                            'Absender nicht gefunden: ignorieren
                        Else
                            rGFUSER.GFVsort = ADRESSE.GetF_ADsube(rGFUSER.GFVadnr, True)
                            rGFUSER.GFVzuskennz = "P"
                            rGFUSER.GFVkopie = 0
                            PrintLog("MailOut", "Name " & Format(i, "00") & ": " & rGFUSER.GFVsort)
                            If rGFUSER.Insert_GFALL_VTL_nocheck(rGFUSER) Then
                            Else
                                PrintLog("MailOut", "-Error bei Insert_GFALL_VTL (insert weitere)")
                                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                                GoTo MailIn
                            End If
                            Kopieverteiler_schreiben(rGFUSER)
                        End If
                    Next

                    'Verknüpfungsverteiler hinzugefügt falls angehangen von Item6 (BillingInformation)
                    Dim zRecip() As String
                    Try
                        If Not (Verknuepfung = "") Then
                            zRecip = Verknuepfung.Split(";")
                            If zRecip.Length > 0 Then
                                For i = 1 To zRecip.Length
                                    Dim rGFVVerknd As New GFALL_VTL
                                    rGFVVerknd.GFVgfnummer = GFnummer
                                    rGFVVerknd.GFVadnr = zRecip(i - 1)
                                    rGFVVerknd.GFVsort = ADRESSE.GetF_ADsube(rGFVVerknd.GFVadnr, True)
                                    rGFVVerknd.GFVzuskennz = "P"
                                    rGFVVerknd.GFVkopie = -1
                                    PrintLog("MailOut", "Pelvetor: ==> " & rGFVVerknd.GFVsort & "(Verknüpfung)")
                                    If rGFVVerknd.Insert_GFALL_VTL_nocheck(rGFVVerknd) Then
                                    Else
                                        PrintLog("MailOut", "* Error bei Insert_GFALL_VTL")
                                    End If
                                Next
                            End If
                        End If
                    Catch exZ As Exception
                        PrintLog("MailOut", "* Fehler bei Zugriff auf User1 | " & exZ.ToString())
                    End Try

                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_VTL (2) ...")
                    PrintLog("MailOut", "-Except:Writing GFALL_VTL (2) - " & ex.ToString())
                    A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                    GoTo MailIn
                End Try
                System.Diagnostics.Trace.WriteLine("MailOut" & vbTab & "... GFALL_VTL fertig geschrieben")

                System.Diagnostics.Trace.WriteLine("MailOut" & vbTab & "... Body aufbereiten")

                ' Defaults are set before the dialog so that it opens with the subject, body text
                ' and current date already filled in.
                GFx.GFbezeichnung = LTrim(Left(MailToBeSend.Subject, 100))
                GFx.GFbemerkung = Extract_Bodytext(MailToBeSend)
                GFx.GFdatum = Date.Now
                GFx.GFgfvorlagenr = -3 'eMailImport
                GFx.GFvbez = "eMail Out"
                GFx.GFsortierung = "0"

                'im allgemeinen aktuelle Belegdaten anzeigen
                GFx.GFkategorie = "0" 'hier neutral anzeigen da sonst nicht showdetail
                GFx.GFklasse = "0"
                'Belegdaten aus aktuellem Mailfile übernehmen
                Dim GFDTLx As New GFALL_DTL_show(Outlook.OlObjectClass.olMail, GFx.GFgfnummer, GFx.GFbezeichnung, GFx.GFbemerkung, GFx.GFdatum, GFx.GFprojektnr, GFx.GFkategorie)
                ' The dialog is built from these values, and gCmdRC "exit" afterwards means the
                ' user cancelled: the case with its distribution rows is deleted and the item is
                ' only marked.
                If gCmdRC = "exit" Then
                    PrintLog("MailOut", "---Exit: Benutzerabbruch")
                    A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                    GFDTLx = Nothing
                    GoTo MailIn
                Else
                    PrintLog("MailOut", "GFall " & GFx.GFgfnummer & " | " & GFx.GFbezeichnung)
                End If
                ' The dialog's values override the defaults; manualMailDelete is held back and
                ' applied only after the action row is written, while CHKmailforward and
                ' CHKmailreply are left for other code in Connect.
                GFx.GFbezeichnung = GFDTLx.GFXbezeichnung
                GFx.GFbemerkung = GFDTLx.GFXbemerkung
                GFx.GFdatum = GFDTLx.GFXdatum
                GFx.GFsortierung = "0"
                GFx.GFprojektnr = GFDTLx.GFXprojektnr
                GFx.GFkategorie = GFDTLx.GFXkategorie
                GFx.GFklasse = GFDTLx.GFXklasse
                GFx.GFmangelId = GFDTLx.GFXmangelid
                GFx.GFvertraulich = GFDTLx.GFXvertraulich
                manualMailDelete = GFDTLx.GFXmaildelete
                CHKmailforward = GFDTLx.GFXforward
                CHKmailreply = GFDTLx.GFXreply

                ' The item is given the tag shape of the automatic route. For example,
                ' FirmaAktuell 7, project 120, category "B" and confidentiality "N" give
                ' "7|120|B|0|N", and Mileage gets the GF number. A later pass would then find the
                ' case through Read_GFALL and only mark the item.
                MailToBeSend.BillingInformation = FirmaAktuell & "|" & GFDTLx.GFXprojektnr & "|" & GFDTLx.GFXkategorie & "|0|" & GFDTLx.GFXvertraulich
                MailToBeSend.Mileage = GFx.GFgfnummer
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: GFALL_DTL ...")
                PrintLog("MailOut", "-Except:GFALL-Eingabe - " & ex.ToString())
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                GoTo MailIn
            End Try

            'origMSGFilepath
            Try
                ' Same temp-name rule as on the automatic route: the last 20 characters of an
                ' EntryID longer than 32 characters, otherwise the whole ID.
                If Len(MailToBeSend.EntryID) > 32 Then
                    origMSGFilepath = gUserApplPath & "\temp\" & MailToBeSend.EntryID.Substring(MailToBeSend.EntryID.Length - 20) & ".msg"
                Else
                    origMSGFilepath = gUserApplPath & "\temp\" & MailToBeSend.EntryID & ".msg"
                End If
                System.IO.Directory.CreateDirectory(gUserApplPath & "\temp")
                MailToBeSend.SaveAs(origMSGFilepath)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Save as ...")
                PrintLog("MailOut", "-Except:Mail speichern - " & ex.ToString())
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                GoTo MailIn
            End Try
            Dim FileInfo As IO.FileInfo = New System.IO.FileInfo(origMSGFilepath)
            Try
                storeid = A_BO.GetNewRecordID("ST")
                ' Unlike the automatic route, the archive name uses the description as edited in
                ' the dialog.
                filename = CreateFileName(0, GFx.GFgfnummer, storeid, "GF", GFx.GFbezeichnung) & ".msg"
                Filepath = gFilePath & filename

                FileCopy(origMSGFilepath, Filepath)
                If FileInfo.Exists Then FileInfo.Delete()
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Filecopy ...")
                PrintLog("MailOut", "-Except:Mailfile Copy - " & ex.ToString())
                FileInfo = Nothing
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                GoTo MailIn
            End Try
            Try
                SYSx.STstoreid = storeid
                SYSx.SThnr = 1
                SYSx.STtitel = Left(MailToBeSend.Subject, 100)
                SYSx.STdatum = Now
                SYSx.STfileorig = origMSGFilepath
                SYSx.STfilename = filename
                SYSx.STfilesize = FileInfo.Length
                ' ".msg" gives "msg", and that value is copied into GFfiletype below.
                SYSx.STfiletype = FileInfo.Extension.Substring(1, Len(FileInfo.Extension) - 1)
                If SYSx.Insert_SYSTORE(SYSx) Then
                Else
                    PrintLog("MailOut", "-Error bei Insert_SYSTORE")
                    A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                    GoTo MailIn
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write syStore ...")
                PrintLog("MailOut", "-Except:Writing SYSTORE - " & ex.ToString())
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                GoTo MailIn
            End Try

            GFx.GFfiletype = SYSx.STfiletype

            Try
                ' The case row is written after its distribution rows and file row, so each
                ' failure from here on must delete the case again.
                If GFx.Insert_GFALL(GFx) Then
                Else
                    PrintLog("MailOut", "-Error bei Insert_GFALL")
                    A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                    GoTo MailIn
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL ...")
                PrintLog("MailOut", "-Except:Writing GFALL - " & ex.ToString())
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                GoTo MailIn
            End Try

            Try
                With GFAx
                    .GFAgfnummer = GFx.GFgfnummer
                    .GFApos = 1
                    .GFAbezeichnung = LTrim(Left(MailToBeSend.Subject, 50))
                    .GFAart = "E"
                    .GFAvorlage = origMSGFilepath
                    .GFAjournal = -1
                    .GFAstoreid = storeid
                End With
                If GFAx.Insert_GFALL_AKT(GFAx) Then
                    ' Deletion follows the user's dialog choice, and only once the action row
                    ' exists.
                    CHKmaildelete = manualMailDelete
                Else
                    PrintLog("MailOut", "-Error bei Insert_GFALL_AKT")
                    A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
                    GoTo MailIn
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_AKT ...")
                PrintLog("MailOut", "-Except:Writing GFALL_AKT - " & ex.ToString())
                ' With no GoTo in this catch, control falls through into MailIn just as on
                ' success.
                A_BO.Geschäftsfall_löschen(GFx.GFgfnummer, 0)
            End Try

MailIn:
            Try
                ' The subject gets a U+00A0. The tag is read back late-bound from Item and
                ' extended, so "7|120|B|0|N" becomes "7|120|B|0|N|done 14:05", still 6 fields.
                ' Save errors are ignored.
                MailToBeSend.Subject = MailToBeSend.Subject & ChrW(&HA0) 'Falls nicht unterdrückt, kippt Outlook bei der Beantwortung
                MailToBeSend.BillingInformation = Item.BillingInformation & "|done " & Now.ToShortTimeString
                MailToBeSend.Save()
            Catch
            End Try
            'delete nach Pelvetor-Import (Einstellungsabhängig)
            Try
                ' Runs after the save, and only when CHKmaildelete was set by a successful archive
                ' in this call; delete errors are ignored.
                If CHKmaildelete Then MailToBeSend.Delete()
            Catch ex As Exception
            End Try

MailExit:
            ' MailExit is also reached from early exits taken before any connection was opened, so
            ' ClosePelvetorDB runs whether or not this call connected.
            MailToBeSend = Nothing

            ClosePelvetorDB("MailOut")
            PrintLog("MailOut", "Ende")
        End If

    End Sub

End Class
