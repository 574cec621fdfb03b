''' <summary>
''' Connects like the programs ("server|database", default localhost|caltezo), starts up like them,
''' then creates an address, a project with a unit, a rental contract with its first monthly debit
''' and a payment, and prints what it reads back from the database.
''' Start: mono CaltezoExample.exe [server|database]
''' </summary>
Module Beispiel

    Sub Main(ByVal xArgs() As String)
        ' The argument must contain "|" so that sqlDB(1) exists; for example "db1|caltezo" gives
        ' server "db1" and database "caltezo".
        Dim sqlDB() As String = If(xArgs.Length > 0, xArgs(0), "localhost|caltezo").Split("|"c)
        syKonstanten.gSQLserver = sqlDB(0)
        Call New dbConnection().Connect(sqlDB(1), "S")
        ' Connect's outcome is checked only through the state of the shared gCnn; if it is not
        ' open, the program exits with code 1.
        If syKonstanten.gCnn.State <> ConnectionState.Open Then
            Console.WriteLine("Datenbank konnte nicht geöffnet werden: " & syKonstanten.gCnn.ConnectionString)
            Environment.Exit(1)
        End If
        syKonstanten.gWinUser = "*BEISPIEL"
        ' This startup order must come before the inserts, because, as the test helper notes,
        ' Insert_ADRESSE reads the code lists.
        A_BO.InitCodetabelle("")
        Parameter.Standardwerte_initialisieren()

        ' Adresse
        Dim xAD As New ADRESSE
        xAD.ADadnr = A_BO.GetNewRecordID("AD")
        xAD.ADanrede = "1"
        xAD.ADznf1 = "Berger"
        xAD.ADvnf2 = "Eva"
        xAD.ADsube = "Berger Eva"
        xAD.ADstrasse = "Ringstraße 5"
        xAD.ADland = "A"
        xAD.ADplz = "8010"
        xAD.ADort = "Graz"
        xAD.Insert_ADRESSE(xAD)
        ' The record is read back so that the printed values are what the database stored.
        xAD = xAD.Read_ADRESSE(xAD.ADadnr)
        Console.WriteLine("Adresse " & xAD.ADadnr & ": " & xAD.ADsube & ", " & xAD.ADstrasse & ", " & xAD.ADplz & " " & xAD.ADort)

        ' Projekt mit einer Einheit
        Dim xPJ As New PROJEKT
        xPJ.PJprojektnr = A_BO.PJ_GetProjektnr()
        xPJ.PJname = "Wohnhaus Lendplatz"
        xPJ.PJkurzzeichen = "LEND"
        xPJ.PJland = "A"
        xPJ.PJwcd = "EUR"
        xPJ.Insert_PROJEKT(xPJ)
        Dim xTOP As New TOPS
        xTOP.TOPprojektnr = xPJ.PJprojektnr
        xTOP.TOPeinheitennr = "1"
        xTOP.TOPbezeichnung = "Top 1"
        xTOP.TOPwohnflaeche = 64
        xTOP.Insert_TOPS(xTOP)
        xPJ = xPJ.Read_PROJEKT(xPJ.PJprojektnr)
        ' Units are keyed by project number and unit number, so Read_TOPS needs both to find "Top
        ' 1".
        Console.WriteLine("Projekt " & xPJ.PJprojektnr & ": " & xPJ.PJname & " (" & xPJ.PJkurzzeichen & "), Einheit " & xTOP.Read_TOPS(xPJ.PJprojektnr, "1").TOPbezeichnung)

        ' Mietvertrag mit Vorschreibung und Zahlung
        Dim xMV As New MVERTRAG
        xMV.MVKvertragsnr = A_BO.GetNewRecordID("MV")
        xMV.MVKprojektnr = xPJ.PJprojektnr
        xMV.MVKadnr = xAD.ADadnr
        ' MVKtops holds the unit number "1" of the unit created above.
        xMV.MVKtops = "1"
        xMV.MVKdatum = Today
        xMV.MVKbeginn = Today
        xMV.Insert_MVERTRAG(xMV)
        Dim xMT As New MVERTRAG_TOP
        xMT.MVTvertragsnr = xMV.MVKvertragsnr
        xMT.MVTprojektnr = xPJ.PJprojektnr
        xMT.MVTeinheitennr = "1"
        ' The amounts fit together: 10 percent of net 650 is 65, and 650 + 65 is 715 gross.
        xMT.MVTnetto = 650
        xMT.MVTmwstproz = 10
        xMT.MVTmwst = 65
        xMT.MVTbrutto = 715
        xMT.Insert_MVERTRAG_TOP(xMT)
        Dim xVS As New MVERTRAG_VS
        xVS.MVVvertragsnr = xMV.MVKvertragsnr
        xVS.MVVmonat = New Date(Today.Year, Today.Month, 1)
        xVS.MVVnetto1 = 650
        xVS.MVVbrutto1 = 715
        xVS.MVVbruttoG = 715
        xVS.Insert_MVERTRAG_VS(xVS)
        Dim xZA As New MVERTRAG_ZA
        xZA.MVZvertragsnr = xMV.MVKvertragsnr
        xZA.MVZmonat = xVS.MVVmonat
        ' Position 1 is the first payment booked for this contract and month.
        xZA.MVZposnr = 1
        xZA.MVZdatum = Today
        xZA.MVZbetrag = 715
        xZA.Insert_MVERTRAG_ZA(xZA)
        xMV = xMV.Read_MVERTRAG(xMV.MVKvertragsnr)
        Console.WriteLine("Mietvertrag " & xMV.MVKvertragsnr & ": Mieter " & xMV._ADsube & ", Projekt " & xMV._PJname & ", Top " & xMV.MVKtops)
        ' With one debit of 715 and one payment of 715 for the month, both figures print as
        ' 715.00.
        Console.WriteLine("Vorschreibung " & Format(xVS.MVVmonat, "MM.yyyy") & ": " & Format(xVS.Read_MVERTRAG_VS(xMV.MVKvertragsnr, xVS.MVVmonat).MVVbruttoG, "0.00") &
                          ", bezahlt " & Format(A_BO.Mvertrag_ZA_Summe(xMV.MVKvertragsnr, xVS.MVVmonat), "0.00"))

        Call New dbConnection().DisConnect()
    End Sub

End Module
