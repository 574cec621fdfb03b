' Opens and closes the two databases an Office add-in works with, writes a log file and turns a
' mail item into plain text. ConnectPelvetorDB and SwitchPelvetorDB follow the same path: read the
' database folder from the current user's registry, open PelvetorMain.mdb through gCnnM, read the
' company record, then open that company's data through gCnn, either a local Access file or a
' server database. Results are kept in shared globals such as gPath, gDB, gFirma, gWinUser and
' MailSig rather than returned. PrintLog records some failures to a file instead of a dialog.
Imports Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb


Imports System
Imports System.Drawing.Image
Imports System.Drawing.Imaging

Imports Microsoft.Win32

Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports CALTEZO
Imports CALTEZO.A_BO
Imports ValneRex

Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Returns True only when both connections are open and the company setup has run. Every Exit
    ''' Function path leaves the Boolean at its default, False. The company number comes from the
    ''' registry value LastFirma, falling back to 1.
    ''' </summary>
    Private Function ConnectPelvetorDB() As Boolean
        Dim RegKeyLast As Microsoft.Win32.RegistryKey
        RegKeyLast = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn")

        Dim LastFirma As String

        Dim LastUser As String
        Dim RegKey As Microsoft.Win32.RegistryKey

        Dim lPathDB As String
        Try
            ' OpenSubKey returns Nothing for a missing key and GetValue returns Nothing for a
            ' missing value, so either case throws here and the function ends with False. The
            ' empty-path branch below therefore runs only when PathDB exists but is empty.
            lPathDB = RegKeyLast.GetValue("PathDB").ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Read registry ...")
            Exit Function
        End Try
        ' With no stored path, the user picks the folder. The folder is saved to the registry only
        ' after PelvetorMain.mdb is found there.
        If lPathDB = "" Then
            Dim nFolderBrowser As New FolderBrowser_show
            lPathDB = nFolderBrowser.ErgPath
            If lPathDB = "" Then
                MsgBox("Pelvetor-Verarbeitung wurde abgebrochen.", MsgBoxStyle.Information, "Abbruch durch Benutzer")
                Return False
            Else
                gDBM = lPathDB + "\PelvetorMain.mdb"
                If FileExists(gDBM) = False Then
                    MsgBox("Datenbank »PelvetorMain.mdb« im Verzeichnis " & lPathDB & " nicht gefunden.", MsgBoxStyle.OkOnly, "Datenbankfehler")
                    Return False
                Else
                    Try
                        ' The key opened above is read-only, so it is reopened with write access
                        ' before SetValue.
                        RegKeyLast = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn", True)
                        RegKeyLast.SetValue("PathDB", lPathDB)
                    Catch x As Exception
                        MsgBox(x.ToString & "(" & x.HelpLink & ")", MsgBoxStyle.Exclamation, "Error: Write registry ...")
                        Exit Function
                    End Try
                End If
            End If
        End If
        ' gDBM is set again so it holds the path from either branch, e.g. PathDB "C:\Pel" gives
        ' "C:\Pel\PelvetorMain.mdb".
        gPath = lPathDB
        gDBM = lPathDB & "\PelvetorMain.mdb"

        Dim cnnPelvetorMain As New dbConnectionM
        cnnPelvetorMain.Connect(gDBM)
        ' The open state is read from the global gCnnM, not from cnnPelvetorMain.
        If gCnnM.State <> ConnectionState.Open Then
            MsgBox("Datenbank »PelvetorMain.mdb« konnte nicht geöffnet werden" & vbCrLf & vbCrLf & "ConnectionString:" & gCnnM.ConnectionString, MsgBoxStyle.OkOnly, "Datenbankfehler")
            ConnectPelvetorDB = False
            Exit Function
        End If
        ' PrintLog writes its log file into gUserApplPath.
        CreateDirectory(gUserApplPath)
        InitApp()
        gWinUser = Environment.UserName
        ' Company 1 stays in effect whenever LastFirma cannot be read.
        gFirma = 1
        ' On a first run the Pelvetor key is created with LastFirma "1", so company 1 is read back
        ' below.
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
        If RegKey Is Nothing Then
            Registry.CurrentUser.CreateSubKey("Software\Pelvetor")
            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
            RegKey.SetValue("LastFirma", "1")
        End If
        Try
            ' A missing LastFirma value makes ToString throw; the empty catch keeps gFirma at 1.
            LastFirma = RegKey.GetValue("LastFirma").ToString
            gFirma = LastFirma
        Catch ex As Exception

        End Try

        ' LastUser is seeded only when the key is missing here. If the key exists without
        ' LastUser, GetValue returns Nothing, the catch swallows the error and gWinUser stays the
        ' Windows user name.
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
        If RegKey Is Nothing Then
            Registry.CurrentUser.CreateSubKey("Software\Pelvetor")
            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
            RegKey.SetValue("LastUser", gWinUser)
        End If
        Try
            LastUser = RegKey.GetValue("LastUser").ToString
            gWinUser = LastUser
        Catch ex As Exception

        End Try

        ' Read_FIRMA gives Nothing for an unknown company. That failure goes only to the log, and
        ' the function returns False with gCnnM still open.
        Dim sFirma As New FIRMA
        sFirma = sFirma.Read_FIRMA(gFirma)
        If sFirma Is Nothing Then
            PrintLog("MailOut", "* Firma " & gFirma & " nicht gefunden.")
            Return False
        End If
        gDokPath = sFirma.FIRdir_dokvl
        gFilePath = sFirma.FIRdir_dokabl


        Dim cnnPelvetor As New dbConnection
        Try
            ' "A" means a local Pelvetor.mdb in the company folder. Any other value passes
            ' FIRdir_db as is, with the server from FIRsqlsvr.
            If sFirma.FIRsql = "A" Then
                gDB = sFirma.FIRdir_db & "\Pelvetor.mdb"
                cnnPelvetor.Connect(gDB, "A")
            Else
                gDB = sFirma.FIRdir_db
                gSQLserver = sFirma.FIRsqlsvr
                cnnPelvetor.Connect(gDB, "S")
            End If
        Catch x As Exception
            ' The exception is only logged; the state check below decides the result.
            PrintLog("MailOut", "DB öffnen fehlgeschlagen: " & x.ToString)
        End Try

        ' Code tables, user settings and parameter defaults are loaded only when gCnn is open, and
        ' MailSig is taken from gUSR after InitAppUser has run.
        If gCnn.State <> ConnectionState.Open Then
            MsgBox("Datenbank »Pelvetor.mdb« konnte nicht geöffnet werden" & vbCrLf & vbCrLf & "ConnectionString:" & gCnn.ConnectionString, MsgBoxStyle.OkOnly, "Datenbankfehler")
            ConnectPelvetorDB = False
        Else
            InitCodetabelle("OutlookAddIn")
            InitAppUser("")
            FirmaAktuell = gFirma

            Parameter.Standardwerte_initialisieren()
            MailSig = gUSR.USRmailsig

            ConnectPelvetorDB = True
        End If


    End Function

    ''' <summary>
    ''' Closes the open connections and reconnects to company nFirma. Unlike ConnectPelvetorDB, it
    ''' keeps an existing gWinUser and does not read LastFirma.
    ''' </summary>
    Private Function SwitchPelvetorDB(ByVal nFirma As Long) As Boolean
        ' All four calls share one Try, so an error on gCnn skips closing gCnnM. Errors are
        ' ignored so the reconnect still runs.
        Try
            gCnn.Close()
            gCnnM.Close()
            gCnn.Dispose()
            gCnnM.Dispose()
        Catch

        End Try
        Dim RegKeyLast As Microsoft.Win32.RegistryKey
        RegKeyLast = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn")

        Dim LastUser As String
        Dim RegKey As Microsoft.Win32.RegistryKey

        Dim lPathDB As String
        Try
            ' Registry handling matches ConnectPelvetorDB: a missing key or value ends the
            ' function with False.
            lPathDB = RegKeyLast.GetValue("PathDB").ToString
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Read registry ...")
            Exit Function
        End Try
        If lPathDB = "" Then
            Dim nFolderBrowser As New FolderBrowser_show
            lPathDB = nFolderBrowser.ErgPath
            If lPathDB = "" Then
                MsgBox("Pelvetor-Verarbeitung wurde abgebrochen.", MsgBoxStyle.Information, "Abbruch durch Benutzer")
                Return False
            Else
                gDBM = lPathDB + "\PelvetorMain.mdb"
                If FileExists(gDBM) = False Then
                    MsgBox("Datenbank »PelvetorMain.mdb« im Verzeichnis " & lPathDB & " nicht gefunden.", MsgBoxStyle.OkOnly, "Datenbankfehler")
                    Return False
                Else
                    Try
                        RegKeyLast = Registry.CurrentUser.OpenSubKey("Software\Pelvetor\OutlookAddIn", True)
                        RegKeyLast.SetValue("PathDB", lPathDB)
                    Catch x As Exception
                        MsgBox(x.ToString, MsgBoxStyle.Exclamation, "Error: Write registry ...")
                        Exit Function
                    End Try
                End If
            End If
        End If
        gPath = lPathDB
        gDBM = lPathDB & "\PelvetorMain.mdb"

        Dim cnnPelvetorMain As New dbConnectionM
        cnnPelvetorMain.Connect(gDBM)
        If gCnnM.State <> ConnectionState.Open Then
            MsgBox("Datenbank »PelvetorMain.mdb« konnte nicht geöffnet werden" & vbCrLf & vbCrLf & "ConnectionString:" & gCnnM.ConnectionString, MsgBoxStyle.OkOnly, "Datenbankfehler")
            SwitchPelvetorDB = False
            Exit Function
        End If
        CreateDirectory(gUserApplPath)
        InitApp()
        ' gWinUser is filled only when empty, but a stored LastUser below still replaces it.
        If gWinUser = "" Then gWinUser = Environment.UserName
        RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
        If RegKey Is Nothing Then
            Registry.CurrentUser.CreateSubKey("Software\Pelvetor")
            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelvetor", True)
            RegKey.SetValue("LastUser", gWinUser)
        End If
        Try
            LastUser = RegKey.GetValue("LastUser").ToString
            gWinUser = LastUser
        Catch ex As Exception

        End Try

        ' The new number is stored before Read_FIRMA. If the company is unknown, gFirma keeps that
        ' number while gCnn stays closed.
        gFirma = nFirma
        Dim sFirma As New FIRMA
        sFirma = sFirma.Read_FIRMA(gFirma)
        If sFirma Is Nothing Then
            PrintLog("MailOut", "* Firma " & gFirma & " nicht gefunden.")

            Return False
        End If
        gDokPath = sFirma.FIRdir_dokvl
        gFilePath = sFirma.FIRdir_dokabl


        Dim cnnPelvetor As New dbConnection
        Try
            If sFirma.FIRsql = "A" Then
                gDB = sFirma.FIRdir_db & "\Pelvetor.mdb"
                cnnPelvetor.Connect(gDB, "A")
            Else
                gDB = sFirma.FIRdir_db
                gSQLserver = sFirma.FIRsqlsvr
                cnnPelvetor.Connect(gDB, "S")
            End If
        Catch x As Exception
            PrintLog("MailOut", "DB öffnen fehlgeschlagen: " & x.ToString)
        End Try

        If gCnn.State <> ConnectionState.Open Then
            MsgBox("Datenbank »Pelvetor.mdb« konnte nicht geöffnet werden" & vbCrLf & vbCrLf & "ConnectionString:" & gCnn.ConnectionString, MsgBoxStyle.OkOnly, "Datenbankfehler")
            SwitchPelvetorDB = False
        Else
            InitCodetabelle("OutlookAddIn")
            InitAppUser("")
            FirmaAktuell = gFirma

            Parameter.Standardwerte_initialisieren()
            MailSig = gUSR.USRmailsig

            SwitchPelvetorDB = True
        End If
    End Function

    ''' <summary>
    ''' Closes both connections and ignores any error while doing so.
    ''' </summary>
    Private Function ClosePelvetorDB(ByVal nFunction As String) As Boolean

        Try
            gCnn.Close()
            gCnnM.Close()
            gCnn.Dispose()
            gCnnM.Dispose()
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Returns True after a line is written. When ERRflag is True nothing is traced or written and
    ''' the result is False.
    ''' </summary>
    Private Function PrintLog(ByVal lMsgKey As String, ByVal lMsgText As String) As Boolean
        If ERRflag = True Then Exit Function
        Trace.WriteLine(lMsgKey & vbTab & lMsgText)
        Dim LogFile As String = gUserApplPath & "\Pelvetor OutlookAddIn.log"
        Dim nCount As Long
' Target of the retry jump in the catch block below.
Try1:
        Try
            If System.IO.File.Exists(LogFile) = False Then
                Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(LogFile)
                If lMsgKey <> "" Then
                    ' Line format is time:milliseconds|user padded to 34 characters, then tab,
                    ' key, tab, text, e.g. "09:05:03:007|user1" followed by spaces. The time
                    ' format follows the current culture.
                    sw.WriteLine((Now.ToLongTimeString & ":" & Format(Now.Millisecond, "000") & "|" & gWinUser).PadRight(34) + vbTab + lMsgKey + vbTab + lMsgText)
                Else
                    ' An empty key writes a line holding one space, which acts as a separator.
                    sw.WriteLine(" ")
                End If
                sw.Close()
            Else
                Dim sr As System.IO.StreamWriter = System.IO.File.AppendText(LogFile)
                If lMsgKey <> "" Then
                    sr.WriteLine((Now.ToLongTimeString & ":" & Format(Now.Millisecond, "000") & "|" & gWinUser).PadRight(34) + vbTab + lMsgKey + vbTab + lMsgText)
                Else
                    sr.WriteLine(" ")
                End If
                sr.Close()
            End If
            PrintLog = True
        Catch x As Exception
            ' A locked file is recognised by the German or English exception text. nCount runs
            ' from 0 to 9, so there are up to 10 retries of 200 ms each, about 2 seconds, before
            ' the dialog appears.
            If (x.ToString.StartsWith("System.IO.IOException: Der Prozess kann nicht auf die Datei") Or _
           x.ToString.StartsWith("System.IO.IOException: The process cannot access the file")) And nCount < 10 Then
                System.Threading.Thread.Sleep(200)
                nCount = nCount + 1
                GoTo Try1
            End If

            MsgBox(lMsgKey & vbTab & lMsgText & vbCrLf & x.ToString, MsgBoxStyle.Exclamation, "Error: write Logfile ...")
            Trace.WriteLine(x.ToString)
            PrintLog = False
        End Try

    End Function


    ''' <summary>
    ''' sMail is late-bound, so any object exposing these properties works. On an exception only a
    ''' trace is written and the result is Nothing, because the function value is never set.
    ''' </summary>
    Private Function Extract_Bodytext(ByVal sMail As Object) As String
        Dim nBody As String

        Try


            ' The prefix test also matches derived classes such as "IPM.Note.SMIME".
            If sMail.MessageClass.StartsWith("IPM.Note") Then

                ' Builds a German-labelled header (Von, Gesendet, An, optional Cc, Betreff), then
                ' a blank line, then the body. SentOn is formatted in the current culture.
                nBody = "Von: " & sMail.SenderName & " [" & sMail.SenderEmailAddress & "]" & vbCrLf _
                          & "Gesendet: " & sMail.SentOn.ToLongDateString & " | " & sMail.SentOn.ToLongTimeString & vbCrLf _
                          & "An: " & sMail.To & vbCrLf
                If sMail.CC <> "" Then nBody = nBody & "Cc: " & sMail.CC & vbCrLf
                nBody = nBody & "Betreff: " & sMail.Subject & vbCrLf _
                          & vbCrLf _
                        & sMail.Body

            Else
                ' Other item classes return only their Body, with no header.
                nBody = sMail.Body
            End If

            Return nBody

        Catch x As Exception
            Trace.WriteLine("MailIn" & vbTab & "-Error ... Fehler bei Extract Bodytext" & vbCrLf & x.ToString)
        End Try

    End Function

End Class
