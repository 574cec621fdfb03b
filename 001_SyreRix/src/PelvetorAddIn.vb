' Defers handling of items added to the watched project folder: the ItemAdd handler queues mail
' items, and a one-second timer later drains the queue through Projektfolder_Add. Items added
' while a drain is underway wait for the next tick.
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public NotInheritable Class PelvetorAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Private Sub ProjektFolder_ItemAdd(ByVal Item As Object)
        Trace.WriteLine("Ordner-ItemAdd fired: " & Item.subject)
        If ERRflag Then Exit Sub
        ' Only mail items are queued, so the MailItem cast in the tick handler holds.
        If Item.class <> Outlook.OlObjectClass.olMail Then Exit Sub
        USFqueue.Enqueue(Item)
        ' The flag starts the timer once; it then keeps ticking.
        If USFtimerStarted = False Then
            USFtimer.Interval = 1000
            USFtimer.Start()
            USFtimerStarted = True
        End If
    End Sub
    ''' <summary>
    ''' handling of Outlook.Elements.Add() in conjunction with USFtimer
    ''' see https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-use-a-queue
    ''' </summary>
    Private Sub USFtimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ua As Long
        If USFqueue.Count > 0 Then
            ' Stopping the timer keeps further ticks from firing until the queue is empty.
            USFtimer.Stop()
            While USFqueue.Count > 0
                ' A failing item is traced, and draining continues with the next one.
                Try
                    Projektfolder_Add(CType(USFqueue.Dequeue(), Microsoft.Office.Interop.Outlook.MailItem))
                Catch ex As Exception
                    Trace.WriteLine("Error in Projektfolder_Add: " & ex.ToString())
                End Try
            End While
            USFtimer.Start()
        End If
    End Sub
End Class
