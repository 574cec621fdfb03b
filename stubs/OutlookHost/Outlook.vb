' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): Outlook itself is not rebuilt.
' It holds the members the add-in 001_SyreRix calls, and the few Outlook members a host uses to fill
' folders (New Application, CreateItem, Save, Move, Send, Delete, Explorer.AddToSelection). Like Outlook,
' a folder raises ItemAdd and ItemChange later, from the message loop, once the handler that caused them
' has returned; a handler's exception goes no further than the trace. SaveAs writes real .msg files
' (MsgKit), CreateItemFromTemplate reads them (MsgReader).
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderCalendar = 9
        olFolderContacts = 10
        olFolderTasks = 13
        olFolderDrafts = 16
    End Enum

    Public Enum OlObjectClass
        olAppointment = 26
        olContact = 40
        olMail = 43
        olTask = 48
    End Enum

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
    End Enum

    Public Enum OlBodyFormat
        olFormatPlain = 1
        olFormatHTML = 2
    End Enum

    Public Class Application
        ' Set while an event or a button click runs: queued events wait until it has returned.
        Friend Shared Beschäftigt As Integer
        Private mEreignisse As New Queue(Of System.Action)
        Private WithEvents mTakt As New Timer With {.Interval = 100, .Enabled = True}
        Public ReadOnly Property Session As [NameSpace]
        Public ReadOnly Property Explorers As New Explorers
        Public Property ActiveExplorer As Explorer

        Public Sub New()
            Session = New [NameSpace](Me)
            ActiveExplorer = New Explorer With {.Caption = "Posteingang - Outlook"}
            Explorers.mListe.Add(ActiveExplorer)
        End Sub

        ''' <summary>
        ''' The namespace type is ignored and the one session is always returned, whereas Outlook
        ''' accepts only "MAPI" here.
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return Session
        End Function

        ''' <summary>
        ''' Any type other than appointment, contact or task gives a MailItem in this stub, whereas
        ''' Outlook creates the kind asked for, such as a note or a distribution list.
        ''' </summary>
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Select Case ItemType
                Case OlItemType.olAppointmentItem : Return New AppointmentItem(Me)
                Case OlItemType.olContactItem : Return New ContactItem(Me)
                Case OlItemType.olTaskItem : Return New TaskItem(Me)
                Case Else : Return New MailItem(Me)
            End Select
        End Function

        Public Function CreateItemFromTemplate(ByVal TemplatePath As String) As Object
            Return MailItem.Laden(Me, TemplatePath)
        End Function

        Friend Sub Einreihen(ByVal nEreignis As System.Action)
            mEreignisse.Enqueue(nEreignis)
        End Sub

        ''' <summary>Raises the queued folder events, unless an event or a click is still running.</summary>
        Public Sub Ereignisse_ausliefern()
            If Beschäftigt > 0 Then Exit Sub
            Beschäftigt += 1
            Try
                While mEreignisse.Count > 0
                    Try
                        mEreignisse.Dequeue()()
                    Catch ex As Exception
                        Trace.WriteLine("Outlook: Fehler im Ereignis-Handler - " & ex.ToString)
                    End Try
                End While
            Finally
                Beschäftigt -= 1
            End Try
        End Sub

        Private Sub mTakt_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTakt.Tick
            Ereignisse_ausliefern()
        End Sub
    End Class

    Public Class [NameSpace]
        Private mOrdner As New Dictionary(Of OlDefaultFolders, MAPIFolder)
        Public ReadOnly Property Application As Application

        Friend Sub New(ByVal nApp As Application)
            Application = nApp
            For Each lOrdner In New Object()() {
                    New Object() {OlDefaultFolders.olFolderInbox, "Posteingang"}, New Object() {OlDefaultFolders.olFolderSentMail, "Gesendete Elemente"},
                    New Object() {OlDefaultFolders.olFolderCalendar, "Kalender"}, New Object() {OlDefaultFolders.olFolderTasks, "Aufgaben"},
                    New Object() {OlDefaultFolders.olFolderDeletedItems, "Gelöschte Elemente"}, New Object() {OlDefaultFolders.olFolderContacts, "Kontakte"},
                    New Object() {OlDefaultFolders.olFolderDrafts, "Entwürfe"}}
                mOrdner(lOrdner(0)) = New MAPIFolder(nApp, lOrdner(1))
            Next
        End Sub

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return mOrdner(FolderType)
        End Function

        ''' <summary>The MAPI session handed to Redemption: here the namespace itself.</summary>
        Public ReadOnly Property MAPIOBJECT As Object
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Name As String
        Public ReadOnly Property Items As Items

        Friend Sub New(ByVal nApp As Application, ByVal nName As String)
            Name = nName
            Items = New Items(nApp, Me)
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class Items
        Implements IEnumerable
        Private mApp As Application
        Private mOrdner As MAPIFolder
        Private mListe As New List(Of Element)
        Public Event ItemAdd(ByVal Item As Object)
        Public Event ItemChange(ByVal Item As Object)

        Friend Sub New(ByVal nApp As Application, ByVal nOrdner As MAPIFolder)
            mApp = nApp
            mOrdner = nOrdner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mListe.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                ' Only a 1-based number works here, whereas Outlook's Items also accepts a string,
                ' matched against the default property such as Subject.
                Return mListe(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mListe.ToList.GetEnumerator
        End Function

        Friend Sub Aufnehmen(ByVal nElement As Element)
            mListe.Add(nElement)
            nElement.mOrdner = mOrdner
            If nElement.EntryID = "" Then nElement.EntryID = "00000000" & Guid.NewGuid.ToString("N").ToUpper & Guid.NewGuid.ToString("N").ToUpper
            mApp.Einreihen(Sub() RaiseEvent ItemAdd(nElement))
        End Sub

        Friend Sub Geändert(ByVal nElement As Element)
            mApp.Einreihen(Sub() RaiseEvent ItemChange(nElement))
        End Sub

        Friend Sub Entfernen(ByVal nElement As Element)
            mListe.Remove(nElement)
            nElement.mOrdner = Nothing
        End Sub
    End Class

    ''' <summary>What every Outlook item here has in common.</summary>
    Public MustInherit Class Element
        Protected mApp As Application
        Friend mOrdner As MAPIFolder
        Private mKlasse As OlObjectClass
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property BillingInformation As String = ""
        Public Property Mileage As String = ""
        Public Property EntryID As String = ""
        Public Property MessageClass As String

        Protected Sub New(ByVal nApp As Application, ByVal nKlasse As OlObjectClass, ByVal nMessageClass As String)
            mApp = nApp
            mKlasse = nKlasse
            MessageClass = nMessageClass
        End Sub

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return mKlasse
            End Get
        End Property

        Public ReadOnly Property Parent As MAPIFolder
            Get
                Return mOrdner
            End Get
        End Property

        ''' <summary>A new item goes into the default folder of its kind (ItemAdd), a filed one raises ItemChange.</summary>
        Public Sub Save()
            If mOrdner IsNot Nothing Then
                mOrdner.Items.Geändert(Me)
            Else
                Dim lOrdner As OlDefaultFolders
                Select Case mKlasse
                    Case OlObjectClass.olAppointment : lOrdner = OlDefaultFolders.olFolderCalendar
                    Case OlObjectClass.olContact : lOrdner = OlDefaultFolders.olFolderContacts
                    Case OlObjectClass.olTask : lOrdner = OlDefaultFolders.olFolderTasks
                    Case Else : lOrdner = OlDefaultFolders.olFolderDrafts
                End Select
                mApp.Session.GetDefaultFolder(lOrdner).Items.Aufnehmen(Me)
            End If
        End Sub

        Public Function Move(ByVal DestFldr As MAPIFolder) As Object
            If mOrdner IsNot Nothing Then mOrdner.Items.Entfernen(Me)
            DestFldr.Items.Aufnehmen(Me)
            Return Me
        End Function

        ''' <summary>Moves the item to Deleted Items; there it is removed for good.</summary>
        Public Sub Delete()
            Dim lGelöscht = mApp.Session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems)
            If mOrdner Is lGelöscht Then
                mOrdner.Items.Entfernen(Me)
            Else
                Move(lGelöscht)
            End If
        End Sub

        ''' <summary>
        ''' Type is ignored and every item kind is written as a .msg message, whereas Outlook
        ''' honours the save-as type, such as text or HTML.
        ''' </summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            Using lMsg = AlsMsg()
                lMsg.AddProperty(MsgKit.NamedPropertyTags.PidLidBilling, BillingInformation)
                lMsg.AddProperty(MsgKit.NamedPropertyTags.PidLidMileage, Mileage)
                lMsg.Save(Path)
            End Using
        End Sub

        Protected Overridable Function AlsMsg() As MsgKit.Email
            Return New MsgKit.Email(New MsgKit.Sender("", ""), Subject) With {.BodyText = Body}
        End Function

        Public Overrides Function ToString() As String
            Return Subject
        End Function
    End Class

    Public Class MailItem
        Inherits Element
        Private mHTMLBody As String = ""
        Public Property SenderEmailAddress As String = ""
        Public Property SenderName As String = ""
        Public Property SenderEmailType As String = "SMTP"
        Public Property ReceivedByName As String = ""
        Public Property ReceivedTime As Date
        Public Property SentOn As Date
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatPlain
        Public ReadOnly Property Recipients As New Recipients
        Public ReadOnly Property Attachments As New Attachments

        Public Sub New(ByVal nApp As Application)
            MyBase.New(nApp, OlObjectClass.olMail, "IPM.Note")
        End Sub

        ''' <summary>Setting an HTML body switches the mail to HTML, as in Outlook.</summary>
        Public Property HTMLBody As String
            Get
                Return mHTMLBody
            End Get
            Set(ByVal value As String)
                ' Body is left as it was, whereas Outlook derives a new plain-text Body from the
                ' HTMLBody it is given.
                mHTMLBody = If(value, "")
                If mHTMLBody <> "" Then BodyFormat = OlBodyFormat.olFormatHTML
            End Set
        End Property

        Public Property [To] As String
            Get
                Return Recipients.Namen(1)
            End Get
            Set(ByVal value As String)
                Recipients.Setzen(1, value)
            End Set
        End Property

        Public Property CC As String
            Get
                Return Recipients.Namen(2)
            End Get
            Set(ByVal value As String)
                Recipients.Setzen(2, value)
            End Set
        End Property

        Public Property BCC As String
            Get
                Return Recipients.Namen(3)
            End Get
            Set(ByVal value As String)
                Recipients.Setzen(3, value)
            End Set
        End Property

        ''' <summary>Sending files the mail in Sent Items (ItemAdd there).</summary>
        Public Sub Send()
            ' Nothing is transmitted: the mail is moved straight into Sent Items with SentOn set
            ' to now, whereas Outlook first hands it to the transport.
            SentOn = Now
            Move(mApp.Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail))
        End Sub

        ''' <summary>Outlook opens the mail in a window; here an unfiled mail shows up in Drafts.</summary>
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            If mOrdner Is Nothing Then Save()
        End Sub

        Public Function Forward() As MailItem
            ' The prefix is always "WG:", attachments are not copied and the copy always gets an
            ' HTML body, whereas Outlook copies attachments and keeps the original body format.
            Dim lMail As New MailItem(mApp) With {.Subject = "WG: " & Subject, .Body = Body}
            lMail.HTMLBody = If(HTMLBody <> "", HTMLBody, "<html><body><pre>" & Net.WebUtility.HtmlEncode(Body) & "</pre></body></html>")
            Return lMail
        End Function

        Protected Overrides Function AlsMsg() As MsgKit.Email
            Dim lMsg As New MsgKit.Email(New MsgKit.Sender(SenderEmailAddress, SenderName), Subject)
            For Each r As Recipient In Recipients
                Select Case r.Type
                    Case 2 : lMsg.Recipients.AddCc(r.Address, r.Name)
                    Case 3 : lMsg.Recipients.AddBcc(r.Address, r.Name)
                    Case Else : lMsg.Recipients.AddTo(r.Address, r.Name)
                End Select
            Next
            lMsg.BodyText = Body
            If HTMLBody <> "" Then lMsg.BodyHtml = HTMLBody
            If SentOn <> Nothing Then lMsg.SentOn = SentOn
            If ReceivedTime <> Nothing Then lMsg.ReceivedOn = ReceivedTime
            For Each lDatei As String In Attachments
                lMsg.Attachments.Add(lDatei)
            Next
            Return lMsg
        End Function

        ''' <summary>Reads a .msg file into a new, unfiled mail item.</summary>
        Friend Shared Function Laden(ByVal nApp As Application, ByVal nPfad As String) As MailItem
            Using lMsg As New MsgReader.Outlook.Storage.Message(nPfad)
                Dim lMail As New MailItem(nApp) With {.Subject = If(lMsg.Subject, ""), .Body = If(lMsg.BodyText, "")}
                lMail.HTMLBody = lMsg.BodyHtml
                lMail.MessageClass = If(lMsg.Type.ToString.StartsWith("Email"), "IPM.Note", "IPM." & lMsg.Type.ToString)
                If lMsg.Sender IsNot Nothing Then
                    lMail.SenderEmailAddress = If(lMsg.Sender.Email, "")
                    lMail.SenderName = If(lMsg.Sender.DisplayName, "")
                End If
                If lMsg.SentOn.HasValue Then lMail.SentOn = lMsg.SentOn.Value.LocalDateTime
                ' Attachments and the received time in the file are not taken over, whereas
                ' Outlook's CreateItemFromTemplate keeps the template's attachments.
                For Each r In lMsg.Recipients
                    Dim lEmpfänger = lMail.Recipients.Add(If(r.Email, r.DisplayName))
                    lEmpfänger.Name = If(r.DisplayName, lEmpfänger.Address)
                    lEmpfänger.Type = If(r.Type.HasValue, CInt(r.Type.Value), 1)
                Next
                Return lMail
            End Using
        End Function
    End Class

    Public Class AppointmentItem
        Inherits Element
        Public Property Start As Date = Now

        Public Sub New(ByVal nApp As Application)
            MyBase.New(nApp, OlObjectClass.olAppointment, "IPM.Appointment")
        End Sub

        Protected Overrides Function AlsMsg() As MsgKit.Email
            ' Outlook appointments carry their own End and Duration, but this stub has neither, so
            ' the .msg is written ending at its start.
            Return New MsgKit.Appointment(New MsgKit.Sender("", ""), Nothing, Subject) With {.BodyText = Body, .MeetingStart = Start, .MeetingEnd = Start}
        End Function
    End Class

    Public Class TaskItem
        Inherits Element
        Public Property StartDate As Date = Today
        Public Property Complete As Boolean

        Public Sub New(ByVal nApp As Application)
            MyBase.New(nApp, OlObjectClass.olTask, "IPM.Task")
        End Sub
    End Class

    Public Class ContactItem
        Inherits Element
        Public Property FullName As String = ""
        Public Property LastName As String = ""
        Public Property FirstName As String = ""
        Public Property MiddleName As String = ""
        Public Property Title As String = ""
        Public Property Suffix As String = ""
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""
        Public Property Email3Address As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property OtherTelephoneNumber As String = ""
        Public Property HomeAddressStreet As String = ""
        Public Property HomeAddressCountry As String = ""
        Public Property HomeAddressPostalCode As String = ""
        Public Property HomeAddressCity As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property CompanyName As String = ""
        Public Property WebPage As String = ""

        Public Sub New(ByVal nApp As Application)
            MyBase.New(nApp, OlObjectClass.olContact, "IPM.Contact")
        End Sub
    End Class

    Public Class Recipients
        Implements IEnumerable
        Private mListe As New List(Of Recipient)

        Public ReadOnly Property Count As Integer
            Get
                Return mListe.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Recipient
            Get
                Return mListe(Index - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String) As Recipient
            ' Address is set to the given text at once, whereas a recipient Outlook adds stays
            ' unresolved until it is resolved.
            Dim r As New Recipient With {.Name = Name, .Address = Name}
            mListe.Add(r)
            Return r
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mListe.GetEnumerator
        End Function

        ''' <summary>To, CC and BCC: type 1, 2 and 3, names joined by "; " as Outlook shows them.</summary>
        Friend Function Namen(ByVal nTyp As Integer) As String
            Return String.Join("; ", From r In mListe Where r.Type = nTyp Select r.Name)
        End Function

        Friend Sub Setzen(ByVal nTyp As Integer, ByVal nText As String)
            mListe.RemoveAll(Function(r) r.Type = nTyp)
            For Each lTeil In If(nText, "").Split(";"c, ","c)
                If lTeil.Trim <> "" Then Add(lTeil.Trim).Type = nTyp
            Next
        End Sub
    End Class

    Public Class Recipient
        Public Property Name As String = ""
        Public Property Address As String = ""
        Public Property Type As Integer = 1
        Public ReadOnly Property AddressEntry As New AddressEntry
    End Class

    Public Class AddressEntry
        ''' <summary>"SMTP", or "EX" for an Exchange address.</summary>
        Public Property Type As String = "SMTP"
    End Class

    ''' <summary>The attached files, by path.</summary>
    Public Class Attachments
        Inherits List(Of String)

        ''' <summary>
        ''' Nothing is returned and only the path is stored, whereas Outlook returns an Attachment
        ''' and takes in the file at once; here the file is first read when SaveAs builds the
        ''' message.
        ''' </summary>
        Public Overloads Sub Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing)
            MyBase.Add(CStr(Source))
        End Sub
    End Class

    Public Class Explorers
        Friend mListe As New List(Of Explorer)

        Public ReadOnly Property Count As Integer
            Get
                Return mListe.Count
            End Get
        End Property

        ''' <summary>1-based, as in Outlook: index 0 fails.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Explorer
            Get
                Return mListe(Index - 1)
            End Get
        End Property
    End Class

    Public Class Explorer
        Private mAuswahl As New List(Of Object)
        Public Property Caption As String = ""
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars

        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(mAuswahl)
            End Get
        End Property

        Public Sub AddToSelection(ByVal Item As Object)
            mAuswahl.Add(Item)
        End Sub

        Public Sub ClearSelection()
            mAuswahl.Clear()
        End Sub
    End Class

    Public Class Selection
        Private mListe As List(Of Object)

        Friend Sub New(ByVal nListe As List(Of Object))
            mListe = nListe.ToList
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mListe.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return mListe(CInt(Index) - 1)
            End Get
        End Property
    End Class

End Namespace
