''' <summary>
''' Opens the pick dialogs of ValneRex one after the other and prints the chosen rows. The
''' database is one that 005_CALTEZO/db/setup.sh made and that holds rows, e.g. valnerex_test
''' after a run of 003_ValneRex/tests (project 9301):
'''   mono ValneRexBeispiel.exe [server|database] [Projektnummer]
''' </summary>
Module Beispiel
    Sub Main(ByVal args() As String)
        Dim sqlDB() As String = If(args.Length > 0, args(0), "localhost|valnerex_test").Split("|"c)
        Dim lProjektnr As Long = If(args.Length > 1, CLng(args(1)), 9301)
        GCON.syKonstanten.gSQLserver = sqlDB(0)
        Dim db As New GCON.dbConnection
        db.Connect(sqlDB(1), "S")
        If GCON.syKonstanten.gCnn.State <> ConnectionState.Open Then
            Console.WriteLine("Datenbank konnte nicht geöffnet werden: " & GCON.syKonstanten.gCnn.ConnectionString)
            Environment.Exit(1)
        End If
        GCON.syKonstanten.gWinUser = "*BEISPIEL"

        Dim m As New ValneRex.Maengel_SEL_MNGid_show(lProjektnr)
        Console.WriteLine("Mangel:       " & m.ErgMNGid & "  " & m.ErgMNGbeschreibung)
        Dim mv As New ValneRex.Mvertrag_SEL_MVKvertragsnr_show(lProjektnr, "")
        Console.WriteLine("Mietvertrag:  " & mv.ErgMVKprojektnr & "/" & mv.ErgMVKvertragsnr & "  " & mv.ErgXXXMieter & "  (" & mv.ErgButton & ")")
        Dim wv As New ValneRex.Wvertrag_SEL_WVprojektnr_show(lProjektnr, "")
        Console.WriteLine("Werkvertrag:  " & wv.ErgWVprojektnr & "/" & wv.ErgWVwvnr & "  Auftragnehmer " & wv.ErgWVadnr)
        Dim ad As New ValneRex.Adresse_SEL_ADemail_show("", "")
        Console.WriteLine("Adresse:      " & ad.ErgADadnr)
        db.DisConnect()
    End Sub
End Module
