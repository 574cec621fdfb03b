''' <summary>
''' A fresh test database made by the setup script, connected in this process the way the program
''' connects (to make the input rows and read the results), and the program run as users run it:
''' mono on a copy of the exe with its own ini, in a folder of its own.
''' </summary>
Public Class Programmlauf
    Implements IDisposable

    Public Shared ReadOnly Datenbank As String = "brasara_test"
    Public Shared ReadOnly Repo As String = RepoSuchen()

    Public Sub New()
        ' A message box of CALTEZO fails at once instead of waiting for a click.
        Environment.SetEnvironmentVariable("DISPLAY", Nothing)
        Dim xSetup = Process.Start(New ProcessStartInfo("bash", Path.Combine(Repo, "005_CALTEZO", "db", "setup.sh") & " " & Datenbank & " projektcontrolling") With {.UseShellExecute = False})
        xSetup.WaitForExit()
        If xSetup.ExitCode <> 0 Then Throw New InvalidOperationException("setup.sh endete mit " & xSetup.ExitCode)
        gSQLserver = "localhost"
        Call New dbConnection().Connect(Datenbank, "S")
        If gCnn.State <> ConnectionState.Open Then Throw New InvalidOperationException("Datenbank " & Datenbank & " ist nicht offen")
        gWinUser = "*TEST"
        A_BO.InitCodetabelle("")
        Parameter.Standardwerte_initialisieren()
    End Sub

    ''' <summary>The repository root, two folders above this source file.</summary>
    Private Shared Function RepoSuchen(<Runtime.CompilerServices.CallerFilePath> Optional ByVal nQuelle As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(nQuelle), "..", ".."))
    End Function

    ''' <summary>A new folder holding the program and its libraries.</summary>
    Public Shared Function Ordner() As String
        Dim xZiel = Path.Combine(Path.GetTempPath(), "brasara-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(xZiel)
        For Each xDatei In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If {".exe", ".dll", ".config"}.Contains(Path.GetExtension(xDatei).ToLower) Then File.Copy(xDatei, Path.Combine(xZiel, Path.GetFileName(xDatei)))
        Next
        Return xZiel
    End Function

    ''' <summary>Runs "mono nExe args" in nOrdner as the README says; the event log goes to nOrdner/eventlog.</summary>
    Public Shared Sub Starten(ByVal nOrdner As String, ByVal nExe As String, ParamArray nArgs() As String)
        Dim xStart As New ProcessStartInfo("mono", nExe & " " & String.Join(" ", nArgs.Select(Function(a) """" & a & """"))) With {
            .WorkingDirectory = nOrdner, .UseShellExecute = False}
        xStart.EnvironmentVariables("MONO_IOMAP") = "all"
        xStart.EnvironmentVariables("LANG") = "de_AT.UTF-8"
        xStart.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(nOrdner, "eventlog")
        Using xLauf = Process.Start(xStart)
            If Not xLauf.WaitForExit(180000) Then
                xLauf.Kill()
                Throw New TimeoutException(nExe & " endet nicht")
            End If
        End Using
    End Sub

    Public Shared Sub Ausfuehren(ByVal nSql As String, ByVal nCnn As OleDbConnection, ParamArray nWerte() As Object)
        Using xCmd As New OleDbCommand(nSql, nCnn)
            For Each xWert In nWerte
                xCmd.Parameters.AddWithValue("@p", xWert)
            Next
            xCmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Wert(ByVal nSql As String, ByVal nCnn As OleDbConnection, ParamArray nWerte() As Object) As Object
        Using xCmd As New OleDbCommand(nSql, nCnn)
            For Each xWert In nWerte
                xCmd.Parameters.AddWithValue("@p", xWert)
            Next
            Return xCmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New dbConnection().DisConnect()
    End Sub
End Class
