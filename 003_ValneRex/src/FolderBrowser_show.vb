''' <summary>
''' Lets the user pick a folder: New shows the dialog modally, ErgPath is "" on cancel.
''' </summary>
Public Class FolderBrowser_show
    Public ErgPath As String = ""

    Public Sub New()
        Dim xDialog As New FolderBrowserDialog
        xDialog.Description = "Verzeichnis der Datenbank auswählen"
        xDialog.ShowNewFolderButton = False
        If xDialog.ShowDialog() = DialogResult.OK Then ErgPath = xDialog.SelectedPath
        xDialog.Dispose()
    End Sub
End Class
