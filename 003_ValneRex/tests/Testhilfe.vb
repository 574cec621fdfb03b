Imports System.Data.OleDb

''' <summary>
''' Makes the test database once and drives the modal dialogs: a timer on the test thread finds
''' the open dialog, hands the wanted control to the test's action and closes anything else
''' (a MsgBox from a failed load), so no test waits forever.
''' </summary>
Friend Module Testhilfe

    Private mVerbunden As Boolean
    Public Fehler As String

    ''' <summary>
    ''' Creates the test database afresh with setup.sh (once per run), connects gCnn as the
    ''' programs do and adds the projects and addresses the tests pick from. Each test adds its
    ''' own rows with its own numbers.
    ''' </summary>
    Sub Verbinden()
        If mVerbunden Then Exit Sub
        Dim lRepo = GetType(Testhilfe).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyMetadataAttribute), False).
            Cast(Of Reflection.AssemblyMetadataAttribute).First(Function(a) a.Key = "Repo").Value
        Using lSetup = Process.Start(New ProcessStartInfo("bash", IO.Path.Combine(lRepo, "005_CALTEZO", "db", "setup.sh") & " valnerex_test") With {.UseShellExecute = False})
            lSetup.WaitForExit()
            Assert.Equal(0, lSetup.ExitCode)
        End Using
        GCON.syKonstanten.gSQLserver = "localhost"
        GCON.syKonstanten.gWinUser = "valnerex"
        GCON.syKonstanten.gFilePath = IO.Path.GetTempPath()
        Dim db As New GCON.dbConnection
        db.Connect("valnerex_test", "S")
        Assert.Equal(ConnectionState.Open, GCON.syKonstanten.gCnn.State)
        ' As the add-in does after connecting: the code lists the dialogs and Insert_ADRESSE read.
        CALTEZO.A_BO.InitCodetabelle("OutlookAddIn")

        SQL("INSERT INTO PROJEKT (PJprojektnr, PJkurzzeichen, PJname, PJloek) VALUES (?, ?, ?, ?)", 9301, "VRX", "Wohnanlage Test", " ")
        SQL("INSERT INTO PROJEKT (PJprojektnr, PJkurzzeichen, PJname, PJloek) VALUES (?, ?, ?, ?)", 9302, "VRY", "Andere Anlage", " ")
        For Each a As Object() In {New Object() {930101, "Huber Anna", "huber@valnerex.test"}, New Object() {930102, "Gruber Bau GmbH", "office@gruber.test"},
                                   New Object() {930103, "Maler Moser", "moser@valnerex.test"}}
            SQL("INSERT INTO ADRESSE (ADadnr, ADsube, ADemail, ADort, ADloek) VALUES (?, ?, ?, ?, ?)", a(0), a(1), a(2), "Wien", " ")
        Next
        mVerbunden = True
    End Sub

    Sub SQL(ByVal nSQL As String, ByVal ParamArray nWerte() As Object)
        Dim cmd As New OleDbCommand(nSQL, GCON.syKonstanten.gCnn)
        For Each w As Object In nWerte
            cmd.Parameters.AddWithValue("?", w)
        Next
        cmd.ExecuteNonQuery()
    End Sub

    Function Anzahl(ByVal nSQL As String, ByVal ParamArray nWerte() As Object) As Long
        Dim cmd As New OleDbCommand(nSQL, GCON.syKonstanten.gCnn)
        For Each w As Object In nWerte
            cmd.Parameters.AddWithValue("?", w)
        Next
        Return CLng(cmd.ExecuteScalar())
    End Function

    ''' <summary>
    ''' Runs nAktion on the control of type T once the dialog showing it is open. Call it right
    ''' before the statement that opens the dialog. The action runs from the dialog's message
    ''' loop, so a MsgBox it raises is closed by the next tick; a dialog still open two ticks
    ''' later is closed and noted in Fehler.
    ''' </summary>
    Sub Beim_Oeffnen(Of T As Control)(ByVal nAktion As Action(Of T))
        Dim lTimer As New Timer With {.Interval = 200}
        Dim lTicks, lGetanTick As Integer
        Dim lGetan As Form = Nothing
        Fehler = ""
        AddHandler lTimer.Tick,
            Sub()
                lTicks += 1
                If lGetan IsNot Nothing AndAlso Not lGetan.Visible Then
                    ' Done: the dialog closed.
                    lTimer.Dispose()
                    Exit Sub
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not f.Visible OrElse f Is lGetan Then Continue For
                    Dim c As T = If(TypeOf f Is T, DirectCast(CObj(f), T), f.Controls.OfType(Of T)().FirstOrDefault())
                    If c IsNot Nothing AndAlso lGetan Is Nothing Then
                        lGetan = f
                        lGetanTick = lTicks
                        f.BeginInvoke(New MethodInvoker(Sub()
                                                            Try
                                                                nAktion(c)
                                                            Catch ex As Exception
                                                                Fehler &= ex.ToString & vbCrLf
                                                            End Try
                                                        End Sub))
                    ElseIf Not TypeOf f Is ValneRex.FormWindow OrElse lTicks > 100 Then
                        ' Mono's MessageBox form keeps its text in msgbox_text.
                        Dim lText = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Fehler &= "Unerwartet offen: " & f.Text & " " & CStr(lText?.GetValue(f)) & vbCrLf
                        f.Close()
                    End If
                Next
                If lGetan IsNot Nothing AndAlso lTicks > lGetanTick + 2 Then
                    lTimer.Dispose()
                    If lGetan.Visible Then
                        Fehler &= "Dialog blieb offen: " & lGetan.Text & vbCrLf
                        lGetan.Close()
                    End If
                End If
            End Sub
        lTimer.Start()
    End Sub

    ''' <summary>Selects the row whose first column is nText.</summary>
    Sub Zeile_waehlen(ByVal nListe As ListView, ByVal nText As String)
        nListe.Items.Cast(Of ListViewItem).First(Function(i) i.Text = nText).Selected = True
    End Sub
End Module
