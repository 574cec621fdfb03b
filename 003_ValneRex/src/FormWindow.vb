''' <summary>
''' Host form of the dialogs: the caller adds one user control, sends cmdExit behind it and
''' calls ShowDialog. cmdExit is the form's cancel button, so Escape closes the window.
''' </summary>
Public Class FormWindow
    Inherits Form

    Public cmdExit As Button

    Public Sub New()
        cmdExit = New Button
        cmdExit.Text = "X"
        cmdExit.Size = New Size(1, 1)
        cmdExit.DialogResult = DialogResult.Cancel
        Controls.Add(cmdExit)
        CancelButton = cmdExit
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Size = New Size(640, 440)
    End Sub

    ''' <summary>
    ''' Callers set Height and Width to the control's size, which leaves no room for the title
    ''' bar and border: the client area is widened here so the whole control shows.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        Dim lBreite As Integer = ClientSize.Width
        Dim lHoehe As Integer = ClientSize.Height
        For Each c As Control In Controls
            If c IsNot cmdExit Then
                lBreite = Math.Max(lBreite, c.Right)
                lHoehe = Math.Max(lHoehe, c.Bottom)
            End If
        Next
        ClientSize = New Size(lBreite, lHoehe)
        MyBase.OnLoad(e)
    End Sub
End Class
