Imports System.Data.OleDb

''' <summary>
''' Opens the test database once and drives the modal dialogs: a timer on the test thread finds
''' the open dialog, hands the wanted control to the test's action and closes anything else
''' (a MsgBox from a failed load), so no test waits forever.
''' </summary>
Friend Module Testhilfe

    Private mVerbunden As Boolean
    Public Fehler As String

    ''' <summary>Connects gCnn as the programs do (setup.sh creates and loads the database).</summary>
    Sub Verbinden()
        If mVerbunden Then Exit Sub
        GCON.syKonstanten.gWinUser = "valnerex"
        GCON.syKonstanten.gFilePath = IO.Path.GetTempPath()
        Dim db As New GCON.dbConnection
        db.Connect(If(Environment.GetEnvironmentVariable("VALNEREX_DB"), "PELVETOR"), "S")
        Assert.Equal(ConnectionState.Open, GCON.syKonstanten.gCnn.State)
        ' As the add-in does after connecting: the code lists the dialogs and Insert_ADRESSE read.
        CALTEZO.A_BO.InitCodetabelle("OutlookAddIn")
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
