Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32

''' <summary>
''' Example host of the Outlook add-in SyreRix. It does Outlook's part and no more: it sets up the
''' registry values the add-in reads, creates the Outlook stand-in with its folders
''' and a few items, loads Connect as Outlook loads an add-in (OnConnection, OnStartupComplete) and
''' shows an explorer window: pick a folder and items (the selection), edit an item's properties,
''' press the add-in's "Pelvetor" button, save, send or delete items; closing the window shuts the
''' add-in down (OnBeginShutdown, OnDisconnection).
''' Run: MONO_IOMAP=all LANG=de_AT.UTF-8 mono SyreRixBeispiel.exe (under xvfb-run -a without a display).
''' </summary>
Public Module Beispiel
    Private mApp As Outlook.Application
    Private mAddIn As Extensibility.IDTExtensibility2
    Private mCustom As Array = New Object() {}

    <STAThread>
    Public Sub Main()
        Einrichten()
        mApp = New Outlook.Application
        Beispielelemente()
        mAddIn = New SyreRix.Connect
        mAddIn.OnConnection(mApp, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, mCustom)
        mAddIn.OnStartupComplete(mCustom)
        Application.Run(New Explorerfenster)
        mAddIn.OnBeginShutdown(mCustom)
        mAddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, mCustom)
    End Sub

    ''' <summary>
    ''' The values the add-in's setup would write: the program folder (this folder, with the config
    ''' file and the button images), the folder of PelvetorMain.mdb, the company and user of
    ''' beispiel.sql; Active stays as it is ("0" switches the add-in off), "1" when missing.
    ''' </summary>
    Private Sub Einrichten()
        Dim lAddIn = Registry.CurrentUser.CreateSubKey("Software\Pelvetor\OutlookAddIn")
        lAddIn.SetValue("PathPGM", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "/")
        If lAddIn.GetValue("Active") Is Nothing Then lAddIn.SetValue("Active", "1")
        lAddIn.SetValue("PathDB", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
        Dim lPelvetor = Registry.CurrentUser.CreateSubKey("Software\Pelvetor")
        lPelvetor.SetValue("LastFirma", "1")
        lPelvetor.SetValue("LastUser", "admin")
    End Sub

    ''' <summary>Two mails (one received, one to send), an appointment, a contact and a task.</summary>
    Private Sub Beispielelemente()
        Dim lOrdner = mApp.Session
        Dim lMail As Outlook.MailItem = mApp.CreateItem(Outlook.OlItemType.olMailItem)
        lMail.Subject = "Anfrage Wartungsvertrag"
        lMail.Body = "Sehr geehrte Damen und Herren," & vbCrLf & "bitte um ein Angebot."
        lMail.SenderEmailAddress = "kunde@example.com"
        lMail.SenderName = "Kunde"
        lMail.ReceivedByName = Environment.UserName
        lMail.SentOn = Now.AddMinutes(-5)
        lMail.ReceivedTime = Now
        lMail.To = "office@example.com"
        lMail.Move(lOrdner.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox))
        lMail = mApp.CreateItem(Outlook.OlItemType.olMailItem)
        lMail.Subject = "Angebot Wartungsvertrag"
        lMail.Body = "Anbei unser Angebot."
        lMail.SenderEmailAddress = "office@example.com"
        lMail.To = "kunde@example.com"
        lMail.Save()
        Dim lTermin As Outlook.AppointmentItem = mApp.CreateItem(Outlook.OlItemType.olAppointmentItem)
        lTermin.Subject = "Besprechung Wartung"
        lTermin.Body = "Vor Ort beim Kunden"
        lTermin.Start = Today.AddDays(1).AddHours(10)
        lTermin.Save()
        Dim lKontakt As Outlook.ContactItem = mApp.CreateItem(Outlook.OlItemType.olContactItem)
        lKontakt.Title = "Herr Dr."
        lKontakt.FirstName = "Max"
        lKontakt.LastName = "Muster"
        lKontakt.FullName = "Max Muster"
        lKontakt.Email1Address = "max.muster@example.com"
        lKontakt.HomeAddressStreet = "Hauptstraße 1"
        lKontakt.HomeAddressPostalCode = "A-5020"
        lKontakt.HomeAddressCity = "Salzburg"
        lKontakt.HomeTelephoneNumber = "(0662) 12/34"
        lKontakt.Save()
        Dim lAufgabe As Outlook.TaskItem = mApp.CreateItem(Outlook.OlItemType.olTaskItem)
        lAufgabe.Subject = "Angebot nachfassen"
        lAufgabe.Save()
        ' Outlook raises no ItemAdd for what is already there when an add-in loads.
        mApp.Ereignisse_ausliefern()
    End Sub

    ''' <summary>The explorer: folders, items (selection), the item's properties and the commands.</summary>
    Private Class Explorerfenster
        Inherits Form
        Private WithEvents cboOrdner As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private WithEvents lstElemente As New ListBox With {.SelectionMode = SelectionMode.MultiExtended, .Dock = DockStyle.Left, .Width = 320}
        Private grdEigenschaften As New PropertyGrid With {.Dock = DockStyle.Fill}
        Private WithEvents tmrAnzeige As New Timer With {.Interval = 1000, .Enabled = True}
        Private mNeu As Outlook.Element

        Public Sub New()
            Text = mApp.ActiveExplorer.Caption
            Size = New Size(900, 560)
            Dim lLeiste As New ToolStrip
            ' The add-in's buttons on the "Standard" bar, then the host's own commands.
            For Each lKnopf As Microsoft.Office.Core.CommandBarButton In mApp.ActiveExplorer.CommandBars("Standard").Controls
                Dim k = lKnopf
                lLeiste.Items.Add(k.Caption, Nothing, Sub() k.Execute()).ToolTipText = k.TooltipText
            Next
            lLeiste.Items.Add(New ToolStripSeparator)
            lLeiste.Items.Add("Neu", Nothing, AddressOf Neu)
            lLeiste.Items.Add("Speichern", Nothing, AddressOf Speichern)
            lLeiste.Items.Add("Senden", Nothing, Sub() Für_Auswahl(Sub(e) If TypeOf e Is Outlook.MailItem Then DirectCast(e, Outlook.MailItem).Send()))
            lLeiste.Items.Add("Löschen", Nothing, Sub() Für_Auswahl(Sub(e) e.Delete()))
            Controls.AddRange(New Control() {grdEigenschaften, lstElemente, cboOrdner, lLeiste})
            For Each lArt In {Outlook.OlDefaultFolders.olFolderInbox, Outlook.OlDefaultFolders.olFolderDrafts, Outlook.OlDefaultFolders.olFolderSentMail,
                              Outlook.OlDefaultFolders.olFolderCalendar, Outlook.OlDefaultFolders.olFolderContacts, Outlook.OlDefaultFolders.olFolderTasks,
                              Outlook.OlDefaultFolders.olFolderDeletedItems}
                cboOrdner.Items.Add(mApp.Session.GetDefaultFolder(lArt))
            Next
            cboOrdner.SelectedIndex = 0
        End Sub

        Private ReadOnly Property Ordner As Outlook.MAPIFolder
            Get
                Return cboOrdner.SelectedItem
            End Get
        End Property

        ''' <summary>Shows the folder's items again when they changed (the add-in adds and deletes items too).</summary>
        Private Sub Anzeigen() Handles cboOrdner.SelectedIndexChanged, tmrAnzeige.Tick
            Dim lElemente = Ordner.Items.Cast(Of Object).ToList
            If mNeu IsNot Nothing Then lElemente.Add(mNeu)
            If lElemente.SequenceEqual(lstElemente.Items.Cast(Of Object)) Then lstElemente.Refresh() : Exit Sub
            lstElemente.Items.Clear()
            lstElemente.Items.AddRange(lElemente.ToArray)
        End Sub

        Private Sub lstElemente_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstElemente.SelectedIndexChanged
            mApp.ActiveExplorer.ClearSelection()
            For Each lElement In lstElemente.SelectedItems
                If lElement IsNot mNeu Then mApp.ActiveExplorer.AddToSelection(lElement)
            Next
            grdEigenschaften.SelectedObjects = lstElemente.SelectedItems.Cast(Of Object).ToArray
        End Sub

        ''' <summary>A new, unsaved item of the folder's kind; it is filed by "Speichern".</summary>
        Private Sub Neu()
            Dim lArt As Outlook.OlItemType
            Select Case Ordner.Name
                Case "Kalender" : lArt = Outlook.OlItemType.olAppointmentItem
                Case "Kontakte" : lArt = Outlook.OlItemType.olContactItem
                Case "Aufgaben" : lArt = Outlook.OlItemType.olTaskItem
                Case Else : lArt = Outlook.OlItemType.olMailItem
            End Select
            mNeu = mApp.CreateItem(lArt)
            mNeu.Subject = "(neu)"
            Anzeigen()
            lstElemente.ClearSelected()
            lstElemente.SelectedItem = mNeu
        End Sub

        ''' <summary>Saves the selected items: a new one lands in its folder (ItemAdd), a filed one raises ItemChange.</summary>
        Private Sub Speichern()
            Für_Auswahl(Sub(e)
                            If e Is mNeu AndAlso Ordner.Name = "Posteingang" Then
                                DirectCast(e, Outlook.MailItem).ReceivedByName = Environment.UserName
                                DirectCast(e, Outlook.MailItem).ReceivedTime = Now
                                e.Move(Ordner)
                            Else
                                e.Save()
                            End If
                        End Sub)
        End Sub

        Private Sub Für_Auswahl(ByVal nAktion As Action(Of Outlook.Element))
            For Each lElement As Outlook.Element In lstElemente.SelectedItems.Cast(Of Object).ToList
                nAktion(lElement)
                If lElement Is mNeu Then mNeu = Nothing
            Next
            Anzeigen()
        End Sub
    End Class

End Module
