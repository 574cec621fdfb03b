Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core
Imports GCON.syKonstanten

<System.Runtime.InteropServices.Guid("93DC22DF-EBC3-4018-8DB6-338C4F43457C")> _
<System.Runtime.InteropServices.ProgId("Pelvetor OutlookAddin.Connect")> _
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

#Region "Private Member deklarieren"
    ''' <summary>
    ''' Late-bound as Object and referred to below as ApplicationObject, so member calls are
    ''' resolved at run time and a wrong member name fails only when its line runs.
    ''' </summary>
    Private applicationObject As Object
    Private addInInstance As Object
    Public WithEvents Pelvetor As Microsoft.Office.Core.CommandBarButton
    Public WithEvents SentItemsAdd As Outlook.Items        'Für neue Mails in SentItems
    Public WithEvents CalItems As Outlook.Items            'Für Kalendereinträge
    Public WithEvents DeletedItems As Outlook.Items        'Für Ereignisse wenn Mail in DeletedItems gelegt wird
    Public WithEvents TaskItems As Outlook.Items        'Für AufgabeneÖändern, löschen neu'
    Public WithEvents MailTimer As New System.Windows.Forms.Timer        'Timer um Mail zu versenden bzw. abzulegen'

#End Region

    'Benötigt für Versenden-Funktion'
    Public MailsOut As New Queue        'Behältnis für zu erzeugende neue Outlook-Mails'
    Public ItemDelete As New Queue
    Private CHKmaildelete As Boolean        'Kennzeichen ob schon mal beim Löschen nachgefragt wurde'
    Private CHKmailforward As Boolean        'Kennzeichen ob schon mal beim Weiterleiten nachgefragt wurde'
    Private CHKmailreply As Boolean        'Kennzeichen ob schon mal beim Antworten nachgefragt wurde'
    Private MailSig As String        'Signature'
    Private CHKoutgoingMail As Boolean        'Versendefunktionalität wird von Config.xml gesteuert'
    Private CHKPelvetorContactsOnly As Boolean        'Weiterleitung von Mails an Outlook-Kontakte nur wenn Kontakt in Pelvetor-Kontakte existiert'
    Private ERRflag As Boolean
    Private PathPGM As String              'Pfad zu Exe/Setup/AddIn CarzimaOutlookaddin.DLL'
    Private AddInActive As String        'Wird ein AddIn wirklich aktiv geschaltet? Hier für Debugging interessant'
    Private FirmaAktuell As Long        'Firmen ID des momentan aktiven Outlook-Exploreres'


    'Grundsätzliches Läuft nur 1 Mailbox?
    Private TimerStarted As Boolean

    'Shutdown
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

        'Für Debugging global aktivieren'
        System.Diagnostics.Trace.WriteLine("OnBeginShutdown-Event")

        'Logging starten'
        PrintLog("-------", "--------------------------------------------------------")
        PrintLog("ShtDwn", "OnBeginShutDown - Start")

        'Stop Eventhandling'
        If SentItemsAdd IsNot Nothing Then SentItemsAdd = Nothing
        ' Assigning Nothing to a WithEvents field detaches its handlers, so no further events from
        ' these folders reach the add-in.
        If CalItems IsNot Nothing Then CalItems = Nothing
        If DeletedItems IsNot Nothing Then DeletedItems = Nothing

        'Zu Pelvetor-Datenbank trennen'
        Try
            ' Both connections share one Try, so an error while closing gCnnM skips gCnn.
            If gCnnM IsNot Nothing Then
                If gCnnM.State = ConnectionState.Open Then
                    PrintLog("ShtDwn", ".. Close DB-Connection to PelvetorMain.mdb")
                    gCnnM.Close()
                Else
                    PrintLog("ShtDwn", ".. no open DB-Connection to PelvetorMain.mdb")
                End If
            Else
                PrintLog("ShtDwn", ".. no DB-Connection to PelvetorMain.mdb")
            End If

            If gCnn IsNot Nothing Then
                If gCnn.State = ConnectionState.Open Then
                    PrintLog("ShtDwn", ".. Close DB-Connection to Pelvetor.mdb")
                    gCnn.Close()
                Else
                    PrintLog("ShtDwn", ".. no open DB-Connection to Pelvetor.mdb")
                End If
            Else
                PrintLog("ShtDwn", ".. no DB-Connection to Pelvetor.mdb")
            End If

        Catch ex As Exception
            PrintLog("ShtDwn", "-Except:Disconnect DB - " & ex.ToString())
        End Try

        'Variablen löschen, so scheint es Outlook nicht zu Crashen, wenn schließen nochmal kommt'
        gCnn = Nothing
        gCnnM = Nothing

        'Timer zerstören'
        Try
            'Timer stoppen'
            MailTimer.Stop()
            ' After this, a repeated shutdown throws on MailTimer.Stop, which the empty Catch
            ' absorbs.
            MailTimer = Nothing
        Catch ex As Exception
        End Try

        PrintLog("ShtDwn", "OnBeginShutDown - Ende")

        'Button der explizit gelöscht werden muss'
        If Pelvetor IsNot Nothing Then Pelvetor.Delete()
        ' Clearing the field makes a repeated shutdown skip the Delete above.
        Pelvetor = Nothing

        'Versuchen die 2 Temnporärdateien zu löschen'
        Try
            ' Names are per machine, e.g. PathPGM followed by "OutlookAddIn_PC01.MailIn". A file
            ' that does not exist raises no error, but if the first delete throws, the second is
            ' skipped.
            IO.File.Delete(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailIn")
            IO.File.Delete(PathPGM & "OutlookAddIn_" & System.Environment.MachineName & ".MailOut")
        Catch ex As Exception
        End Try

    End Sub

    'Event wird ausgelöst, wenn sich die Collection der verfügbaren AddIns ändert.
    'Könnte z.B. ein AddIn nachgeladen werden, z.B. Desinfekto wäre Fachlich Sinnvoll, 
    'oder 1 AddIn wird deaktiviert'
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        System.Diagnostics.Trace.WriteLine("OnAddInsUpdate-Event")

        ' ERRflag is set in OnStartupComplete when the registry path or the default folders could
        ' not be read.
        If ERRflag Then Exit Sub

        Try
            ' addInInstance is late-bound, so a host object without Connected raises here and
            ' lands in the Catch.
            If addInInstance.Connected = True Then
                Trace.WriteLine("This add-in is connected.")
            Else
                Trace.WriteLine("This add-in is not connected.")
            End If
        Catch ex As Exception
            Trace.WriteLine("Not a registered add-in.")
        End Try
    End Sub 'OnAddInsUpdate

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

        System.Diagnostics.Trace.WriteLine("OnStartUpComplete-Event")

        Try
            'Explorer-Ordner'
            System.Diagnostics.Trace.WriteLine("SentFolder=" & (ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).name))
            System.Diagnostics.Trace.WriteLine("Calender=" & (ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).name))
            System.Diagnostics.Trace.WriteLine("Tasks=" & (ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks).name))
            System.Diagnostics.Trace.WriteLine("DeletedFolder=" & (ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems).name))
        Catch ex As Exception
        End Try

        If ERRflag Then Exit Sub

        Try
            'Pfad ermitteln'
            Try
                ' A missing key makes OpenSubKey return Nothing, and a missing value makes
                ' GetValue return Nothing. Either way the next line throws, and ERRflag disables
                ' the add-in for this session.
                Dim resultSet As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn", False)
                PathPGM = resultSet.GetValue("PathPGM").ToString()
            Catch ex As Exception
                MsgBox("FEHLER: Pelvetor-Programmverzeichnis nicht in Registry vorhanden." & vbCrLf & _
                        "AddIn wurde deaktiviert.", MsgBoxStyle.Exclamation, "OnStartup-Reading Registry")
                ERRflag = True
                Exit Sub
            End Try

            'FileLogging'
            PrintLog("Start", "OnStartUpComplete - Start")
            'Logging funktioniert erst ab hier wenn PathPGM neu zugewiesen wurde und noch nicht gecrasht
            'Mailprogramm ermitteln und versuchen es an das Outlook-Ereignis anzuhängen'
            Try
                ' If this fails the method returns without setting ERRflag, so no folder events
                ' are hooked but OnAddInsUpdate still runs.
                PrintLog("Start", "Explorers.Count = " & ApplicationObject.Explorers.Count)
                'Während Vor Version zwischen Exchange und Lokalem, hier hängt es, wird einfach nicht gesetzt'
            Catch ex As Exception
                'Doch keine Explorer-Fenster schon offen'
                'DebugLogging'
                PrintLog("Start", "-- Exit: Fehler beim Zugriff auf ApplicationObject.Explorers" & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try

            Try
                ' Each WithEvents field attaches its handlers and holds the Items reference while
                ' the add-in runs. A failure leaves the folders before it hooked and the rest not.
                SentItemsAdd = ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).Items
                CalItems = ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar).Items
                TaskItems = ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks).Items
                DeletedItems = ApplicationObject.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems).Items
            Catch ex As Exception
                'DebugLogging'
                PrintLog("Start", "-- Exit: Ordner für 'gesendet' konnte nicht ermittelt werden")
                MsgBox("FEHLER: AddIn für Pelvetor konnte nicht verbunden werden", MsgBoxStyle.Exclamation, "Pelvetor OutlookAddIn")
                ERRflag = True
                Exit Sub
            End Try

            'Testen ob der Explorer existiert'
            If ApplicationObject.ActiveExplorer Is Nothing Then
                'DebugLogging'
                PrintLog("Start", "-- Exit: ActiveExplorer ist leer, Count = " & ApplicationObject.Explorers.Count)
                For i As Long = 1 To ApplicationObject.Explorers.Count
                    PrintLog("Start", "-- Exit: " & ApplicationObject.Explorers(i).Caption)
                Next
                ' Returns with folder events already hooked but no button, and ERRflag stays
                ' False.
                Exit Sub
            End If

            'Pelvetor Button auf Symbolleiste erstellen'
            Try

                'Test ob Button bereits existiert und wenn nothing, dann neu anlegen'
                Pelvetor = ApplicationObject.ActiveExplorer.CommandBars("Standard").FindControl(Office.MsoControlType.msoControlButton, , 891, False, True)

                If Pelvetor Is Nothing Then
                    'Pelvetor-Button neu erzeugen'
                    PrintLog("Start", "... Button wird erstellt")
                    ' A missing or unreadable image throws into the Catch below before the button
                    ' is added, so Pelvetor stays Nothing there.
                    Dim NewCaptionImage As New System.Drawing.Bitmap(PathPGM & "Pelvetor.ms1")
                    Dim NewMaskImage As New System.Drawing.Bitmap(PathPGM & "Pelvetor.ms2")

                    ' 891 goes in as the Parameter, and the final False makes the button
                    ' persistent. It therefore survives restarts and has to be deleted explicitly
                    ' on shutdown.
                    Pelvetor = ApplicationObject.ActiveExplorer.CommandBars("Standard").Controls.Add(Office.MsoControlType.msoControlButton, , 891, , False)

                    With Pelvetor
                        .BeginGroup = True
                        .Caption = "Pelvetor"
                        .DescriptionText = ""
                        .Enabled = True
                        ' The "!<ProgId>" form routes the click to this COM add-in, so the text
                        ' must match the ProgId attribute on the class.
                        .OnAction = "!<Pelvetor OutlookAddIn.Connect>"
                        .Style = Office.MsoButtonStyle.msoButtonIconAndCaption
                        .Tag = "891"
                        .TooltipText = "eMail und Kontakte in Pelvetor ablegen"
                        .Picture = PictureClass.GettIPictureDispFromPicture(NewCaptionImage)
                        .Mask = PictureClass.GettIPictureDispFromPicture(NewMaskImage)
                        .Visible = True
                    End With
                Else
                    PrintLog("Start", "... Button existiert schon")
                    ' The existing button keeps the picture and mask it was saved with; only text,
                    ' tag and state are reapplied.
                    With Pelvetor
                        .BeginGroup = True
                        .Caption = "Pelvetor"
                        .DescriptionText = ""
                        .Enabled = True
                        .OnAction = "!<Pelvetor OutlookAddIn.Connect>"
                        .Style = Office.MsoButtonStyle.msoButtonIconAndCaption
                        .Tag = "891"
                        .TooltipText = "eMail und Kontakte in Pelvetor ablegen"
                        .Visible = True
                    End With
                End If

                'DebugLogging'
                PrintLog("Start", "OnStartUpComplete-Ende") 'LogFile auch offen bis Outlook geschlossen wird'

            Catch ex As Exception
                ' Nothing here means the failure came before the button was added. In either case
                ' the config is still read, since that Try is separate.
                If Pelvetor Is Nothing Then
                    Trace.WriteLine(ex.ToString)
                    MsgBox("FEHLER: Button Pelvetor konnte nicht gesetzt werden." & vbCrLf & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Pelvetor OutlookAddIn")
                Else
                    Trace.WriteLine(ex.ToString)
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Pelvetor-Outlook AddIn")
                End If
            End Try

            'Config.XML lesen'
            Try
                Dim XMLConfig As New Xml.XmlDocument
                ' With no resolver, DTDs or entities referenced by the file are not fetched.
                XMLConfig.XmlResolver = Nothing

                XMLConfig.Load(PathPGM & "\Pelvetor OutlookAddin.config")

                Try
                    ' A missing node throws on InnerText, and text CBool cannot convert, such as
                    ' "yes", throws too; each setting falls back to False on its own. A value of
                    ' "1" gives True and "0" gives False.
                    CHKoutgoingMail = CBool(XMLConfig.SelectSingleNode("/Config/OutgoingMail").InnerText)
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                    CHKoutgoingMail = False
                End Try
                Try
                    CHKPelvetorContactsOnly = CBool(XMLConfig.SelectSingleNode("/Config/PelvetorContactsOnly").InnerText)
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                    CHKPelvetorContactsOnly = False
                End Try
                System.Diagnostics.Trace.WriteLine("XML-Config=" & CHKoutgoingMail & " " & CHKPelvetorContactsOnly)


            Catch ex As Exception
                ' A missing or malformed config file turns both settings off.
                Trace.WriteLine(ex.ToString)
                CHKoutgoingMail = False
                CHKPelvetorContactsOnly = False
            End Try

        Catch ex As Exception
            MsgBox("Fehler in Event OnStartupComplete aufgetreten" & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Pelvetor OutlookAddIn")
        End Try

    End Sub

    'Event wird beim Disconnect-Handshake ausgelöst. Durch AddInInstanz.connect=false oder Explorert is nicht mehr oeffen
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        ' A failing step is skipped rather than raised, so ApplicationObject is still released and
        ' the closing log lines are written.
        On Error Resume Next
        System.Diagnostics.Trace.WriteLine("OnDisconnection-Event")

        'DebugLogging'
        PrintLog("-------", "--------------------------------------------------------")
        PrintLog("DConn", "OnDisconnection - Start")
        PrintLog("DConn", ".. RemoveMode = if " & CStr(RemoveMode) & " <> 0 --> Call OnBeginShutDown")

        ' On host shutdown Outlook has already called OnBeginShutdown before this event, so
        ' cleanup runs here only for other modes, such as the user unloading the add-in. The
        ' Nothing checks and empty Catches there let a second pass run without raising.
        If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
            OnBeginShutdown(custom)
        End If

        ApplicationObject = Nothing

        'DebugLogging'
        PrintLog("DConn", "OnDisconnection - Ende")
        PrintLog("*******", "********************************************************")
        ' The blank lines separate sessions in the log.
        PrintLog("", "")
        PrintLog("", "")

    End Sub

End Class
