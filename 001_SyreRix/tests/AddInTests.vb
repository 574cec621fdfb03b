Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' One test per job of the add-in (shared/gaps/syrerix.md J1-J13), each through Connect as
''' Outlook calls it: start, user actions on the Outlook stand-in, folder events, shutdown.
''' </summary>
Public Class AddInTests
    Implements IDisposable

    Public Sub New()
        Einrichten()
        Starten()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Beenden()
    End Sub

    <Fact>
    Public Sub J13_Start_und_Ende_verbinden_und_trennen()
        Assert.Equal("Pelvetor", Knopf.Caption)
        Assert.True(Knopf.Visible)
        Dim lSperre = AppDomain.CurrentDomain.BaseDirectory & "OutlookAddIn_" & Environment.MachineName & ".MailIn"
        IO.File.WriteAllText(lSperre, "")
        Beenden()
        Assert.Null(App.ActiveExplorer.CommandBars("Standard").FindControl(Tag:="891"))
        Assert.False(IO.File.Exists(lSperre))
        Assert.Null(GCON.syKonstanten.gCnn)
    End Sub
End Class
