''' <summary>
''' Opens the pick dialogs of ValneRex one after the other on a database loaded by
''' 005_CALTEZO/db/setup.sh and prints the chosen rows:
'''   mono ValneRexBeispiel.exe [Datenbank] [Projektnummer]
''' </summary>
Module Beispiel
    Sub Main(ByVal args() As String)
        Dim lDatenbank As String = If(args.Length > 0, args(0), "PELVETOR")
        Dim lProjektnr As Long = If(args.Length > 1, CLng(args(1)), 0)
        Dim db As New GCON.dbConnection
        db.Connect(lDatenbank, "S")
        If GCON.syKonstanten.gCnn.State <> ConnectionState.Open Then
            Console.WriteLine("Datenbank " & lDatenbank & " ist nicht erreichbar.")
            Exit Sub
        End If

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
