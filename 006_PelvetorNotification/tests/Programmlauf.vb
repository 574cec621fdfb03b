Imports MsgReader.Mime

''' <summary>
''' A fresh test database made by the setup script, connected in this process the way the program
''' connects, with the mail parameters pointing at the SMTP sink and the rows every mode starts
''' from: three users and two projects. The program runs as users run it: mono in a folder that
''' holds its ini and the templates.
''' </summary>
Public Class Programmlauf
    Implements IDisposable

    ''' <summary>
    ''' Name of the database that the setup script creates, Connect opens and the ini hands to the
    ''' program.
    ''' </summary>
    Public Shared ReadOnly Datenbank As String = "pelvetor_test"
    ''' <summary>
    ''' The sink's maildir folder for new mails, whose root SMTP_SINK_DIR can override.
    ''' </summary>
    Public Shared ReadOnly Postfach As String = Path.Combine(If(Environment.GetEnvironmentVariable("SMTP_SINK_DIR"), "/tmp/smtp-sink"), "maildir", "new")
    ''' <summary>
    ''' Rows made once in the constructor and read by the tests: the supplier, the two projects, the
    ''' trade and the Vorarlberg contract.
    ''' </summary>
    Public ReadOnly Lieferant As ADRESSE
    Public ReadOnly Vorarlberg As PROJEKT
    Public ReadOnly Tirol As PROJEKT
    Public ReadOnly Gewerk As GEWERKE
    Public ReadOnly Werkvertrag As WVERTRAG

    Public Sub New()
        ' A message box of CALTEZO fails at once instead of waiting for a click.
        Environment.SetEnvironmentVariable("DISPLAY", Nothing)
        ' Each script gets its argument on the bash command line. A non-zero exit stops the
        ' fixture before any connection is tried.
        Dim xRepo = Repo()
        For Each xSkript In {Path.Combine(xRepo, "005_CALTEZO", "db", "setup.sh") & " " & Datenbank, Path.Combine(xRepo, "stubs", "smtp", "sink.sh") & " start"}
            Using xLauf = Process.Start(New ProcessStartInfo("bash", xSkript) With {.UseShellExecute = False})
                xLauf.WaitForExit()
                If xLauf.ExitCode <> 0 Then Throw New InvalidOperationException(xSkript & " endete mit " & xLauf.ExitCode)
            End Using
        Next
        ' Connect builds its connection string from gSQLserver, so that value must be set first.
        ' Mode "S" selects SQL Server.
        gSQLserver = "localhost"
        Call New dbConnection().Connect(Datenbank, "S")
        ' Connect catches open errors and only traces them, so the state is checked here.
        If gCnn.State <> ConnectionState.Open Then Throw New InvalidOperationException("Datenbank " & Datenbank & " ist nicht offen")
        gWinUser = "*TEST"
        A_BO.InitCodetabelle("")
        Parameter.Standardwerte_initialisieren()

        Ausfuehren("UPDATE CODE_POS SET CTPtxt1 = ?, CTPtxt3 = ?, CTPtxt4 = ?, CTPtxt5 = ? WHERE CTPcodename = '*PAR' AND CTPindex IN ('PC4', 'PC5')",
                   "127.0.0.1|" & If(Environment.GetEnvironmentVariable("SMTP_SINK_PORT"), "2525") & "|N", "pelvetor@localhost|pelvetor|geheim", "Benachrichtigung.html", "")
        ' Area 001 with memo "bereich001@localhost|Vorarlberg"; the BG test expects that address
        ' in Cc.
        Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPmemo1, CTPloek) VALUES ('BEREICH', '001', 'A', 1, 'Vorarlberg', ?, '')", "bereich001@localhost|Vorarlberg")
        Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPloek) VALUES ('LAND', 'A', 'A', 1, 'Österreich', '')")
        ' Three users with mail user@localhost and USRname in proper case ("huber" becomes
        ' "Huber"). They differ in USOcrm6 and USRberar.
        For Each xUser In {New With {.Name = "huber", .Crm6 = "3", .Berar = "2"}, New With {.Name = "gruber", .Crm6 = "1", .Berar = "0"}, New With {.Name = "leitner", .Crm6 = "2", .Berar = "0"}}
            Dim xUSR As New BENUTZER With {.USRbenutzer = xUser.Name, .USRname = StrConv(xUser.Name, VbStrConv.ProperCase), .USRemail = xUser.Name & "@localhost", .USRberar = xUser.Berar}
            Assert.True(xUSR.Insert_BENUTZER(xUSR))
            Dim xOPT As New BENUTZER_OPT With {.USObenutzer = xUser.Name, .USOcrm6 = xUser.Crm6}
            ' Insert_BENUTZER_OPT reports success as the text "True", not as a Boolean.
            Assert.Equal("True", xOPT.Insert_BENUTZER_OPT(xOPT))
        Next
        Lieferant = New ADRESSE With {.ADadnr = A_BO.GetNewRecordID("AD"), .ADznf1 = "Dachbau GmbH", .ADsube = "Dachbau GmbH", .ADloek = ""}
        Assert.True(Lieferant.Insert_ADRESSE(Lieferant))
        ' Vorarlberg lies in area 001 and Tirol in 010. Both have huber as PJsachb and gruber as
        ' PJuserZF.
        Vorarlberg = Projekt("Seeblick", "001", "AT12 3456 7890 1234 5678")
        Tirol = Projekt("Alpenblick", "010", "AT99 0000 1111 2222 3333")
        ' Uses the same lot "1", group "2" and trade "07" as the contract below and the invoices
        ' of the ER test.
        Gewerk = New GEWERKE With {.GEWprojektnr = Vorarlberg.PJprojektnr, .GEWbaulos = "1", .GEWgewgruppe = "2", .GEWgewerknr = "07", .GEWbezeichnung = "Dachdecker"}
        Assert.True(Gewerk.Insert_GEWERKE(Gewerk, False))
        gPJwcd = "EUR"
        Werkvertrag = New WVERTRAG With {.WVwvnr = A_BO.GetNewRecordID("WV"), .WVprojektnr = Vorarlberg.PJprojektnr, .WVbaulos = "1", .WVgewgruppe = "2", .WVgewerknr = "07",
            .WVadnr = Lieferant.ADadnr, .WVvertragsdat = Today, .WVwcode = "EUR", .WVwkurs = 1}
        Assert.True(Werkvertrag.Insert_WVERTRAG(Werkvertrag))
    End Sub

    ''' <summary>The repository root, two folders above this source file.</summary>
    Private Shared Function Repo(<Runtime.CompilerServices.CallerFilePath> Optional ByVal nQuelle As String = "") As String
        ' CallerFilePath is filled at compile time, so the source tree must still be at that path
        ' when the tests run.
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(nQuelle), "..", ".."))
    End Function

    Private Function Projekt(ByVal nName As String, ByVal nBereich As String, ByVal nIban As String) As PROJEKT
        ' PJkurzzeichen takes the first three characters of the name, so a shorter name throws.
        Dim xPJ As New PROJEKT With {.PJprojektnr = A_BO.PJ_GetProjektnr(), .PJname = nName, .PJkurzzeichen = nName.Substring(0, 3), .PJbereich = nBereich,
            .PJland = "A", .PJwcd = "EUR", .PJbankiban = nIban, .PJsachb = "huber", .PJuserZF = "gruber", .PJprojektart = "BT"}
        Assert.True(xPJ.Insert_PROJEKT(xPJ))
        Return xPJ
    End Function

    Public Shared Sub Ausfuehren(ByVal nSql As String, ParamArray nWerte() As Object)
        Using xCmd As New OleDbCommand(nSql, gCnn)
            For Each xWert In nWerte
                xCmd.Parameters.AddWithValue("@p", xWert)
            Next
            xCmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Wert(ByVal nSql As String, ParamArray nWerte() As Object) As Object
        Using xCmd As New OleDbCommand(nSql, gCnn)
            For Each xWert In nWerte
                xCmd.Parameters.AddWithValue("@p", xWert)
            Next
            ' ExecuteScalar gives the first column of the first row, Nothing when there is no row,
            ' and DBNull for a null value.
            Return xCmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Runs "mono Pelvetor_Notification.exe args" in a new folder holding the program, its ini and
    ''' the templates; returns the mails the sink received meanwhile. The log stays in nOrdner.
    ''' </summary>
    Public Shared Function Starten(ByRef nOrdner As String, ParamArray nArgs() As String) As List(Of Message)
        ' The folder is named with eight characters of a new Guid, so no run sees the files of an
        ' earlier one.
        nOrdner = Path.Combine(Path.GetTempPath(), "pelvetor-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Path.Combine(nOrdner, "Vorlagen"))
        Dim xBin = AppDomain.CurrentDomain.BaseDirectory
        For Each xDatei In Directory.GetFiles(xBin)
            ' Copies the program and its libraries from the test's own output folder, then the
            ' templates.
            If {".exe", ".dll", ".config"}.Contains(Path.GetExtension(xDatei).ToLower) Then File.Copy(xDatei, Path.Combine(nOrdner, Path.GetFileName(xDatei)))
        Next
        For Each xDatei In Directory.GetFiles(Path.Combine(xBin, "Vorlagen"))
            File.Copy(xDatei, Path.Combine(nOrdner, "Vorlagen", Path.GetFileName(xDatei)))
        Next
        ' DokPath Vorlagen is relative, and the working directory below is the run folder. Email
        ' buchhaltung@localhost is the address the KT test expects for unassigned IBANs.
        File.WriteAllText(Path.Combine(nOrdner, "Pelvetor_Notification.ini"), "<Pelvetor><Pelvetor-DB>localhost|" & Datenbank & "</Pelvetor-DB><DokPath>Vorlagen</DokPath>" &
                          "<AblPath>Ablage</AblPath><TempDir>/tmp</TempDir><Email>buchhaltung@localhost</Email></Pelvetor>")

        ' Records the sink's files before the run; afterwards only new file names are loaded as
        ' mails.
        Dim xVorher = New HashSet(Of String)(Directory.GetFiles(Postfach))
        ' Each argument is wrapped in double quotes, so an empty argument still arrives.
        Dim xStart As New ProcessStartInfo("mono", "Pelvetor_Notification.exe " & String.Join(" ", nArgs.Select(Function(a) """" & a & """"))) With {
            .WorkingDirectory = nOrdner, .UseShellExecute = False}
        ' MONO_IOMAP=all lets Mono resolve Windows-style paths and differing case. LANG de_AT
        ' gives the German number and date formats the tests match, such as "1.234,50".
        xStart.EnvironmentVariables("MONO_IOMAP") = "all"
        xStart.EnvironmentVariables("LANG") = "de_AT.UTF-8"
        Using xLauf = Process.Start(xStart)
            ' Waits up to 180000 ms, three minutes, then kills the process and fails the test.
            If Not xLauf.WaitForExit(180000) Then
                xLauf.Kill()
                Throw New TimeoutException("Pelvetor_Notification.exe endet nicht")
            End If
        End Using
        Return Directory.GetFiles(Postfach).Where(Function(f) Not xVorher.Contains(f)).Select(Function(f) Message.Load(New FileInfo(f))).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes gCnn once, after the last test of the collection.
        Call New dbConnection().DisConnect()
    End Sub
End Class

''' <summary>
''' xUnit creates one Programmlauf for all test classes marked Collection("Pelvetor") before their
''' first test and disposes it after the last. It runs those tests one at a time.
''' </summary>
<CollectionDefinition("Pelvetor")>
Public Class PelvetorSammlung
    Implements ICollectionFixture(Of Programmlauf)
End Class

''' <summary>Reading a mail from the sink.</summary>
Public Module Post
    Public Function Empfaenger(ByVal nMail As Message) As String
        ' Reads the X-RcptTo header of the stored mail, where the tests look for copy addresses
        ' that are not in To.
        Return nMail.Headers.UnknownHeaders("X-RcptTo")
    End Function

    Public Function Text(ByVal nMail As Message) As String
        ' The tests match HTML markup such as <td>, so this is the text of the HTML part.
        Return nMail.HtmlBody.GetBodyAsText()
    End Function

    Public Function An(ByVal nMails As List(Of Message), ByVal nAdresse As String) As List(Of Message)
        ' Matches To only, with an exact, case-sensitive comparison, so Cc addresses are not
        ' counted.
        Return nMails.Where(Function(m) m.Headers.To.Any(Function(a) a.Address = nAdresse)).ToList()
    End Function
End Module
