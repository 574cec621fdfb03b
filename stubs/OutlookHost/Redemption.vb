' Stand-in for Redemption (the MAPI library the add-in 001_SyreRix uses to read SMTP addresses and
' .msg files). Without Exchange every address here is an SMTP address: PR_SMTP_ADDRESS is the
' recipient's address. RDOSession is made by CreateObject("Redemption.RDOSession") through its ProgId.
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace Redemption

    Public Class SafeMailItem
        Public Property Item As Object

        Public ReadOnly Property Sender As AddressEntry
            Get
                Return New AddressEntry With {.SMTPAddress = DirectCast(Item, Outlook.MailItem).SenderEmailAddress}
            End Get
        End Property

        Public ReadOnly Property Recipients As SafeRecipients
            Get
                Return New SafeRecipients With {.mEmpfänger = DirectCast(Item, Outlook.MailItem).Recipients}
            End Get
        End Property
    End Class

    Public Class AddressEntry
        Public Property SMTPAddress As String = ""
    End Class

    Public Class SafeRecipients
        Friend mEmpfänger As Outlook.Recipients

        Public Function Item(ByVal Index As Integer) As SafeRecipient
            Return New SafeRecipient With {.mEmpfänger = mEmpfänger(Index)}
        End Function
    End Class

    Public Class SafeRecipient
        Friend mEmpfänger As Outlook.Recipient
        Private Const PR_SMTP_ADDRESS As Integer = &H39FE001E

        Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
            Get
                If PropTag = PR_SMTP_ADDRESS Then Return mEmpfänger.Address
                Return Nothing
            End Get
        End Property
    End Class

    <System.Runtime.InteropServices.ProgId("Redemption.RDOSession")>
    Public Class RDOSession
        ''' <summary>Outlook's session (Namespace.MAPIOBJECT) that this session shares.</summary>
        Public Property MAPIOBJECT As Object

        Public Function GetMessageFromMsgFile(ByVal FileName As String, Optional ByVal CreateNew As Boolean = False) As Object
            Return DirectCast(MAPIOBJECT, Outlook.NameSpace).Application.CreateItemFromTemplate(FileName)
        End Function
    End Class

End Namespace
