Imports GCON

Partial Public Class A_BO

    ''' <summary>
    ''' Checks a login against the BENUTZER row with that name and returns a status string. "3"
    ''' means the user is inactive. The second |-separated field of USRlogindata comes back when
    ''' that value belongs to another session. "0" means the stored password equals nPassword, "2"
    ''' means it differs, and "1" means no row matched. Only the first matching row is looked at,
    ''' and the reader is closed before every return.
    ''' </summary>
    Public Shared Function ChkPassword(ByVal nUSRbenutzer As String, ByVal nPassword As String) As String
        Dim myCmd As System.Data.OleDb.OleDbCommand
        Dim myDataReader As System.Data.OleDb.OleDbDataReader
        Dim strsql As String
        Dim strUser As String

        strsql = "select * from BENUTZER WHERE USRbenutzer  = ?"

        myCmd = New System.Data.OleDb.OleDbCommand(strsql, gCnn)
        myCmd.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
        myDataReader = myCmd.ExecuteReader()
        ' Read is called before the HasRows test. HasRows still tells whether the query found a
        ' row, and when it did the reader already stands on the first one.
        myDataReader.Read()
        If myDataReader.HasRows Then
            ' An error while reading the inactive flag is swallowed, and the check goes on with
            ' the login-data test.
            Try
                If CheckDBNull(myDataReader("USRinaktiv"), enumObjectType.BolType) = True Then
                    myDataReader.Close()
                    Return "3"
                End If
            Catch ex As Exception
            End Try
            Try
                ' A login value that is not empty and does not start with "domain | machine |
                ' user" of this Windows session means the user is signed in elsewhere. An empty
                ' value, or one from this same session, goes on to the password test.
                If CheckDBNull(myDataReader("USRlogindata"), enumObjectType.StrType) <> "" And Not CheckDBNull(myDataReader("USRlogindata"), enumObjectType.StrType).startswith(Environment.UserDomainName & " | " & Environment.MachineName & " | " & Environment.UserName) Then
                    ' Split on "|" keeps the spaces around each part, so "DOM | PC7 | anna" gives
                    ' " PC7 ". A value with no "|" raises an index error, which the Catch
                    ' swallows, so the password is then checked instead.
                    strUser = CheckDBNull(myDataReader("USRlogindata"), enumObjectType.StrType).ToString.Split("|"c)(1)
                    myDataReader.Close()
                    Return strUser
                End If
            Catch ex As Exception
            End Try
            ' Exact string comparison, so case and trailing spaces must match.
            If CheckDBNull(myDataReader("USRpassword"), enumObjectType.StrType) = nPassword Then
                myDataReader.Close()
                Return "0"
            Else
                myDataReader.Close()
                Return "2"
            End If
        Else
            myDataReader.Close()
            Return "1"
        End If
    End Function

    ''' <summary>
    ''' Loads the settings of the current Windows user into globals and then rebuilds the project
    ''' and area lists. With nUser "UPDATE" only the user settings are refreshed. It returns False
    ''' only when reading the user options fails; errors from the list queries are not caught here
    ''' and reach the caller.
    ''' </summary>
    Public Shared Function InitAppUser(Optional ByVal nUser As String = "") As Boolean

        Dim myCmd As System.Data.OleDb.OleDbCommand
        Dim myDataReader As System.Data.OleDb.OleDbDataReader
        Dim xcol() As DataColumn
        Dim erg As BENUTZER
        Dim myrow As DataRow

        erg = New BENUTZER
        ' When Read_BENUTZER returns Nothing, gUSR is not replaced and every global set below
        ' keeps its earlier value.
        erg = erg.Read_BENUTZER(gWinUser, True)
        If Not erg Is Nothing Then
            gUSR = erg
            ' Each stored colour is an ARGB integer. For example -16777216 (hex FF000000) gives
            ' opaque black.
            gAppHeader.BackColor = System.Drawing.Color.FromArgb(erg.USRchdr1)
            gAppHeader.BackColor2 = System.Drawing.Color.FromArgb(erg.USRchdr2)
            gAppBottom.BackColor = System.Drawing.Color.FromArgb(erg.USRcbot1)
            gAppBottom.BackColor2 = System.Drawing.Color.FromArgb(erg.USRcbot2)
            gAppTab.BackColor = System.Drawing.Color.FromArgb(erg.USRctab1)
            gAppTab.BackColor2 = System.Drawing.Color.FromArgb(erg.USRctab2)
            gAppTabActiv.BackColor = System.Drawing.Color.FromArgb(erg.USRctaba1)
            gAppTabActiv.BackColor2 = System.Drawing.Color.FromArgb(erg.USRctaba2)
            gAppTabClient.BackColor = System.Drawing.Color.FromArgb(erg.USRctabc1)
            gAppTabClient.BackColor2 = System.Drawing.Color.FromArgb(erg.USRctabc2)
            gappGridHdr.BackColor = System.Drawing.Color.FromArgb(erg.USRcgridh1)
            gappGridHdr.BackColor2 = System.Drawing.Color.FromArgb(erg.USRcgridh2)
            gappGridRow.BackColor = System.Drawing.Color.FromArgb(erg.USRcgridr)

            gWVcontrol = erg.USRwvctl

            ' "O" and "OC" turn Outlook on and "C" turns it off. Any other code leaves gWVOutlook
            ' as it was, and only "OC" sets gWVdoppelt.
            If gWVcontrol = "O" Or gWVcontrol = "OC" Then gWVOutlook = True
            If gWVcontrol = "C" Then gWVOutlook = False

            gWVdoppelt = False
            If gWVcontrol = "OC" Then gWVdoppelt = True
            gWVOutlookReminder = erg.USRwvoutlook
            gMailsubject = erg.USRmailsubject
            gUSRland = erg.USRland
            gUSRpdf = erg.USRpdf
            gUSRvertraulich = erg.USRvertraulich

        End If
        ' The "UPDATE" call stops here, so it refreshes the user fields and colours but leaves
        ' gUSO, gProjektListe and gBereichListe as they were.
        If nUser = "UPDATE" Then
            Return True
        End If
        Try
            ' gUSO is replaced by the result of Read_BENUTZER_OPT, so the new object only serves
            ' to make that call.
            If gUSO Is Nothing Then gUSO = New BENUTZER_OPT
            gUSO = gUSO.Read_BENUTZER_OPT(gWinUser)
        Catch ex As Exception
            MsgBox("Fehler beim Lesen der Benutzeroptionen", MsgBoxStyle.Information, "InitAppUser")
            Return False
        End Try

        xcol = New DataColumn(1) {}
        ' A USRbersystem of "2" or a project security of "0" lists every project. Security "1" or
        ' "2" limits the list to projects linked to gWinUser in PROJEKT_USR.
        If gUSR.USRbersystem = "2" Or nUser = "UPDATE" Or gProjektSicherheit = "0" Then
            myCmd = New System.Data.OleDb.OleDbCommand("SELECT PJprojektnr, PJkurzzeichen, PJname, PJloek FROM PROJEKT ORDER BY PJprojektnr", gCnn)
        Else
            If gProjektSicherheit = "1" Then
                myCmd = New System.Data.OleDb.OleDbCommand("SELECT PJprojektnr, PJkurzzeichen, PJname, PJloek FROM PROJEKT INNER JOIN PROJEKT_USR ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr WHERE PROJEKT_USR.PJUbenutzer = ? ORDER BY PJprojektnr", gCnn)
                myCmd.Parameters.AddWithValue("@PJUbenutzer", If(gWinUser, ""))
            End If
            If gProjektSicherheit = "2" Then
                myCmd = New System.Data.OleDb.OleDbCommand("SELECT PJprojektnr, PJkurzzeichen, PJname, PJloek FROM PROJEKT INNER JOIN PROJEKT_USR ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr WHERE PROJEKT_USR.PJUbenutzer = ? ORDER BY PJprojektnr", gCnn)
                myCmd.Parameters.AddWithValue("@PJUbenutzer", If(gWinUser, ""))
            End If

        End If
        myDataReader = myCmd.ExecuteReader()

        ' Clear removes the rows but keeps the columns and key. So the columns are defined only on
        ' the first call, and the same global table is refilled each time.
        gProjektListe.Clear()
        If gProjektListe.Columns.Count = 0 Then
            gProjektListe.Columns.Add("Projekt", GetType(System.Int64))
            gProjektListe.Columns.Add("Projektcode", GetType(System.String))
            gProjektListe.Columns.Add("Projektbezeichnung", GetType(System.String))
            ' The project number is the primary key, so a number that arrives twice makes Rows.Add
            ' throw, and nothing in this method catches that.
            xcol(0) = gProjektListe.Columns(0)
            gProjektListe.PrimaryKey = xcol
        End If

        Do While myDataReader.Read()
            ' Projects marked "*" in PJloek are left out of the list.
            If CheckDBNull(myDataReader("PJloek"), enumObjectType.StrType) <> "*" Then
                myrow = gProjektListe.NewRow
                myrow("Projekt") = CheckDBNull(myDataReader("PJprojektnr"), enumObjectType.IntType)
                myrow("Projektcode") = CheckDBNull(myDataReader("PJkurzzeichen"), enumObjectType.StrType)
                myrow("Projektbezeichnung") = CheckDBNull(myDataReader("PJname"), enumObjectType.StrType)
                gProjektListe.Rows.Add(myrow)
            End If
        Loop

        myDataReader.Close()

        xcol = New DataColumn(1) {}

        ' The areas of gWinUser are loaded the same way as the projects: rows cleared, columns
        ' defined once, and the area code as key.
        myCmd = New System.Data.OleDb.OleDbCommand("SELECT USBbereich FROM BENUTZER_BER WHERE USBbenutzer = ?", gCnn)
        myCmd.Parameters.AddWithValue("@USBbenutzer", If(gWinUser, ""))
        myDataReader = myCmd.ExecuteReader()
        gBereichListe.Clear()
        If gBereichListe.Columns.Count = 0 Then
            gBereichListe.Columns.Add("Bereich", GetType(System.String))
            xcol(0) = gBereichListe.Columns(0)
            gBereichListe.PrimaryKey = xcol
        End If
        Do While myDataReader.Read()
            myrow = gBereichListe.NewRow
            myrow("Bereich") = CheckDBNull(myDataReader("USBbereich"), enumObjectType.StrType)
            gBereichListe.Rows.Add(myrow)
        Loop
        myDataReader.Close()

        Return True

    End Function

    ''' <summary>
    ''' Returns ERRTEXT of the first FEHLER row with id nErrid. It returns a not-found text when no
    ''' row exists, and an empty string after a message box for any error.
    ''' </summary>
    Public Shared Function GetErrId(ByVal nErrid As Integer) As String

        Dim myCmd As System.Data.OleDb.OleDbCommand
        Dim myDataReader As System.Data.OleDb.OleDbDataReader
        Dim strsql As String

        On Error GoTo ErrorHandler

        strsql = "select * from FEHLER WHERE ERRID = " & nErrid & ";"

        myCmd = New System.Data.OleDb.OleDbCommand(strsql, gCnn)
        myDataReader = myCmd.ExecuteReader()
        ' The loop runs at most once, since it returns on the first row.
        Do While myDataReader.Read()
            Dim xitem As String = myDataReader("ERRTEXT")
            myDataReader.Close()
            Return xitem
        Loop
        myDataReader.Close()
        ' No spaces are placed around the number, so id 42 gives "Fehler-Id42nicht vorhanden".
        Return "Fehler-Id" & nErrid & "nicht vorhanden"

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in GetErrId")
        ' The handler can run before the reader exists or after it was closed, hence both checks.
        If Not myDataReader Is Nothing AndAlso Not myDataReader.IsClosed Then myDataReader.Close()
        Return ""

    End Function

    ''' <summary>
    ''' Opens the document stored for business case nGFnummer. For kind "S" it first fills MISCHEN
    ''' with one or more merge rows per distribution entry and passes the data source to the
    ''' document; other kinds just open the file. Returns False when the case, its SYSTORE entry or
    ''' the file is missing, or when a merge row cannot be inserted.
    ''' </summary>
    Public Shared Function ShowGfallDocument(ByVal nGFnummer As Long, ByVal nGFposnr As Long) As Boolean

        Dim gfco As SYSTORE
        Dim gfal As GFALL
        Dim gfal_vtl As GFALL_VTL
        Dim xAdr As ADRESSE
        Dim topf As TOPS
        Dim topp As KVERTRAG_TOP
        Dim projekt As PROJEKT
        Dim xBenutzer As BENUTZER
        Dim xBenFür As BENUTZER
        Dim gvl As GFALL_VTLListe
        Dim Mischen As MISCHEN
        Dim AP As Adresse_aufbereitet
        Dim kvap As Kaufvertrag_aufbereitet

        Dim i As Long
        Dim xSort As SortedList

        gfco = New SYSTORE
        gfal = New GFALL
        gfal = gfal.Read_GFALL(nGFnummer)

        If gfal Is Nothing Then
            MsgBox("Geschäftsfall " & nGFnummer & " nicht gefunden !", , "ShowGfallDocument")
            Return False
        End If

        ' xBenutzer is the signed-in user. xBenFür is the user named in GFbenutzerFuer, or the
        ' signed-in user when that field is empty or cannot be read. Len of Nothing is 0, so a
        ' missing name counts as empty.
        xBenutzer = New BENUTZER
        xBenutzer = xBenutzer.Read_BENUTZER(gWinUser, False)

        xBenFür = New BENUTZER
        If Len(gfal.GFbenutzerFuer) > 0 Then
            xBenFür = xBenFür.Read_BENUTZER(gfal.GFbenutzerFuer, False)
        Else
            xBenFür = xBenFür.Read_BENUTZER(gWinUser, False)
        End If
        If xBenFür Is Nothing Then
            xBenFür = xBenutzer
        End If

        gfco = gfco.Read_SYSTORE(gfal.GFAstoreid)

        ' The path is gFilePath plus the stored file name, passed through xFilePath. The same path
        ' is used for the existence check, the merge source and the open call.
        If gfco Is Nothing Then
            MsgBox("Dokumenteintrag in Tabelle SYSTORE nicht vorhanden !", , "ShowGfallDocument")
            Return False
        ElseIf Not FileExists(xFilePath(gFilePath & gfco.STfilename)) Then
            MsgBox("Datei » " & xFilePath(gFilePath & gfco.STfilename) & " « nicht vorhanden !", , "ShowGfallDocument")
            Return False
        End If

        ' Kind "S" is a merge document. Delete_MISCHEN clears the merge table before any row is
        ' inserted, so the document sees only rows from this call.
        If gfal.GFAart = "S" Then
            Mischen = New MISCHEN
            gfal_vtl = New GFALL_VTL
            xAdr = New ADRESSE
            topp = New KVERTRAG_TOP
            topf = New TOPS
            xSort = New SortedList
            Mischen.Delete_MISCHEN()
            gvl = New GFALL_VTLListe
            ' Distribution entries come in GFVsort order, and the loop index starts at 1 to match
            ' the numbering of Get_GFALL_VTL.
            gvl.Load_GFALL_VTL_Liste("", "WHERE GFVgfnummer = " & nGFnummer & " ORDER BY GFVsort", False)
            For i = 1 To gvl.Count_GFALL_VTL
                ' Contract fields are reset for each entry, so an entry without contract data does
                ' not show values from the one before.
                Mischen._KVvertragsart = ""
                Mischen._KVtop1 = ""
                Mischen._KVtop1art = ""
                Mischen._KVtop2 = ""
                Mischen._KVtop2art = ""
                Mischen._KVtop3 = ""
                Mischen._KVtop3art = ""
                Mischen._KVtop4 = ""
                Mischen._KVtop4art = ""

                Mischen._KVdatum = ""
                Mischen._KVgrundbuch = ""
                Mischen._KVübergabe = ""
                Mischen._KVübergabezeit = ""

                Mischen._KVkäufer = ""

                Mischen._KVanschrift = ""
                Mischen._KVtelefon = ""
                gfal_vtl = gvl.Get_GFALL_VTL(i)

                xAdr = xAdr.Read_ADRESSE(gfal_vtl.GFVadnr, False)

                ' An entry whose address cannot be read produces no merge row.
                If Not xAdr Is Nothing Then
                    AP = New Adresse_aufbereitet(gfal_vtl.GFVadnr, gfal_vtl.GFVzuskennz, True, True)
                    ' GFVkaeufer 1 or 2 marks a buyer. Each contract number is handled once: a
                    ' later entry for a contract already in xSort is skipped entirely.
                    If gfal_vtl.GFVkaeufer = 1 Or gfal_vtl.GFVkaeufer = 2 Then

                        If xSort.Contains(gfal_vtl.GFVkvertragsnr) Then
                            Continue For
                        End If
                        kvap = New Kaufvertrag_aufbereitet(gfal_vtl.GFVkvertragsnr, "TH")

                        ' A contract without a buyer name falls back to the entry's own address
                        ' and is not added to xSort, so later entries for it are not skipped.
                        If kvap.kaName1Komplett = "" Then
                            Mischen._Adresse = AP.aaAnschrift
                            Mischen._Anrede = AP.aaAnrede
                        Else

                            xSort.Add(gfal_vtl.GFVkvertragsnr, Nothing)
                            Mischen._KVvertragsart = LadeCodebezeichnung_2("STEUERTYP", kvap.kaSteuertyp, "A")

                            Mischen._Adresse = kvap.kaKäuferAnschrift
                            Mischen._Anrede = kvap.raBanrede

                            ' A contact person, when present, replaces the buyer's address and
                            ' salutation.
                            If kvap.kaKontaktName <> "" Then
                                Mischen._Adresse = kvap.kaKontaktAnschrift
                                Mischen._Anrede = kvap.kaKontaktBriefanrede
                            End If

                            Mischen._KVdatum = Format(kvap.kaDatum, gDatfmt)

                            ' Dates on or before 1 January 1900 count as not set and leave the
                            ' field empty.
                            If kvap.kaGrundbuch > #1/1/1900# Then
                                Mischen._KVgrundbuch = Format(kvap.kaGrundbuch, gDatfmt)
                            End If
                            If kvap.kaÜbergabe > #1/1/1900# Then
                                Mischen._KVübergabe = Format(kvap.kaÜbergabe, gDatfmt)
                            End If
                            ' A midnight time, shown as "00:00", leaves the time field empty.
                            If kvap.kaÜbergabe.ToShortTimeString <> "00:00" Then
                                Mischen._KVübergabezeit = kvap.kaÜbergabe.ToShortTimeString
                            End If

                            Dim j As Long
                            ' Only the first four units fill _KVtop1 to _KVtop4. With six units
                            ' all six are read, but units five and six are not stored.
                            For j = 1 To kvap.kaTops.Count
                                topp = CType(kvap.kaTops.Item(j - 1), KVERTRAG_TOP)
                                topf = topf.Read_TOPS(kvap.kaProjektnr, topp.KVTeinheitennr, "")
                                If j = 1 Then Mischen._KVtop1 = topf.TOPparifizierung
                                If j = 1 Then Mischen._KVtop1art = LadeCodebezeichnung_2("EINHEITENART", topf.TOPeinheitenart, "A")
                                If j = 2 Then Mischen._KVtop2 = topf.TOPparifizierung
                                If j = 2 Then Mischen._KVtop2art = LadeCodebezeichnung_2("EINHEITENART", topf.TOPeinheitenart, "A")
                                If j = 3 Then Mischen._KVtop3 = topf.TOPparifizierung
                                If j = 3 Then Mischen._KVtop3art = LadeCodebezeichnung_2("EINHEITENART", topf.TOPeinheitenart, "A")
                                If j = 4 Then Mischen._KVtop4 = topf.TOPparifizierung
                                If j = 4 Then Mischen._KVtop4art = LadeCodebezeichnung_2("EINHEITENART", topf.TOPeinheitenart, "A")
                            Next
                            Mischen._KVanschrift = kvap.kaBaulosAnschrift
                            Mischen._KVkäufer = kvap.kaKäuferkurz

                            ' Two numbers are joined with " | ", so "111" and "222" give "111 |
                            ' 222". An empty second number gives just "111".
                            Mischen._KVtelefon = IIf(kvap.aaTelefon2 = "", kvap.aaTelefon1, kvap.aaTelefon1 & " | " & kvap.aaTelefon2)
                            Mischen._KVqrcode = kvap.pwaqrcode

                        End If
                    Else
                        Mischen._Adresse = AP.aaAnschrift
                        Mischen._Anrede = AP.aaAnrede
                    End If

                    Mischen._AdresseFax = AP.aaAnschrFax
                    Mischen._NameFirma = AP.aaNameFirma
                    Mischen._Faxnr = AP.aaFax

                    Mischen._Benutzer = xBenutzer.USRname
                    Mischen._BenutzerKurz = xBenutzer.USRkurzz
                    Mischen._BenutzerSignatur = xBenutzer.USRinfo

                    Mischen._BenutzerFür = xBenFür.USRname
                    Mischen._BenutzerFürKurz = xBenFür.USRkurzz
                    Mischen._BenutzerFürSignatur = xBenFür.USRinfo

                    Mischen._GFnummer = gfal.GFgfnummer

                    Mischen._GFdatum = Format(gfal.GFdatum, gDatfmt)
                    Mischen._GFbezeichnung = gfal.GFbezeichnung
                    Mischen._GFsort = gfal_vtl.GFVsort

                    ' The business case's own project wins. Otherwise the entry's TST project is
                    ' used, and with neither the project fields are set to 0 and empty strings.
                    If gfal.GFprojektnr > 0 Then
                        projekt = New PROJEKT
                        projekt = projekt.Read_PROJEKT(gfal.GFprojektnr)
                        Mischen._GFprojektnummer = projekt.PJprojektnr
                        Mischen._GFprojektcode = projekt.PJkurzzeichen
                        Mischen._GFprojekt = projekt.PJname

                        Mischen._GFprojektStrasse = projekt.PJstrasse
                        Mischen._GFprojektOrt = Trim(Trim(projekt.PJplz) & " " & projekt.PJort)
                    Else
                        Dim projektTST As PROJEKT
                        projektTST = New PROJEKT
                        If gfal_vtl.GFVprojektnrTST > 0 Then projektTST = projektTST.Read_PROJEKT(gfal_vtl.GFVprojektnrTST)
                        If gfal_vtl.GFVprojektnrTST > 0 Then
                            Mischen._GFprojektnummer = projektTST.PJprojektnr
                            Mischen._GFprojektcode = projektTST.PJkurzzeichen
                            Mischen._GFprojekt = projektTST.PJname

                            Mischen._GFprojektStrasse = projektTST.PJstrasse
                            Mischen._GFprojektOrt = Trim(Trim(projektTST.PJplz) & " " & projektTST.PJort)
                        Else
                            Mischen._GFprojektnummer = 0
                            Mischen._GFprojektcode = ""
                            Mischen._GFprojekt = ""
                            Mischen._GFprojektStrasse = ""
                            Mischen._GFprojektOrt = ""
                        End If
                    End If

                    Mischen._TSTprojektnummer = gfal_vtl.GFVprojektnrTST
                    Mischen._TSTeinheitennr = gfal_vtl.GFVeinheitenTST
                    Mischen._TSTerstkontakt = gfal_vtl.GFVerstdat
                    ' The status remark and date are looked up only when the entry has a TST
                    ' project; otherwise they are cleared.
                    If gfal_vtl.GFVprojektnrTST <> 0 Then
                        Dim tst As New TOP_STATUS
                        tst = tst.Get_TOP_STATUS_Verteiler(gfal_vtl.GFVprojektnrTST, "", xAdr.ADadnr)
                        Mischen._TSTbemerkung = tst.TSTbemerkung
                        Mischen._TSTdatum = tst.TSTaeda
                    Else
                        Mischen._TSTbemerkung = ""
                        Mischen._TSTdatum = Nothing
                    End If
                    Mischen.ADadnr = xAdr.ADadnr
                    Mischen.ADadtype = xAdr.ADadtype
                    Mischen.ADaeda = xAdr.ADaeda.ToShortDateString
                    Mischen.ADaeuser = xAdr.ADaeuser
                    Mischen.ADanrede = xAdr.ADanrede
                    Mischen.ADanredeText = LadeCodebezeichnung("ANREDE", xAdr.ADanrede, "A")
                    Mischen.ADbank = xAdr.ADbank
                    Mischen.ADbankbic = xAdr.ADbankbic
                    Mischen.ADbankiban = xAdr.ADbankiban
                    Mischen.ADbemerkung = xAdr.ADbemerkung
                    Mischen.ADberuf = xAdr.ADberuf
                    Mischen.ADemail = xAdr.ADemail
                    Mischen.ADerda = xAdr.ADerda.ToShortDateString
                    Mischen.ADeruser = xAdr.ADeruser
                    Mischen.ADfadnr = xAdr.ADfadnr
                    Mischen.ADfamstand = xAdr.ADfamstand
                    Mischen.ADfamstandText = LadeCodebezeichnung("FAMILIENSTAND", xAdr.ADfamstand, "A")
                    Mischen.ADfaxf = xAdr.ADfaxf
                    Mischen.ADfaxp = xAdr.ADfaxp
                    Mischen.ADfinummer = xAdr.ADfinummer

                    Mischen.ADgebdatum = Format(xAdr.ADgebdatum, gDatfmt)
                    Mischen.ADinternet = xAdr.ADinternet
                    Mischen.ADland = xAdr.ADland
                    Mischen.ADledname = xAdr.ADledname
                    Mischen.ADmobil1 = xAdr.ADmobil1
                    Mischen.ADmobil2 = xAdr.ADmobil2
                    Mischen.ADnomail = xAdr.ADnomail
                    Mischen.ADort = xAdr.ADort
                    Mischen.ADplz = xAdr.ADplz
                    Mischen.ADsipnr = xAdr.ADsipnr
                    Mischen.ADstaatsb = xAdr.ADstaatsb
                    Mischen.ADstaatsbText = LadeCodebezeichnung("STAATSBÜRGERSCH", xAdr.ADstaatsb, xAdr.ADsprache)
                    Mischen.ADstrasse = xAdr.ADstrasse
                    Mischen.ADstrobjekt = xAdr.ADstrobjekt
                    Mischen.ADsube = xAdr.ADsube
                    Mischen.ADtelf = xAdr.ADtelf
                    Mischen.ADtelp = xAdr.ADtelp
                    Mischen.ADtitel = xAdr.ADtitel
                    Mischen.ADtitelText = LadeCodebezeichnung("TITEL", xAdr.ADtitel, "A")
                    Mischen.ADtitelVor = LadeCodebezeichnung_2("TITEL", xAdr.ADtitel, "A")
                    Mischen.ADtitelNach = LadeCodebezeichnung_3("TITEL", xAdr.ADtitel, "A")
                    Mischen.ADtitelB = xAdr.ADtitelB
                    Mischen.ADtitelBText = LadeCodebezeichnung("TITELB", xAdr.ADtitelB, "A")
                    Mischen.ADquelle = xAdr.ADquelle
                    Mischen.ADquelleText = LadeCodebezeichnung("ADRESSHERKUNFT", xAdr.ADquelle, "A")
                    Mischen.ADfunktion = xAdr.ADfunktion
                    Mischen.ADfunktionText = LadeCodebezeichnung("FUNKTION", xAdr.ADfunktion, "A")
                    Mischen.ADuid = xAdr.ADuid
                    Mischen.ADvnf2 = xAdr.ADvnf2
                    Mischen.ADznf1 = xAdr.ADznf1
                    Mischen.ADzuskennz = xAdr.ADzuskennz
                    Mischen.miUSER = gWinUser
                    ' Non-buyers, and buyers with GFVkaeufer 1, give one merge row. GFVkaeufer 2
                    ' gives one row per unit in kaTopsW when there is more than one unit, plus one
                    ' more for kaTGListeAP when that is set. With one unit or none it gives a
                    ' single row with kaTopsListeAP. For example, three units and a TG list give
                    ' four rows that differ only in _KVtops.
                    If gfal_vtl.GFVkaeufer <> 2 Then
                        If Not Mischen.Insert_MISCHEN(Mischen) Then
                            ' A failed insert ends the method with False. Rows already inserted
                            ' stay in MISCHEN, and the file is not opened.
                            GoTo ErrorExit
                        End If
                    Else
                        If kvap.kaTopsW.Count > 1 Then
                            Dim k As Long
                            For k = 1 To kvap.kaTopsW.Count
                                Mischen._KVtops = kvap.kaTopsW.GetByIndex(k - 1)._TOPeinheitenart4 & kvap.kaTopsW.GetByIndex(k - 1)._TOPparifizierung
                                If Not Mischen.Insert_MISCHEN(Mischen) Then
                                    GoTo ErrorExit
                                End If
                            Next
                            If kvap.kaTGListeAP <> "" Then
                                Mischen._KVtops = kvap.kaTGListeAP
                                If Not Mischen.Insert_MISCHEN(Mischen) Then
                                    GoTo ErrorExit
                                End If
                            End If
                        Else
                            Mischen._KVtops = kvap.kaTopsListeAP
                            If Not Mischen.Insert_MISCHEN(Mischen) Then
                                GoTo ErrorExit
                            End If
                        End If
                    End If
                End If
            Next i
            ' Called once, after all rows are inserted, with the file path and the signatures of
            ' both users.
            SetDataSource(xFilePath(gFilePath & gfco.STfilename), "", xBenutzer.USRunterschrift, xBenFür.USRunterschrift, Programmoptionen.PARSY5.x3, "", "", "")
        End If
        ' Every kind of case ends here, with the file opened for viewing.
        P_OpenFile(xFilePath(gFilePath & gfco.STfilename), "VIEW")
        Return True

ErrorExit:
        Return False
    End Function

End Class
