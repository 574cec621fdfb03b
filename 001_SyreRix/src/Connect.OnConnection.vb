' Connects the Outlook add-in and handles its toolbar button, sharing state through class-level
' fields such as ERRflag, AddInActive, PathPGM, applicationObject and the ItemDelete queue.
' OnConnection reads the user's settings from the Software\Pelvetor registry keys, prepares the
' user folder and log, removes leftover lock files, starts the mail timer and keeps the Outlook
' application object, disabling the button's work through ERRflag when a required value is
' missing. Pelvetor_Click checks the selection and the per-machine MailOut lock, writes its own
' MailIn lock, opens the database connections and passes each selected item to Pelvetor_store
' before deleting queued items and cleaning up.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal

Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Imports System.Configuration.Assemblies
Imports System.Type
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms


Imports Microsoft.Win32.Registry
Imports SyreRix.ValneRex
Imports Microsoft.VisualBasic.Devices
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports Redemption
Imports System.Security.Permissions

Partial Public Class Connect
    Implements IDTExtensibility2

#Region " IDTExtensibility2 Implementation "

    ' ******************************************************************
    Public Sub OnConnection(ByVal application As Object, _
            ByVal connectMode As Extensibility.ext_ConnectMode, _
            ByVal addInInst As Object, ByRef custom As System.Array) _
            Implements Extensibility.IDTExtensibility2.OnConnection
        ' ******************************************************************
        Trace.WriteLine("OnConnection-Event")

        Try
            'Verzeichnisse anlegen wennd sie noch nicht existieren
            Dim di As New DirectoryInfo(gUserApplPath)
            ' The temp subfolder is only created together with a missing main folder, so an
            ' existing main folder without temp is left as it is; any failure here is ignored.
            If Not di.Exists Then
                CreateDirectory(gUserApplPath)
                CreateDirectory(gUserApplPath & "\temp")
            End If

        Catch ex As Exception

        End Try

        Try
            Dim sVarWert As String, sVarWertUser As String

            gWinUser = Environment.UserName
            ' Company 1 is the default and stays in place when the key or the LastFirma value is
            ' absent, because GetValue on a Nothing key or ToString on a missing value throws and
            ' the exception is swallowed.
            gFirma = 1
            Dim keyCUser As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", False)
            Try
                sVarWert = keyCUser.GetValue("LastFirma").ToString()
                gFirma = CLng(sVarWert)

            Catch ex As Exception
            End Try

            Dim keyHKCU As RegistryKey
            keyHKCU = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", False)
            ' LastUser overrides the Windows user name only when the value exists, so the check
            ' below fails only when the stored or system name is an empty string.
            Try
                sVarWertUser = keyHKCU.GetValue("LastUser").ToString()
                gWinUser = sVarWertUser
            Catch ex As Exception
            End Try
            ' A failed read leaves sVarWert as Nothing, which VB concatenates as an empty string,
            ' so tracing cannot throw here.
            Trace.WriteLine("OnConnection- LastFirma=" & sVarWert)
            Trace.WriteLine("OnConnection- LastUser=" & sVarWertUser)

            If Len(gWinUser) = 0 Then
                MsgBox("FEHLER: Pelvetor-Benutzer konnte nicht gelesen werden." & vbCrLf & _
                         "Bitte zuerst Pelvetor starten." & vbCrLf & "AddIn wurde deaktiviert.", MsgBoxStyle.Exclamation, "OnConnection-Reading Registry")
                ERRflag = True
                Exit Sub
            End If

            'Check ob Addin überhaupt installiert ist
            Dim keyPelvetorAddIn As RegistryKey
            ' A missing OutlookAddIn key or PathPGM value throws and disables the add-in for this
            ' session. File names are appended to PathPGM directly, so the stored value has to end
            ' with a path separator.
            Try
                keyPelvetorAddIn = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn", False)
                PathPGM = keyPelvetorAddIn.GetValue("PathPGM").ToString()
            Catch ex As Exception
                MsgBox("FEHLER: Pelvetor-Programmverzeichnis nicht in Registry vorhanden." & vbCrLf & _
                              "AddIn wurde deaktiviert.", MsgBoxStyle.Exclamation, "OnConnection-Reading Registry")
                ERRflag = True
                Exit Sub
            End Try
            Trace.WriteLine("OnConnection- PathPgm=" & PathPGM)


            Try
                Trace.WriteLine("OnConnection- LogFile löschen")
                'LogFile löschen wenns zu groß ist
                Dim sFile As String = gUserApplPath & "\Pelvetor OutlookAddIn.log"
                ' The log is removed once it grows past 50000 bytes, before the first PrintLog of
                ' this session, so each connect can start a fresh log.
                If File.Exists(sFile) Then
                    Dim fil As New IO.FileInfo(sFile)
                    If fil.Length > 50000 Then fil.Delete()
                End If
            Catch ex As Exception
                Trace.WriteLine("OnConnection- Error Logfile delete " & ex.ToString)
            End Try

            Try
                PrintLog("=======", "========================================================")
                PrintLog("Connect", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                PrintLog("Connect", ".. connectMode = " & CStr(connectMode) & " <> 1 --> Call OnStartUpComplete")
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "OnConnection-Start PrintLog")
            End Try

            'LockFiles löschen falls sie noch vorhanden sind
            Try
                ' Lock names include the machine name, so machines sharing PathPGM keep separate
                ' locks. A lock left from an earlier session would otherwise block the button
                ' permanently, and File.Delete does not throw for a file that is absent.
                File.Delete(PathPGM & "OutlookAddIn_" & Environment.MachineName & ".MailIn")
                File.Delete(PathPGM & "OutlookAddIn_" & Environment.MachineName & ".MailOut")
            Catch ex As Exception
                Trace.WriteLine("OnConnection- Error Lockfile delete " & ex.ToString)
            End Try

            Try
                Dim key As RegistryKey
                key = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn", False)
                ' Only the exact value "0" disables the add-in; if the key or value is missing,
                ' the exception path treats the add-in as active with "1".
                AddInActive = key.GetValue("Active").ToString()
                If AddInActive = "0" Then
                    PrintLog("Connect", "AddIn manuell deaktiviert - Registry Active = 0")
                    ERRflag = True
                End If
            Catch ex As Exception
                AddInActive = "1"
            End Try
            Trace.WriteLine("OnConnection- Active=" & AddInActive)

            ' The 5000 ms timer starts only when no earlier step set ERRflag, and TimerStarted
            ' records that it is running.
            If Not ERRflag Then
                Try
                    MailTimer.Interval = 5000 '5 sec.
                    MailTimer.Start() 'Start SavetoDB Timer
                    TimerStarted = True
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "OnConnection-Starting Timer")
                    ERRflag = True
                End Try
            End If

            Try
                ' The application object is stored even when ERRflag is already set, but the
                ' earlier Exit Sub paths return before this line and leave it unset.
                applicationObject = application
                addInInstance = addInInst

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "OnConnection-Init Application")
                ERRflag = True
            End Try

            If applicationObject Is Nothing Then
                MsgBox("FEHLER: ApplicationObject ist leer", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "OnConnection")
            End If

            Try
                Trace.WriteLine("OnConnection- connectMode=" & CStr(connectMode))


                ' When the add-in is loaded after Outlook has started, the host does not raise
                ' OnStartupComplete, so it is called here instead.
                If Not connectMode = Extensibility.ext_ConnectMode.ext_cm_Startup Then
                    OnStartupComplete(custom)
                End If

                'Wenn User Startupcomplete selbst auslösen will
                If System.IO.File.Exists(PathPGM & "ForceLoad.yes") Then
                    MsgBox("OnStartupComplete wird durch ForceLoad.yes aufgerufen !")
                    OnStartupComplete(custom)
                End If

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "OnConnection-Call OnStartupComplete")
                ERRflag = True
            End Try

            PrintLog("Connect", "OnConnection - Ende")

        Catch ex As Exception
            MsgBox("Fehler in Event OnConnection aufgetreten" & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Pelvetor OutlookAddIn")
            ERRflag = True
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The checks run in a fixed order: manual deactivation, ERRflag, Redemption availability, a
    ''' valid selection, an already linked appointment, and finally the MailOut lock.
    ''' </summary>
    Private Sub Pelvetor_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Pelvetor.Click
        If AddInActive = "0" Then
            MsgBox("Pelvetor OutlookAddIn wurde manuell deaktiviert", MsgBoxStyle.Critical, "Pelvetor")
            Exit Sub
        End If

        If ERRflag Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        Dim k As Long
        Dim lockStream As StreamWriter

        Dim oSafeItem As Redemption.SafeMailItem

        Try
            Try
                ' Creating a SafeMailItem serves only as a probe. On failure, regsvr32 registers
                ' the DLL in a hidden process that Shell starts without waiting for it to finish,
                ' and processing continues either way.
                oSafeItem = New Redemption.SafeMailItem
            Catch ex As Exception
                PrintLog("Reg", "Redemption-Registrierung mit regsvr32 " & PathPGM & "redemption.dll")
                Try
                    Shell("regsvr32 """ & PathPGM & "Redemption.dll""", AppWinStyle.Hide)
                Catch ex2 As Exception
                    PrintLog("Reg", "* ERROR: " & ex2.ToString)
                    MsgBox("Fehler beim Registrieren von Redemption.dll !" & vbCrLf & vbCrLf & ex2.ToString, MsgBoxStyle.Critical, "Pelvetor")
                End Try
            End Try

            ' Only the first selected item's class is checked, so other items in a multiple
            ' selection reach Pelvetor_store unchecked. Any exception, for example one caused by
            ' having no explorer, ends with the information message.
            If applicationObject.ActiveExplorer.Selection Is Nothing Then
                MsgBox("Es wurde kein Eintrag markiert", MsgBoxStyle.Critical, "Fehler")
                Exit Sub
            ElseIf applicationObject.ActiveExplorer.Selection.Count = 0 Then
                MsgBox("Es wurde kein Eintrag markiert", MsgBoxStyle.Critical, "Fehler")
                Exit Sub
            ElseIf applicationObject.ActiveExplorer.Selection.Item(1).Class <> Microsoft.Office.Interop.Outlook.OlObjectClass.olMail And _
                   applicationObject.ActiveExplorer.Selection.Item(1).Class <> Microsoft.Office.Interop.Outlook.OlObjectClass.olAppointment And _
                   applicationObject.ActiveExplorer.Selection.Item(1).Class <> Microsoft.Office.Interop.Outlook.OlObjectClass.olContact Then

                MsgBox("Es können nur eMail-Dokumente, Termine oder Kontakte verarbeitet werden", MsgBoxStyle.Critical, "Fehler")
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Es wurde kein gültiges Objekt für die Verarbeitung markiert", MsgBoxStyle.Information, "Hinweis")
            Exit Sub
        End Try

        'Prüfen ob Termin bereits verarbeitet worden ist.
        If applicationObject.ActiveExplorer.Selection.Item(1).Class = Microsoft.Office.Interop.Outlook.OlObjectClass.olAppointment Then
            Dim TerminList() As String
            ' An appointment counts as already linked when BillingInformation splits into exactly
            ' two parts: "switch|case" from the calendar handler or "*firm|case" from this button.
            Try
                TerminList = applicationObject.ActiveExplorer.Selection.Item(1).BillingInformation.Split("|")
            Catch ex As Exception
            End Try

            If TerminList.Length = 2 Then
                MsgBox("Termin wurde bereits mit Pelvetor verknüpft", , "Termin ablegen")
                Exit Sub
            End If
        End If

        ' An existing MailOut lock means outgoing mails are being saved, and the click is refused
        ' rather than queued.
        If File.Exists(PathPGM & "OutlookAddIn_" & Environment.MachineName & ".MailOut") Then

            MsgBox("Speicherung von ausgehenden Mails ist aktiv." & vbCrLf & vbCrLf & "Bitte später versuchen", MsgBoxStyle.Critical, "Hinweis")

        Else

            'Signalisierung dass Änderungen an DB vorgenommen werden
            lockStream = New StreamWriter(PathPGM & "OutlookAddIn_" & Environment.MachineName & ".MailIn")
            ' The file's existence is the signal to other code; its content is just the time with
            ' milliseconds.
            lockStream.WriteLine("[" & Now.ToLongTimeString & ":" & Now.Millisecond & "]")
            lockStream.Close()

            PrintLog("-------", "--------------------------------------------------------")
            PrintLog("MailIn", Now.ToShortTimeString & " | " & Now.ToShortDateString)
            Try
                ' Both ConnectPelvetorDB's result and the state of both connections must be good;
                ' otherwise the code jumps to cleanup, which still removes the MailIn lock.
                If Not ConnectPelvetorDB() Then
                    PrintLog("MailIn", "---Exit: DB-Verbindung nicht aufgebaut")
                    GoTo ERRtes
                End If
                If Not gCnnM.State = ConnectionState.Open Or Not gCnn.State = ConnectionState.Open Then
                    'DB Verbindung wurde unterbrochen
                    PrintLog("MailIn", "---Exit: DB-Verbindung verloren")
                    MsgBox("Keine Verbindung zu Datenbank !" & vbCrLf & vbCrLf & "Bitte Outlook beenden und neu starten.", MsgBoxStyle.Critical, "Datenbankfehler")
                    GoTo ERRtes
                End If

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error: DB connect ...")
                PrintLog("MailIn", "-Except: DB-Connect - " & ex.ToString)
                GoTo ERRtes
            End Try

            ' Pelvetor_store can queue items to delete, and a True result aborts the loop. Because
            ' deletion is deferred until every item is stored, the selection being iterated stays
            ' unchanged during the loop.
            ItemDelete.Clear()

            Try
                For k = 1 To applicationObject.ActiveExplorer.Selection.count

                    If Pelvetor_store(applicationObject.ActiveExplorer.Selection.Item(k)) Then
                        GoTo ERRtes
                    End If

                Next
                'Wenn gewünscht Mails löschen
                Do While ItemDelete.Count > 0
                    With ItemDelete.Dequeue
                        .Delete()
                    End With
                Loop
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error: MailIn ...")
                PrintLog("MailIn", "-Except: MailIn - " & ex.ToString)
            End Try

' This label is reached after a normal run and after every GoTo. Clearing the queue here means
' items queued before an abort are not deleted, and the MailIn lock is removed so outgoing saving
' can proceed.
ERRtes:

            'Close DB connect
            Try

                'Löschliste löschen
                ItemDelete.Clear()
                ClosePelvetorDB("MailIn")
                PrintLog("MailIn", "Ende")

                File.Delete(PathPGM & "OutlookAddIn_" & Environment.MachineName & ".MailIn")
            Catch ex As Exception

            End Try

            ' The cursor is reset only on this branch, after cleanup.
            Cursor.Current = Cursors.Default

        End If

    End Sub

End Class
