' Runs a command-line notification job, and its first argument picks the mode. ER mails each user
' their pending invoices. WV mails due follow-ups, both the user's own and those they delegated.
' KT mails open bank statement lines to users and unassigned lines to one configured address. BD
' sends birthday mails from a .msg template, ZG sends one announcement for newly signed contracts
' and stamps them, and BG reminds project staff of guarantees that run out within 90 days. Main
' reads the XML settings file, connects to the database, initialises shared tables and then runs
' the branch for the chosen mode. The ER, WV, KT and BG branches put an HTML table, built by the
' small row helpers that encode each cell, into a template's *DATEN* marker and send it through
' the SMTP settings. Logfill writes every status and error line to the console, the shared log and
' a size-capped file.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports MsgReader
Imports MsgReader.Outlook
Imports CALTEZO
Imports GCON
Imports BO = CALTEZO
Imports sy = GCON.syFunktionen
Imports st = GCON.syKonstanten

Module Pelvetor_Notification
    ''' <summary>
    ''' Opened in Main by Connect and closed by DisConnect at the end of Main, after all mode
    ''' branches have run.
    ''' </summary>
    Dim dbconn As New GCON.dbConnection
    ''' <summary>
    ''' Turned on by any second command-line argument, and Logfill and the BD and ZG branches then
    ''' echo to the console. BD and ZG runs always echo, because both modes need extra arguments.
    ''' </summary>
    Dim nOutput As Boolean = False
    ''' <summary>
    ''' Stays True until Logfill first writes to the log file, so the dashed separator line appears
    ''' once per process run.
    ''' </summary>
    Dim FirstLogCall As Boolean = True
    ''' <summary>
    ''' Database setting from the ini file. In Main a value with exactly one '|' is treated as
    ''' server plus database name.
    ''' </summary>
    Private PelvetorDB As String
    Private TempDir As String
    ''' <summary>
    ''' Folder that holds the HTML mail template, the logo file and the .msg templates used by BD
    ''' and ZG.
    ''' </summary>
    Private DokPath As String
    ''' <summary>
    ''' Copied into st.gFilePath during start-up, before any mode branch runs.
    ''' </summary>
    Private AblPath As String
    ''' <summary>
    ''' Sole recipient of the KT mail that lists statement lines without a project.
    ''' </summary>
    Private Email As String
    Private sqlDB As String()
    Private xLogfile As String
    ''' <summary>
    ''' xArgs(0) selects the mode. BD also needs area, sender and BCC in xArgs(1) to xArgs(3), and
    ''' ZG needs the sender in xArgs(1). An unrecognised mode still connects and loads the user
    ''' options, but sends nothing.
    ''' </summary>
    Sub Main(ByVal xArgs() As String)

        ' With no arguments the job ends before it reads settings or connects, and nothing is
        ' logged.
        If xArgs.Length = 0 Then Exit Sub
        If xArgs.Length > 1 Then nOutput = True
        xLogfile = "Pelvetor_Notification.log"

        Dim myXmlDoc As New System.Xml.XmlDocument
        Try
            ' The relative path makes the file resolve against the current directory. A missing
            ' file, broken XML or a missing element raises an exception, which is logged before
            ' the job stops.
            myXmlDoc.Load("Pelvetor_Notification.ini")
            PelvetorDB = myXmlDoc.Item("Pelvetor").Item("Pelvetor-DB").InnerText
            DokPath = myXmlDoc.Item("Pelvetor").Item("DokPath").InnerText
            AblPath = myXmlDoc.Item("Pelvetor").Item("AblPath").InnerText
            TempDir = myXmlDoc.Item("Pelvetor").Item("TempDir").InnerText
            Email = myXmlDoc.Item("Pelvetor").Item("Email").InnerText
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Logfill("Fehler in Konfigurationsdatei Pelvetor_Notification.ini", xLogfile)
            Logfill(ex.ToString, xLogfile)
            Exit Sub
        End Try

        ' Example: a value with one '|' splits into two parts, so part 0 becomes st.gSQLserver and
        ' part 1 is opened with mode "S". A value without '|' gives one part and is opened whole
        ' with mode "A". Two or more pipes also fall to the "A" branch.
        sqlDB = PelvetorDB.Split("|")
        If sqlDB.Length = 2 Then
            st.gSQLserver = sqlDB(0)
            dbconn.Connect(sqlDB(1), "S")
        Else
            dbconn.Connect(PelvetorDB, "A")
        End If
        ' The open state is read from st.gCnn after Connect. If the open failed, the job ends here
        ' and logs the connection text.
        If st.gCnn.State <> ConnectionState.Open Then
            Logfill("FEHLER: Datenbank konnte nicht geöffnet werden: " & st.gCnn.ConnectionString, xLogfile)
            Exit Sub
        End If
        ' An empty user name is replaced by *TASK before any business object is used.
        If st.gWinUser = "" Then st.gWinUser = "*TASK"
        ' The code tables, default parameters and file path are set up only after the connection
        ' check above has passed.
        Call BO.A_BO.InitCodetabelle("")
        Call Parameter.Standardwerte_initialisieren()
        st.gFilePath = AblPath

        Try
            Dim xBENUTZER_OPTListe As New BENUTZER_OPTListe
            ' Only user options with USOcrm6 other than '0' are loaded. Inside the loop '1'
            ' selects ER mails, '2' selects WV mails and '3' selects both. The loop runs in every
            ' mode, but only the ER and WV branches act inside it.
            Call xBENUTZER_OPTListe.Load_BENUTZER_OPTListe("", "WHERE USOcrm6 <> '0'")
            ' The list is walked 1-based up to its count, and an empty list skips the loop
            ' entirely.
            For i As Long = 1 To xBENUTZER_OPTListe.Count_BENUTZER_OPT
                Dim xBENUTZER_OPT As New BENUTZER_OPT
                xBENUTZER_OPT = xBENUTZER_OPTListe.Get_BENUTZER_OPT(i)
                ' A user without an e-mail address is skipped by jumping straight to the Next.
                If xBENUTZER_OPT._USRemail = "" Then GoTo NextI
                If xArgs(0) = "ER" And (xBENUTZER_OPT.USOcrm6 = "1" Or xBENUTZER_OPT.USOcrm6 = "3") Then
                    Dim myMsg As String = ""
                    Dim xERListe As New ERListe
                    ' Selects invoices where the user is in ERfbuser2 with ERfbstatus '0', or in
                    ' ERfbuser with ERfbstatus '1', and ERgfnummer is above zero, sorted by
                    ' project and then date. Single quotes in the user name are doubled so the
                    ' name stays inside its SQL literal.
                    st.gSQLwhere = "WHERE ((ERfbuser2='" & Replace(xBENUTZER_OPTListe.Get_BENUTZER_OPT(i).USObenutzer, "'", "''") & "' and ERfbstatus='0') or  (ERfbuser ='" & Replace(xBENUTZER_OPTListe.Get_BENUTZER_OPT(i).USObenutzer, "'", "''") & "' and ERfbstatus='1')) and  ERgfnummer > 0 ORDER BY ERprojektnr, ERdatum"
                    Call xERListe.Load_ER_Liste("", st.gSQLwhere, False)
                    ' With no invoices myMsg stays empty, and the send block below is skipped for
                    ' this user.
                    If xERListe.Count_ER > 0 Then
                        myMsg = "<table id=TABELLE>" & HtmlERheader("Projekt", "Gewerk", "Rechnung", "vom", "Lieferant", "Betrag")
                        For ii As Long = 1 To xERListe.Count_ER
                            Dim xER As New ER
                            xER = xERListe.Get_ER(ii)
                            Dim PJprojekt As String = xER.ERprojektnr & " " & xER._PJname
                            ' The project text is cut to 50 characters and the supplier name to
                            ' 30. A 72-character project text keeps its first 50, and a
                            ' 12-character one stays whole. The amount is ERzahlbetrag unless that
                            ' is 0, otherwise ERbrutto4. The format ###,###,##0.00 turns 1234.5
                            ' into 1,234.50, using the current culture's separators.
                            myMsg = myMsg & HtmlERzeile(PJprojekt.Substring(0, Math.Min(PJprojekt.Length, 50)), xER._GEWnummer & " " & xER._GEWbezeichnung, xER.ERerechnungsnr, xER.ERdatum.ToShortDateString, xER._ADsube.Substring(0, Math.Min(xER._ADsube.Length, 30)), IIf(xER.ERzahlbetrag <> 0, xER.ERzahlbetrag.ToString("###,###,##0.00"), xER.ERbrutto4.ToString("###,###,##0.00")))
                        Next
                        myMsg = myMsg & "</table>"
                    End If

                    If myMsg <> "" Then
                        ' The template file named in program options is read again for every mail,
                        ' and its *DATEN* marker is replaced by the table. A template without the
                        ' marker would be sent unchanged.
                        Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                        Dim mailbodyNew As String = tr.ReadToEnd
                        tr.Close() : tr = Nothing
                        mailbodyNew = mailbodyNew.Replace("*DATEN*", myMsg)

                        Dim smail As New MailMessage
                        With smail
                            ' The pipe-separated sender setting gives the From address in part 0
                            ' and the SMTP user and password in parts 1 and 2, so it needs at
                            ' least three parts.
                            .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                            .To.Add(xBENUTZER_OPT._USRemail)
                            .Subject = "Bitte Rechnungen prüfen/freigeben"
                            .Body = mailbodyNew
                            .IsBodyHtml = True
                            ' The logo is the only attachment added, so index 0 refers to it. The
                            ' content ID Logo.jpg and the inline disposition let the HTML template
                            ' refer to the image by that ID instead of showing it as a separate
                            ' file.
                            If Programmoptionen.PARPC4.x5 <> "" Then
                                .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                                .Attachments(0).ContentId = "Logo.jpg"
                                .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                                .Attachments(0).ContentDisposition.Inline = True
                            End If
                        End With
                        Dim sc As New SmtpClient
                        sc.Timeout = 50000
                        ' The server setting is split on '|' into host, port and SSL flag, and
                        ' only the exact text 'J' turns SSL on. Example: a value of the form
                        ' host|587|J gives port 587 with SSL, while host|25|N gives port 25
                        ' without it.
                        sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                        sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                        ' A failed send is logged with the user name, and the loop continues with
                        ' the next user.
                        Try
                            sc.Send(smail)
                        Catch ex As Exception
                            Logfill("Fehler beim Senden für Benutzer: " & xBENUTZER_OPT.USObenutzer & vbNewLine & ex.ToString, xLogfile)
                        End Try
                    End If
                End If
                ' Up to two WV mails go to the same user: first the follow-ups assigned to them,
                ' then those they entered for others.
                If xArgs(0) = "WV" And (xBENUTZER_OPT.USOcrm6 = "2" Or xBENUTZER_OPT.USOcrm6 = "3") Then
                    Dim myMsg As String = ""

                    Dim xWIEDERVORLAGEListe As New WIEDERVORLAGEListe
                    ' Loads open follow-ups (TMNerledigt=0) for this user dated up to today,
                    ' oldest first. Today's date is written into the SQL as short-date text.
                    Call xWIEDERVORLAGEListe.Load_WIEDERVORLAGE_Liste("", "WHERE TMNbenutzer='" & Replace(xBENUTZER_OPTListe.Get_BENUTZER_OPT(i).USObenutzer, "'", "''") & "' and TMNerledigt=0 and TMNdatum <= '" & Now.ToShortDateString & "' ORDER BY TMNdatum", False)
                    If xWIEDERVORLAGEListe.Count_WIEDERVORLAGE > 0 Then
                        myMsg = "<table id=TABELLE>" & HtmlWVheader("Datum", "Betreff", "Projekt")
                        For ii As Long = 1 To xWIEDERVORLAGEListe.Count_WIEDERVORLAGE
                            Dim xWIEDERVORLAGE As New WIEDERVORLAGE
                            xWIEDERVORLAGE = xWIEDERVORLAGEListe.Get_WIEDERVORLAGE(ii)
                            Dim PJprojekt As String = xWIEDERVORLAGE.TMNprojektnr & " " & xWIEDERVORLAGE._PJname
                            ' The project text is cut to 50 characters, and the subject is passed
                            ' whole.
                            myMsg = myMsg & HtmlWVzeile(xWIEDERVORLAGE.TMNdatum.ToShortDateString, xWIEDERVORLAGE.TMNsubject, PJprojekt.Substring(0, Math.Min(PJprojekt.Length, 50)))
                        Next
                        myMsg = myMsg & "</table>"
                    End If

                    If myMsg <> "" Then
                        Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                        Dim mailbodyNew As String = tr.ReadToEnd
                        tr.Close() : tr = Nothing
                        mailbodyNew = mailbodyNew.Replace("*DATEN*", myMsg)

                        Dim smail As New MailMessage
                        With smail
                            .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                            .To.Add(xBENUTZER_OPT._USRemail)
                            .Subject = "Fällige Wiedervorlagen (eigene)"
                            .Body = mailbodyNew
                            .IsBodyHtml = True
                            If Programmoptionen.PARPC4.x5 <> "" Then
                                .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                                .Attachments(0).ContentId = "Logo.jpg"
                                .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                                .Attachments(0).ContentDisposition.Inline = True
                            End If
                        End With
                        Dim sc As New SmtpClient
                        sc.Timeout = 50000
                        sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                        sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                        Try
                            sc.Send(smail)
                        Catch ex As Exception
                            Logfill("Fehler beim Senden für Benutzer: " & xBENUTZER_OPT.USObenutzer & vbNewLine & ex.ToString, xLogfile)
                        End Try
                    End If
                    ' Cleared so the second mail is sent only when its own query finds rows, and
                    ' never repeats the first table.
                    myMsg = ""

                    ' Reloads the same list object with follow-ups where this user is in TMNeruser
                    ' but not in TMNbenutzer. The rows are sorted by TMNbenutzer, then project,
                    ' then date.
                    Call xWIEDERVORLAGEListe.Load_WIEDERVORLAGE_Liste("", "WHERE TMNeruser = '" & Replace(xBENUTZER_OPTListe.Get_BENUTZER_OPT(i).USObenutzer, "'", "''") & "' and TMNbenutzer <> '" & Replace(xBENUTZER_OPTListe.Get_BENUTZER_OPT(i).USObenutzer, "'", "''") & "' and TMNerledigt=0 and TMNdatum <= '" & Now.ToShortDateString & "' ORDER BY TMNbenutzer, TMNprojektnr, TMNdatum", False)
                    If xWIEDERVORLAGEListe.Count_WIEDERVORLAGE > 0 Then
                        myMsg = "<table id=TABELLE>" & HtmlWV2header("Benutzer", "Datum", "Betreff", "Projekt")
                        For ii As Long = 1 To xWIEDERVORLAGEListe.Count_WIEDERVORLAGE
                            Dim xWIEDERVORLAGE As New WIEDERVORLAGE
                            xWIEDERVORLAGE = xWIEDERVORLAGEListe.Get_WIEDERVORLAGE(ii)
                            Dim PJprojekt As String = xWIEDERVORLAGE.TMNprojektnr & " " & xWIEDERVORLAGE._PJname
                            ' Adds the assigned user's name as the first column, because these
                            ' rows belong to other users.
                            myMsg = myMsg & HtmlWV2zeile(xWIEDERVORLAGE._USRname, xWIEDERVORLAGE.TMNdatum.ToShortDateString, xWIEDERVORLAGE.TMNsubject, PJprojekt.Substring(0, Math.Min(PJprojekt.Length, 50)))
                        Next
                        myMsg = myMsg & "</table>"
                    End If

                    If myMsg <> "" Then
                        Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                        Dim mailbodyNew As String = tr.ReadToEnd
                        tr.Close() : tr = Nothing
                        mailbodyNew = mailbodyNew.Replace("*DATEN*", myMsg)

                        Dim smail As New MailMessage
                        With smail
                            .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                            .To.Add(xBENUTZER_OPT._USRemail)
                            .Subject = "Fällige Wiedervorlagen (delegiert)"
                            .Body = mailbodyNew
                            .IsBodyHtml = True
                            If Programmoptionen.PARPC4.x5 <> "" Then
                                .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                                .Attachments(0).ContentId = "Logo.jpg"
                                .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                                .Attachments(0).ContentDisposition.Inline = True
                            End If
                        End With
                        Dim sc As New SmtpClient
                        sc.Timeout = 50000
                        sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                        sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                        Try
                            sc.Send(smail)
                        Catch ex As Exception
                            Logfill("Fehler beim Senden für Benutzer: " & xBENUTZER_OPT.USObenutzer & vbNewLine & ex.ToString, xLogfile)
                        End Try
                    End If
                End If
NextI:
            Next

            ' KT runs after the user-options loop, which does nothing in this mode.
            If xArgs(0) = "KT" Then
                Dim myMsg As String = ""

                Dim xKONTOAZListe As New KONTOAZListe
                Dim xxBENUTZERListe As New BENUTZERListe
                ' Recipients are the users with USRberar '2'. The one statement list object
                ' declared above is reloaded for each of them and later for the unassigned query.
                Call xxBENUTZERListe.Load_BENUTZER_Liste("", "WHERE USRberar = '2'")
                For j As Long = 1 To xxBENUTZERListe.Count_BENUTZER
                    Dim xBENUTZER As New BENUTZER
                    xBENUTZER = xxBENUTZERListe.Get_BENUTZER(j)
                    If xBENUTZER.USRemail = "" Then GoTo NextJ

                    ' Reset for each user so that one user's table is never mailed to the next
                    ' user, who may have no lines.
                    myMsg = ""
                    ' Loads this user's statement lines; the selection itself is done inside
                    ' Load_KONTOAZ_Liste_kurz.
                    Call xKONTOAZListe.Load_KONTOAZ_Liste_kurz("", xBENUTZER.USRbenutzer)
                    If xKONTOAZListe.Count_KONTOAZ > 0 Then
                        myMsg = "<table id=TABELLE>" & HtmlKTheader("Projekt", "Datum", "Auftraggeber", "Buchungstext", "Betrag")
                        For ii As Long = 1 To xKONTOAZListe.Count_KONTOAZ
                            Dim xKONTOAZ As New KONTOAZ
                            xKONTOAZ = xKONTOAZListe.Get_KONTOAZ(ii)
                            Dim PJprojekt As String = xKONTOAZ._PJprojektnr & " " & xKONTOAZ._PJname
                            ' Cuts the project text to 60 characters, the payer name to 50 and the
                            ' booking text to 100. The amount uses the same number format as the
                            ' invoice table.
                            myMsg = myMsg & HtmlKTzeile(PJprojekt.Substring(0, Math.Min(PJprojekt.Length, 60)), xKONTOAZ.KTAdatum.ToShortDateString, xKONTOAZ.KTAnameDbt.Substring(0, Math.Min(xKONTOAZ.KTAnameDbt.Length, 50)), xKONTOAZ.KTAtext.Substring(0, Math.Min(xKONTOAZ.KTAtext.Length, 100)), xKONTOAZ.KTAbetrag.ToString("###,###,##0.00"))
                        Next
                        myMsg = myMsg & "</table>"
                    End If

                    If myMsg <> "" Then
                        Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                        Dim mailbodyNew As String = tr.ReadToEnd
                        tr.Close() : tr = Nothing
                        mailbodyNew = mailbodyNew.Replace("*DATEN*", myMsg)

                        Dim smail As New MailMessage
                        With smail
                            .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                            .To.Add(xBENUTZER.USRemail)
                            .Subject = "Bitte Kontoauszüge bearbeiten"
                            .Body = mailbodyNew
                            .IsBodyHtml = True
                            If Programmoptionen.PARPC4.x5 <> "" Then
                                .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                                .Attachments(0).ContentId = "Logo.jpg"
                                .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                                .Attachments(0).ContentDisposition.Inline = True
                            End If
                        End With
                        Dim sc As New SmtpClient
                        sc.Timeout = 50000
                        sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                        sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                        Try
                            sc.Send(smail)
                        Catch ex As Exception
                            Logfill("Fehler beim Senden für Benutzer: " & xBENUTZER.USRbenutzer & vbNewLine & ex.ToString, xLogfile)
                        End Try
                    End If

NextJ:
                Next

                'Kontoauszüge ohne Projektzuordnung --------------------------------------------------------------------------
                myMsg = ""
                ' Selects lines with no matching project, KTAarechnungsnr 0 and KTAoffen other
                ' than 'N', sorted by creditor IBAN and then date. They go in a single mail to the
                ' Email address from the ini file.
                st.gSQLwhere = "WHERE PROJEKT.PJprojektnr is null and KTAarechnungsnr = 0 and KTAoffen <> 'N' ORDER BY KTAibanCrd, KTAdatum"
                Call xKONTOAZListe.Load_KONTOAZ_Liste_kurz(st.gSQLwhere)
                If xKONTOAZListe.Count_KONTOAZ > 0 Then
                    myMsg = "<table id=TABELLE>" & HtmlKTheader("IBAN", "Datum", "Auftraggeber", "Buchungstext", "Betrag")
                    For ii As Long = 1 To xKONTOAZListe.Count_KONTOAZ
                        Dim xKONTOAZ As New KONTOAZ
                        xKONTOAZ = xKONTOAZListe.Get_KONTOAZ(ii)
                        ' Here the first column holds the creditor IBAN instead of the project,
                        ' matching the header above.
                        myMsg = myMsg & HtmlKTzeile(xKONTOAZ.KTAibanCrd, xKONTOAZ.KTAdatum.ToShortDateString, xKONTOAZ.KTAnameDbt.Substring(0, Math.Min(xKONTOAZ.KTAnameDbt.Length, 50)), xKONTOAZ.KTAtext.Substring(0, Math.Min(xKONTOAZ.KTAtext.Length, 100)), xKONTOAZ.KTAbetrag.ToString("###,###,##0.00"))
                    Next
                    myMsg = myMsg & "</table>"
                End If

                If myMsg <> "" Then
                    Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                    Dim mailbodyNew As String = tr.ReadToEnd
                    tr.Close() : tr = Nothing
                    mailbodyNew = mailbodyNew.Replace("*DATEN*", myMsg)

                    Dim smail As New MailMessage
                    With smail
                        .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                        .To.Add(Email)
                        .Subject = "Bitte bearbeiten: Kontoauszugsdaten für IBAN ohne Projektzuordnung! "
                        .Body = mailbodyNew
                        .IsBodyHtml = True
                        If Programmoptionen.PARPC4.x5 <> "" Then
                            .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                            .Attachments(0).ContentId = "Logo.jpg"
                            .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                            .Attachments(0).ContentDisposition.Inline = True
                        End If
                    End With
                    Dim sc As New SmtpClient
                    sc.Timeout = 50000
                    sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                    sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                    sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                    sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                    Try
                        sc.Send(smail)
                    Catch ex As Exception
                        ' Logs the configured address, since this mail is not tied to a user.
                        Logfill("Fehler beim Senden für Benutzer: " & Email & vbNewLine & ex.ToString, xLogfile)
                    End Try
                End If
            End If

            If xArgs(0) = "BD" Then ' Alle Geburtstage eines Bereichs -----------------------------------------------------------
                ' Needs the area, sender and BCC arguments. With fewer than four arguments the job
                ' ends at once.
                If xArgs.Length < 4 Then Exit Sub
                If nOutput Then Console.WriteLine("PC5 = " & Programmoptionen.PARPC5.x1)
                Dim strSQL As String = ""
                Dim CMD As OleDbCommand = Nothing
                Dim RDR As OleDbDataReader = Nothing
                ' Finds addresses whose birthday matches today's day and month, in any year. Each
                ' must be linked, as either of the two contract address fields, to a project of
                ' the requested area with KVKuebergabe '01.01.1900'. GROUP BY lists each address
                ' once, even if it matches several contracts.
                strSQL = "SELECT ADadnr " &
                                    "from ADRESSE  " &
                                    "LEFT JOIN KVERTRAG on (ADadnr = KVKadnr or ADadnr=KVKadnr2)  " &
                                    "LEFT JOIN PROJEKT on KVKprojektnr = PJprojektnr  " &
                                    "WHERE  " &
                                    "DATEPART(DAY, ADgebdatum) = DATEPART(DAY, GETDATE()) AND  " &
                                    "DATEPART(MONTH, ADgebdatum) = DATEPART(MONTH, GETDATE()) and  " &
                                    "KVKuebergabe='01.01.1900' and " &
                                    "PJbereich = ? " &
                                    "GROUP BY ADadnr "
                CMD = New OleDbCommand(strSQL, st.gCnn)
                ' OleDb binds '?' markers by position, so the parameter name here has no effect
                ' and only the order matters.
                CMD.Parameters.AddWithValue("@PJbereich", xArgs(1))
                RDR = CMD.ExecuteReader
                While RDR.Read
                    ' Builds the prepared address data from ADadnr, and entries without an e-mail
                    ' address are skipped below.
                    Dim xADRESSE_AUF As New Adresse_aufbereitet(CLng(sy.CheckDBNull(RDR("ADadnr"), st.enumObjectType.clsADRESSE)), "*", False, True)

                    If xADRESSE_AUF.aaEmail <> "" Then
                        If nOutput Then Console.WriteLine(xADRESSE_AUF.aaEmail)
                        ' The .msg template is chosen per area, named HappyBirthDay_ plus the area
                        ' argument, and is opened again for each recipient.
                        Dim msg As New Outlook.Storage.Message(DokPath & "\HappyBirthDay_" & xArgs(1) & ".msg", IO.FileAccess.Read)
                        Dim MailMsg As New Net.Mail.MailMessage
                        With MailMsg
                            .From = New Net.Mail.MailAddress(xArgs(2))
                            .To.Add(New MailAddress(xADRESSE_AUF.aaEmail, xADRESSE_AUF.aaSube))
                            ' An empty fourth argument means no BCC copy is added.
                            If xArgs(3) <> "" Then
                                .Bcc.Add(New MailAddress(xArgs(3)))
                            End If
                            .Subject = msg.Subject
                            ' Every occurrence of the word Anrede in the HTML body is replaced by
                            ' the recipient's salutation.
                            .Body = msg.BodyHtml.Replace("Anrede", xADRESSE_AUF.aaAnredeP)
                            .IsBodyHtml = True

                            ' Template attachments are copied into memory streams with their
                            ' content IDs kept, so inline images that the HTML body refers to
                            ' still resolve.
                            For Each xAtt As Outlook.Storage.Attachment In msg.Attachments()
                                Dim ms As IO.Stream
                                ms = New IO.MemoryStream(xAtt.Data)
                                ' The attachment name is the text after the last dot, so
                                ' 'logo.png' gives 'png'. A name without a dot is used whole,
                                ' because LastIndexOf returns -1 and the substring then starts at
                                ' 0. The full name is set afterwards as the disposition file name.
                                Dim oAtt As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(ms, xAtt.FileName.Substring(xAtt.FileName.LastIndexOf(".") + 1))
                                oAtt.ContentId = xAtt.ContentId
                                oAtt.ContentDisposition.FileName = xAtt.FileName
                                oAtt.ContentDisposition.Inline = True
                                .Attachments.Add(oAtt)
                            Next
                        End With
                        Dim sc As New Net.Mail.SmtpClient
                        sc.Timeout = 50000
                        ' BD sends through the second SMTP option set, and sets credentials only
                        ' when that set's user setting is non-empty.
                        sc.Host = Programmoptionen.PARPC5.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC5.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC5.x1.Split("|")(2) = "J", True, False)
                        If Programmoptionen.PARPC5.x3 <> "" Then sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC5.x3.Split("|")(1), Programmoptionen.PARPC5.x3.Split("|")(2))
                        Try
                            sc.Send(MailMsg)
                            ' Only successful sends are logged with the recipient's name and
                            ' address.
                            Logfill("Geburtstagsmail gesendet : " & xADRESSE_AUF.aaSube & " (" & xADRESSE_AUF.aaEmail & ")", xLogfile)
                        Catch ex As Exception
                            If nOutput Then Console.WriteLine(ex.ToString)
                            Logfill("Fehler beim Senden für Kunde: " & xADRESSE_AUF.aaEmail & vbNewLine & ex.ToString, xLogfile)
                        End Try
                    End If
                End While
            End If

            If xArgs(0) = "ZG" Then ' -------------------------------------------------------------------------------------------
                Dim CMD As OleDbCommand
                Dim RDR As OleDbDataReader
                Dim strSQL As String
                ' standorte collects the area display names, and konnte holds the singular or
                ' plural verb. Both fill the template's placeholders.
                Dim standorte = ""
                Dim konnte = ""
                Dim standortcount As Long = 0
                Dim letzter As String = Nothing

                ' Selects contracts signed after the cutoff that have no notification date yet,
                ' joined to units of the listed kinds. Sorting by area makes equal areas arrive
                ' next to each other.
                strSQL = "SELECT PJbereich from KVERTRAG left join projekt on KVKprojektnr = PJprojektnr left join kvertrag_top On KVKvertragsnr = KVTvertragsnr left join tops on KVTprojektnr = TOPprojektnr And KVTeinheitennr=Topeinheitennr WHERE KVKunterschrift > '01.01.2023' and KVKunterschriftnachricht is null AND TOPeinheitenart in ('B', 'BH', 'G', 'S', 'T', 'W', 'WA') ORDER BY PJbereich"
                CMD = New OleDbCommand(strSQL, st.gCnn)
                RDR = CMD.ExecuteReader

                'Loop through each row
                If RDR.HasRows Then
                    Do While RDR.Read
                        ' Rows come sorted by area: each area is named and counted once.
                        Dim bereich As String = CStr(sy.CheckDBNull(RDR("PJbereich"), st.enumObjectType.StrNormString))
                        If bereich = letzter Then Continue Do
                        letzter = bereich
                        standortcount += 1
                        ' Only the listed codes add a display name, while any other code is
                        ' counted without adding text. Example: areas 001 then 010 give a count of
                        ' 2 and the two names joined by ' + '.
                        Select Case bereich
                            Case "001"
                                standorte = "PELLEVIK Vorarlberg"
                            Case "010"
                                standorte = IIf(standortcount = 1, "PELLEVIK Tirol", standorte & " + PELLEVIK Tirol")
                            Case "020"
                                standorte = IIf(standortcount = 1, "PELLEVIK München", standorte & " + PELLEVIK München")
                            Case "041"
                                standorte = IIf(standortcount = 1, "PELLEVIK Schweiz", standorte & " + PELLEVIK Schweiz")
                            Case "030"
                                standorte = IIf(standortcount = 1, "PELLEVIK Südtirol", standorte & " + PELLEVIK Südtirol")
                            Case "044"
                                standorte = IIf(standortcount = 1, "PELLEVIK Wien", standorte & " + PELLEVIK Wien")
                        End Select

                        ' One area gives ' konnte ' and more than one give ' konnten '; the spaces
                        ' belong to the replacement text.
                        If standortcount = 1 Then konnte = " konnte "
                        If standortcount > 1 Then konnte = " konnten "

                    Loop
                        ' After the loop one mail names every area found.
                        Dim msg As New Outlook.Storage.Message(DokPath & "\PELLEVIK_Abschlussglocke.msg", IO.FileAccess.Read)
                        Dim MailMsg As New Net.Mail.MailMessage
                        With MailMsg
                            ' The sender comes from the second argument. Recipients are copied
                            ' from the template's To, CC and Bcc entries, so the template file
                            ' decides who gets the mail.
                            .From = New Net.Mail.MailAddress(xArgs(1))

                            For Each xRec As Storage.Recipient In msg.Recipients
                                If xRec.Type = RecipientType.[To] Then
                                    .[To].Add(New MailAddress(xRec.Email))
                                End If
                                If xRec.Type = RecipientType.Cc Then
                                    .CC.Add(New MailAddress(xRec.Email))
                                End If
                                If xRec.Type = RecipientType.Bcc Then
                                    .Bcc.Add(New MailAddress(xRec.Email))
                                End If
                            Next

                            .Subject = msg.Subject
                            ' Fills the #Standorte# and #konnte(n)# markers in the template's HTML
                            ' body.
                            .Body = msg.BodyHtml.Replace("#Standorte#", standorte).Replace("#konnte(n)#", konnte)
                            .IsBodyHtml = True

                            For Each xAtt As Outlook.Storage.Attachment In msg.Attachments()
                                Dim ms As IO.Stream
                                ms = New IO.MemoryStream(xAtt.Data)
                                Dim oAtt As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(ms, xAtt.FileName.Substring(xAtt.FileName.LastIndexOf(".") + 1))
                                oAtt.ContentId = xAtt.ContentId
                                oAtt.ContentDisposition.FileName = xAtt.FileName
                                oAtt.ContentDisposition.Inline = True
                                .Attachments.Add(oAtt)
                            Next
                        End With
                        Dim sc As New Net.Mail.SmtpClient
                        sc.Timeout = 50000
                        ' ZG uses the first SMTP option set, unlike BD, and adds credentials only
                        ' when the sender setting is non-empty.
                        sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                        sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                        sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                        If Programmoptionen.PARPC4.x3 <> "" Then sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                        Try
                            sc.Send(MailMsg)
                            Logfill("Die PELLEVIK-Glocke hat geläutet ... ", xLogfile)
                        Catch ex As Exception
                            If nOutput Then Console.WriteLine(ex.ToString)
                            Logfill("Fehler beim Senden PELLEVIK-Glocke" & vbNewLine & ex.ToString, xLogfile)
                        End Try
                End If

                ' Writes today's date on every contract signed after the cutoff that still has
                ' none, so the next run does not count or announce them again. The statement
                ' carries the date conditions but not the unit-kind condition of the SELECT.
                strSQL = "UPDATE KVERTRAG set KVKunterschriftnachricht = CONVERT(date, GETDATE())  from KVERTRAG left join projekt on KVKprojektnr=PJprojektnr  WHERE KVKunterschrift > '01.01.2023' and KVKunterschriftnachricht is null"
                CMD = New OleDbCommand(strSQL, st.gCnn)
                CMD.ExecuteNonQuery()
            End If

            If xArgs(0) = "BG" Then ' -------------------------------------------------------------------------------------------
                Dim bereichL As Long = 0
                Dim prjListL As Long = 0
                Dim bgListL As Long = 0
                Dim xDatatab As New DataTable
                ' Loads the area code table, and each row's Code drives one pass of the loop
                ' below.
                xDatatab = BO.A_BO.LadeCodetabelle("BEREICH", "A") ' Bereich-Code
                Dim xMail As String
                ' The loop counter starts at 1, but DataTable rows are zero-based, hence bereichL -
                ' 1.
                For bereichL = 1 To xDatatab.Rows.Count
                    ' The area's mail address comes from that code's memo field, and areas without
                    ' one are skipped entirely.
                    xMail = BO.A_BO.LadeCodeMemo1("BEREICH", xDatatab.Rows(bereichL - 1)("Code"))
                    If xMail <> "" Then
                        Dim xPROJEKTListe As New PROJEKTListe
                        ' Loads all projects of the area, with the code written straight into the
                        ' SQL text.
                        Call xPROJEKTListe.Load_PROJEKT_Liste("", "WHERE PROJEKT.PJbereich = '" & xDatatab.Rows(bereichL - 1)("Code") & "'", True, False)
                        For prjListL = 1 To xPROJEKTListe.Count_PROJEKT
                            Dim xPROJEKT As New PROJEKT
                            xPROJEKT = xPROJEKTListe.Get_PROJEKT(prjListL)
                            ' Looks up the mail addresses of the project's responsible users. An
                            ' empty result leaves that address out of the recipients below.
                            Dim sachbMail As String = BO.BENUTZER.GetF_USRemail(xPROJEKT.PJsachb)
                            Dim zfkMail As String = BO.BENUTZER.GetF_USRemail(xPROJEKT.PJuserZF)
                            Dim fibuMail As String = BO.BENUTZER.GetF_USRemail(xPROJEKT.PJuserfibu)
                            Dim tablestring As String = ""
                            Dim counter As Long = 0
                            Dim xWVERTRAG_BGListe As New WVERTRAG_BGListe
                            ' Loads this project's guarantees, ordered by trade group and then
                            ' trade number.
                            Call xWVERTRAG_BGListe.Load_WVERTRAG_BG_Liste("", "WHERE PROJEKT.PJprojektnr = " & xPROJEKT.PJprojektnr & " ORDER BY GEWERKE.GEWgewgruppe, GEWERKE.GEWgewerknr")
                            For bgListL = 1 To xWVERTRAG_BGListe.Count_WVERTRAG_BG
                                Dim xWVERTRAG_BG As New WVERTRAG_BG
                                xWVERTRAG_BG = xWVERTRAG_BGListe.Get_WVERTRAG_BG(bgListL)

                                ' A guarantee is listed when its expiry is less than 90 days ahead
                                ' and not yet past, and no mail date after 1/1/2000 is stored.
                                ' Example: expiry in 60 days passes, expiry in 120 days fails, and
                                ' expiry yesterday gives -1 but fails the not-past test.
                                If DateDiff(DateInterval.Day, Now.Date, xWVERTRAG_BG.WVBdatablauf) < 90 And xWVERTRAG_BG.WVBmaildat < #1/1/2000# And xWVERTRAG_BG.WVBdatablauf >= Now.Date Then
                                    counter = counter + 1
                                    ' The header row is added with the first match, so a project
                                    ' with no match leaves tablestring empty and produces no mail.
                                    If counter = 1 Then tablestring = "<table id=TABELLE>" & HtmlWVBheader("Projekt", "Zuständig", "Unternehmer", "Gewerk", "Ablaufdatum")
                                    tablestring = tablestring & HtmlWVBzeile(xWVERTRAG_BG._PJprojektnr & " " & xWVERTRAG_BG._PJname.Substring(0, Math.Min(xWVERTRAG_BG._PJname.Length, 50)), xWVERTRAG_BG._PJsachb, xWVERTRAG_BG._ADsube, xWVERTRAG_BG._GEWgewerk & " " & xWVERTRAG_BG._GEWbezeichnung, xWVERTRAG_BG.WVBdatablauf.ToShortDateString)
                                    ' Each listed guarantee gets today's mail date, saved at once,
                                    ' so later runs skip it through the mail-date test.
                                    xWVERTRAG_BG.WVBmaildat = Now.Date
                                    Call xWVERTRAG_BG.Update_WVERTRAG_BG(xWVERTRAG_BG)
                                End If

                            Next

                            If tablestring <> "" Then
                                tablestring = tablestring & "</table>"
                                Dim tr As New StreamReader(DokPath & "\" & Programmoptionen.PARPC4.x4, Encoding.Default)
                                Dim mailbodyNew As String = tr.ReadToEnd
                                tr.Close() : tr = Nothing
                                mailbodyNew = mailbodyNew.Replace("*DATEN*", tablestring)

                                Dim smail As New MailMessage
                                With smail
                                    .From = New MailAddress(Programmoptionen.PARPC4.x3.Split("|")(0), "Pelvetor")
                                    ' Responsible users go in To. The area address is added as CC,
                                    ' or becomes the only To recipient when neither user has an
                                    ' address.
                                    If sachbMail <> "" Then .To.Add(sachbMail)
                                    If zfkMail <> "" Then .To.Add(zfkMail)
                                    If .To.Count > 0 Then
                                        .CC.Add(xMail)
                                    Else
                                        .To.Add(xMail)
                                    End If
                                    .Subject = "Erinnerung: Ablauf Bankgarantien Lieferanten"
                                    .Body = mailbodyNew
                                    .IsBodyHtml = True
                                    If Programmoptionen.PARPC4.x5 <> "" Then
                                        .Attachments.Add(New Attachment(DokPath & "\" & Programmoptionen.PARPC4.x5))
                                        .Attachments(0).ContentId = "Logo.jpg"
                                        .Attachments(0).ContentDisposition.FileName = "Logo.jpg"
                                        .Attachments(0).ContentDisposition.Inline = True
                                    End If
                                End With
                                Dim sc As New SmtpClient
                                sc.Timeout = 50000
                                sc.Host = Programmoptionen.PARPC4.x1.Split("|")(0)
                                sc.Port = Programmoptionen.PARPC4.x1.Split("|")(1)
                                sc.EnableSsl = IIf(Programmoptionen.PARPC4.x1.Split("|")(2) = "J", True, False)
                                sc.Credentials = New System.Net.NetworkCredential(Programmoptionen.PARPC4.x3.Split("|")(1), Programmoptionen.PARPC4.x3.Split("|")(2))
                                Try
                                    sc.Send(smail)
                                Catch ex As Exception
                                    ' A failed send is logged with the project number, and
                                    ' processing continues with the next project.
                                    Logfill("Abgelaufene Haftbriefe: Fehler beim Senden des Emails für Projekt " & xPROJEKT.PJprojektnr & vbNewLine & ex.ToString, xLogfile)
                                End Try
                            End If

                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any other error stops the rest of this run's processing and is logged. The
            ' disconnect below still runs.
            Logfill("FEHLER: " & ex.ToString, xLogfile)
        End Try
        dbconn.DisConnect()

    End Sub


    ''' <summary>
    ''' Header text is written as given, without HTML encoding. The sixth column is right-aligned to
    ''' sit over the amounts.
    ''' </summary>
    Private Function HtmlERheader(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String, ByVal z6 As String) As String
        Return "<tr><th>" & z1 & "</th><th>" & z2 & "</th><th>" & z3 & "</th><th>" & z4 & "</th><th>" & z5 & "</th><th align=right>" & z6 & "</th></tr>"
    End Function
    ''' <summary>
    ''' Each cell goes through HtmlText, so 'A &amp; B' becomes 'A &amp;amp; B'. Names containing
    ''' &lt;, &gt; or &amp; therefore cannot break the table markup.
    ''' </summary>
    Private Function HtmlERzeile(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String, ByVal z6 As String) As String
        Return "<tr><td>" & HtmlText(z1) & "</td><td>" & HtmlText(z2) & "</td><td>" & HtmlText(z3) & "</td><td>" & HtmlText(z4) & "</td><td>" & HtmlText(z5) & "</td><td align=right>" & HtmlText(z6) & "</td></tr>"
    End Function
    ''' <summary>
    ''' Three-column header for the user's own follow-ups; none of its columns is right-aligned.
    ''' </summary>
    Private Function HtmlWVheader(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String) As String
        Return "<tr><th>" & z1 & "</th><th>" & z2 & "</th><th>" & z3 & "</th></tr>"
    End Function
    Private Function HtmlWVzeile(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String) As String
        Return "<tr><td>" & HtmlText(z1) & "</td><td>" & HtmlText(z2) & "</td><td>" & HtmlText(z3) & "</td></tr>"
    End Function
    ''' <summary>
    ''' Four columns, because the delegated list starts with the assigned user's name.
    ''' </summary>
    Private Function HtmlWV2header(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String) As String
        Return "<tr><th>" & z1 & "</th><th>" & z2 & "</th><th>" & z3 & "</th><th>" & z4 & "</th></tr>"
    End Function
    Private Function HtmlWV2zeile(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String) As String
        Return "<tr><td>" & HtmlText(z1) & "</td><td>" & HtmlText(z2) & "</td><td>" & HtmlText(z3) & "</td><td>" & HtmlText(z4) & "</td></tr>"
    End Function
    ''' <summary>
    ''' Five columns with the last one right-aligned. It serves both the per-user KT table and the
    ''' IBAN table.
    ''' </summary>
    Private Function HtmlKTheader(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String) As String
        Return "<tr><th>" & z1 & "</th><th>" & z2 & "</th><th>" & z3 & "</th><th>" & z4 & "</th><th align=right>" & z5 & "</th></tr>"
    End Function
    Private Function HtmlKTzeile(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String) As String
        Return "<tr><td>" & HtmlText(z1) & "</td><td>" & HtmlText(z2) & "</td><td>" & HtmlText(z3) & "</td><td>" & HtmlText(z4) & "</td><td align=right>" & HtmlText(z5) & "</td></tr>"
    End Function
    ''' <summary>
    ''' The guarantee table has no right-aligned column, since its last column is a date.
    ''' </summary>
    Private Function HtmlWVBheader(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String) As String
        Return "<tr><th>" & z1 & "</th><th>" & z2 & "</th><th>" & z3 & "</th><th>" & z4 & "</th><th>" & z5 & "</th></tr>"
    End Function
    Private Function HtmlWVBzeile(ByVal z1 As String, ByVal z2 As String, ByVal z3 As String, ByVal z4 As String, ByVal z5 As String) As String
        Return "<tr><td>" & HtmlText(z1) & "</td><td>" & HtmlText(z2) & "</td><td>" & HtmlText(z3) & "</td><td>" & HtmlText(z4) & "</td><td>" & HtmlText(z5) & "</td></tr>"
    End Function
    ''' <summary>
    ''' WebUtility.HtmlEncode replaces characters such as &lt;, &gt;, &amp; and quotes with HTML
    ''' entities.
    ''' </summary>
    Private Function HtmlText(ByVal s As String) As String
        Return System.Net.WebUtility.HtmlEncode(s)
    End Function
    ''' <summary>
    ''' Each message goes to the console when output is on, to A_BO.PelvetorLog under "NOTIFY", and
    ''' to the log file.
    ''' </summary>
    Private Sub Logfill(lMsgText As String, logfile As String)
        If nOutput Then Console.WriteLine(lMsgText)
        Call BO.A_BO.PelvetorLog(lMsgText, "NOTIFY")
        Try
            ' A log file larger than 20,000,000 bytes is deleted before writing, so the append
            ' below starts a new file. Errors during this check go only to the console.
            If System.IO.File.Exists(logfile) Then
                Dim lFileInfo = New System.IO.FileInfo(logfile)
                If lFileInfo.Length > 20000000 Then
                    lFileInfo.Delete()
                End If
            End If
        Catch ex As Exception
            If nOutput Then Console.WriteLine(ex.ToString)
        End Try

        Try
            ' The file is opened in append mode and closed again after each message, so every call
            ' reopens it.
            Dim lLogWriter As New StreamWriter(logfile, True)
            ' The separator line marks the start of a run in the file.
            If FirstLogCall Then lLogWriter.WriteLine(Now.ToShortDateString & vbTab & Now.ToLongTimeString & vbTab & "--------------------")
            FirstLogCall = False
            ' An empty message writes a single space with no timestamp.
            If lMsgText.Length > 0 Then
                lLogWriter.WriteLine(Now.ToShortDateString & vbTab & Now.ToLongTimeString & vbTab & lMsgText)
            Else
                lLogWriter.WriteLine(" ")
            End If
            lLogWriter.Close()
        Catch ex As Exception
            If nOutput Then Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Module
