Imports GCON

Public Class MAENGELListe
    ''' <summary>
    ''' Cache filled only by Load_MAENGEL_Liste and read by Get_MAENGEL and Count_MAENGEL. The key
    ''' is the running row number assigned during the load (1, 2, 3, …), not the MNGid of the
    ''' record, so entries come back in the order the reader delivered them.
    ''' </summary>
    Private lstMAENGEL As New SortedList ' Key=Lnr, Value
    '---------------------------------------------------------------------------
    ' Löschen und Neuladen der Mängelliste 
    '---------------------------------------------------------------------------
    Sub Load_MAENGEL_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        ' Starts at 0 and is incremented before each Add, so the first row gets key 1 and the last
        ' row gets key Count.
        Dim lfdnr As Long

        ' The old entries are removed before the error handler is armed. After a failed load the
        ' list therefore holds only the rows read before the error, not the previous contents.
        lstMAENGEL.Clear()
        '-----------------------------------------------------------------------
        Dim Maengel As MAENGEL
        ' Any runtime error from here on jumps to L0. This includes a column name missing from the
        ' result, which makes the reader's name lookup fail.
        On Error GoTo L0
        Dim MAcmd As OleDb.OleDbCommand
        Dim MArs As OleDb.OleDbDataReader
        Dim sSQL As String
        ' The two statements differ only in the GEWERKE join. When gDBsql is "S", the join also
        ' requires GEWbaulos='', so only trade rows with an empty GEWbaulos match. Otherwise every
        ' GEWERKE row with the same project, group and trade number can match, and each match adds
        ' a copy of the MAENGEL row.
        If gDBsql = "S" Then
            ' Docs is 1 when at least one DOK_MNG row points to the record, otherwise NULL.
            ' REoffen sums the not yet settled (ERWabgerechnet = '0') ER_VERR rows as net amounts:
            ' a ERzahlbetrag of 119 with ERustfikt 19 gives 119 / 119 * 100 = 100. With no
            ' matching rows the sum is NULL. The five ADRESSE aliases supply ADsube for MNGadnrWV,
            ' MNGadnrEH, MNGadnr2EH, MNGadnrERL and MNGadnr respectively.
            sSQL = "SELECT " & gSQLlimit & " MAENGEL.*, " &
                 " (SELECT TOP 1 1 from DOK_MNG WHERE MAENGEL.MNGid = DOK_MNG.DMGmngid) as Docs, " &
                 " (SELECT sum(ER.ERzahlbetrag / (100 + ER.ERustfikt) * 100) from ER_VERR LEFT JOIN ER ON ER_VERR.ERWwvnr = ER.ERwvnr and ER_VERR.ERWposnr = ER.ERposnr WHERE MAENGEL.MNGid = ER_VERR.ERWmangelid and ER_VERR.ERWabgerechnet = '0') as REoffen, " &
                 " PROJEKT.PJname, PROJEKT.PJkurzzeichen , PROJEKT.PJbereich, PROJEKT.PJland, " &
                 " GEWERKE.GEWbezeichnung, " &
                 " ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube, ADRESSE4.ADsube as AD4sube, ADRESSE5.ADsube as AD5sube  " &
                 " FROM ((((((MAENGEL LEFT JOIN ADRESSE ON MAENGEL.MNGadnrWV = ADRESSE.ADadnr) LEFT JOIN PROJEKT on MAENGEL.MNGprojektnr = PROJEKT.PJprojektnr) LEFT JOIN GEWERKE on MAENGEL.MNGprojektnr = GEWERKE.GEWprojektnr and MAENGEL.MNGgewgruppe = GEWERKE.GEWgewgruppe and MAENGEL.MNGgewerknr = GEWERKE.GEWgewerknr and GEWERKE.GEWbaulos='') LEFT JOIN ADRESSE as ADRESSE2 on MAENGEL.MNGadnrEH = ADRESSE2.ADadnr) LEFT JOIN ADRESSE as ADRESSE3 on MAENGEL.MNGadnr2EH = ADRESSE3.ADadnr) LEFT JOIN ADRESSE as ADRESSE4 on MAENGEL.MNGadnrERL = ADRESSE4.ADadnr) LEFT JOIN ADRESSE as ADRESSE5 on MAENGEL.MNGadnr = ADRESSE5.ADadnr " &
                 gSQLwhere

        Else
            ' Same column list and join chain as above, without the GEWbaulos condition on
            ' GEWERKE.
            sSQL = "SELECT " & gSQLlimit & " MAENGEL.*, " &
                 " (SELECT TOP 1 1 from DOK_MNG WHERE MAENGEL.MNGid = DOK_MNG.DMGmngid) as Docs, " &
                 " (SELECT sum(ER.ERzahlbetrag / (100 + ER.ERustfikt) * 100) from ER_VERR LEFT JOIN ER ON ER_VERR.ERWwvnr = ER.ERwvnr and ER_VERR.ERWposnr = ER.ERposnr WHERE MAENGEL.MNGid = ER_VERR.ERWmangelid and ER_VERR.ERWabgerechnet = '0') as REoffen, " &
                 " PROJEKT.PJname, PROJEKT.PJkurzzeichen , PROJEKT.PJbereich, PROJEKT.PJland, " &
                 " GEWERKE.GEWbezeichnung, " &
                 " ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube, ADRESSE4.ADsube as AD4sube, ADRESSE5.ADsube as AD5sube  " &
                 " FROM ((((((MAENGEL LEFT JOIN ADRESSE ON MAENGEL.MNGadnrWV = ADRESSE.ADadnr) LEFT JOIN PROJEKT on MAENGEL.MNGprojektnr = PROJEKT.PJprojektnr) LEFT JOIN GEWERKE on MAENGEL.MNGprojektnr = GEWERKE.GEWprojektnr and MAENGEL.MNGgewgruppe = GEWERKE.GEWgewgruppe and MAENGEL.MNGgewerknr = GEWERKE.GEWgewerknr) LEFT JOIN ADRESSE as ADRESSE2 on MAENGEL.MNGadnrEH = ADRESSE2.ADadnr) LEFT JOIN ADRESSE as ADRESSE3 on MAENGEL.MNGadnr2EH = ADRESSE3.ADadnr) LEFT JOIN ADRESSE as ADRESSE4 on MAENGEL.MNGadnrERL = ADRESSE4.ADadnr) LEFT JOIN ADRESSE as ADRESSE5 on MAENGEL.MNGadnr = ADRESSE5.ADadnr " &
                 gSQLwhere
        End If
        ' Runs on the shared connection syKonstanten.gCnn, which must already be open.
        ' ExecuteReader fails on a closed connection, and that error lands in L0.
        MAcmd = New OleDb.OleDbCommand(sSQL, syKonstanten.gCnn)
        MArs = MAcmd.ExecuteReader
        ' Each Read advances one result row; the loop ends when the reader has no more rows.
        Do While MArs.Read()
            lfdnr = lfdnr + 1
            ' A fresh object per row is needed because the list stores references. Reusing one
            ' instance would make every entry show the last row.
            Maengel = New MAENGEL
            ' CheckDBNull converts each column according to the given type code, so NULL database
            ' values are handled there rather than by a direct cast.
            Maengel.MNGid = CheckDBNull(MArs("MNGid"), enumObjectType.TYPElng)
            Maengel.MNGprojektnr = CheckDBNull(MArs("MNGprojektnr"), enumObjectType.TYPElng)
            Maengel.MNGeinheitennr = CheckDBNull(MArs("MNGeinheitennr"), enumObjectType.TYPEstr)
            Maengel.MNGwvnr = CheckDBNull(MArs("MNGwvnr"), enumObjectType.TYPElng)
            Maengel.MNGadnrWV = CheckDBNull(MArs("MNGadnrWV"), enumObjectType.TYPElng)
            Maengel.MNGadnrEH = CheckDBNull(MArs("MNGadnrEH"), enumObjectType.TYPElng)
            Maengel.MNGadnr2EH = CheckDBNull(MArs("MNGadnr2EH"), enumObjectType.TYPElng)
            Maengel.MNGadnr = CheckDBNull(MArs("MNGadnr"), enumObjectType.TYPElng)
            Maengel.MNGmangelart = CheckDBNull(MArs("MNGmangelart"), enumObjectType.TYPEstr)
            Maengel.MNGbeschreibung = CheckDBNull(MArs("MNGbeschreibung"), enumObjectType.TYPEstr)
            Maengel.MNGkurztext = CheckDBNull(MArs("MNGkurztext"), enumObjectType.TYPEstr)
            Maengel.MNGweiterv = CheckDBNull(MArs("MNGweiterv"), enumObjectType.TYPEstr)
            Maengel.MNGabrechnung = CheckDBNull(MArs("MNGabrechnung"), enumObjectType.TYPEstr)
            Maengel.MNGfestgest_am = CheckDBNull(MArs("MNGfestgest_am"), enumObjectType.TYPEdat)
            Maengel.MNGfestgest_von = CheckDBNull(MArs("MNGfestgest_von"), enumObjectType.TYPEstr)
            Maengel.MNGgemeldet_am = CheckDBNull(MArs("MNGgemeldet_am"), enumObjectType.TYPEdat)
            Maengel.MNGgemeldet_von = CheckDBNull(MArs("MNGgemeldet_von"), enumObjectType.TYPEstr)
            Maengel.MNGabnahmedatum = CheckDBNull(MArs("MNGabnahmedatum"), enumObjectType.TYPEdat)
            Maengel.MNGabnahme_von = CheckDBNull(MArs("MNGabnahme_von"), enumObjectType.TYPEstr)
            Maengel.MNGfaellig = CheckDBNull(MArs("MNGfaellig"), enumObjectType.TYPEdat)
            Maengel.MNGfaellig1 = CheckDBNull(MArs("MNGfaellig1"), enumObjectType.TYPEdat)
            Maengel.MNGerledigt = CheckDBNull(MArs("MNGerledigt"), enumObjectType.TYPEbit)
            Maengel.MNGkurztext = CheckDBNull(MArs("MNGkurztext"), enumObjectType.TYPEstr)
            Maengel.MNGgfnummer = CheckDBNull(MArs("MNGgfnummer"), enumObjectType.TYPElng)
            Maengel.MNGgfnrpos = CheckDBNull(MArs("MNGgfnrpos"), enumObjectType.TYPElng)
            Maengel.MNGzustaendig = CheckDBNull(MArs("MNGzustaendig"), enumObjectType.TYPEstr)
            Maengel.MNGmailto = CheckDBNull(MArs("MNGmailto"), enumObjectType.TYPEstr)
            Maengel.MNGadnrERL = CheckDBNull(MArs("MNGadnrERL"), enumObjectType.TYPElng)
            Maengel.MNGversnr = CheckDBNull(MArs("MNGversnr"), enumObjectType.TYPEstr)
            Maengel.MNGzustbereich = CheckDBNull(MArs("MNGzustbereich"), enumObjectType.TYPEstr)
            Maengel.MNGgutachten = CheckDBNull(MArs("MNGgutachten"), enumObjectType.TYPEbit)
            Maengel.MNGschaden = CheckDBNull(MArs("MNGschaden"), enumObjectType.TYPEdec)
            Maengel.MNGweitere = CheckDBNull(MArs("MNGweitere"), enumObjectType.TYPEstr)
            Maengel.MNGarchiviert = CheckDBNull(MArs("MNGarchiviert"), enumObjectType.TYPEstr)
            Maengel.MNGkdbrief = CheckDBNull(MArs("MNGkdbrief"), enumObjectType.TYPEbit)
            Maengel.MNGweiterl_am = CheckDBNull(MArs("MNGweiterl_am"), enumObjectType.TYPEdat)
            Maengel.MNGweiterl_an = CheckDBNull(MArs("MNGweiterl_an"), enumObjectType.TYPEstr)
            Maengel.MNGlage = CheckDBNull(MArs("MNGlage"), enumObjectType.TYPEstr)
            Maengel.MNGgeschoss = CheckDBNull(MArs("MNGgeschoss"), enumObjectType.TYPEstr)
            Maengel.MNGraum = CheckDBNull(MArs("MNGraum"), enumObjectType.TYPEstr)
            Maengel.MNGarbeiten = CheckDBNull(MArs("MNGarbeiten"), enumObjectType.TYPEstr)
            Maengel.MNGfd1 = CheckDBNull(MArs("MNGfd1"), enumObjectType.TYPEdat)
            Maengel.MNGfd2 = CheckDBNull(MArs("MNGfd2"), enumObjectType.TYPEdat)
            Maengel.MNGfd3 = CheckDBNull(MArs("MNGfd3"), enumObjectType.TYPEdat)
            Maengel.MNGfd4 = CheckDBNull(MArs("MNGfd4"), enumObjectType.TYPEdat)
            Maengel.MNGfd5 = CheckDBNull(MArs("MNGfd5"), enumObjectType.TYPEdat)
            Maengel.MNGfd6 = CheckDBNull(MArs("MNGfd6"), enumObjectType.TYPEdat)
            Maengel.MNGfd7 = CheckDBNull(MArs("MNGfd7"), enumObjectType.TYPEdat)
            Maengel.MNGfd8 = CheckDBNull(MArs("MNGfd8"), enumObjectType.TYPEdat)
            Maengel.MNGfu1 = CheckDBNull(MArs("MNGfu1"), enumObjectType.TYPEstr)
            Maengel.MNGfu2 = CheckDBNull(MArs("MNGfu2"), enumObjectType.TYPEstr)
            Maengel.MNGfu3 = CheckDBNull(MArs("MNGfu3"), enumObjectType.TYPEstr)
            Maengel.MNGfu4 = CheckDBNull(MArs("MNGfu4"), enumObjectType.TYPEstr)
            Maengel.MNGfu5 = CheckDBNull(MArs("MNGfu5"), enumObjectType.TYPEstr)
            Maengel.MNGfu6 = CheckDBNull(MArs("MNGfu6"), enumObjectType.TYPEstr)
            Maengel.MNGfu7 = CheckDBNull(MArs("MNGfu7"), enumObjectType.TYPEstr)
            Maengel.MNGfa7 = CheckDBNull(MArs("MNGfa7"), enumObjectType.TYPEstr)
            Maengel.MNGfu8 = CheckDBNull(MArs("MNGfu8"), enumObjectType.TYPEstr)
            Maengel.MNGfr1 = CheckDBNull(MArs("MNGfr1"), enumObjectType.TYPEdat)
            Maengel.MNGfr2 = CheckDBNull(MArs("MNGfr2"), enumObjectType.TYPEdat)
            Maengel.MNGgwl = CheckDBNull(MArs("MNGgwl"), enumObjectType.TYPEdat)
            Maengel.MNGgewgruppe = CheckDBNull(MArs("MNGgewgruppe"), enumObjectType.TYPEstr)
            Maengel.MNGgewerknr = CheckDBNull(MArs("MNGgewerknr"), enumObjectType.TYPEstr)
            Maengel.MNGformblatt = CheckDBNull(MArs("MNGformblatt"), enumObjectType.TYPElng)
            Maengel.MNGloek = CheckDBNull(MArs("MNGloek"), enumObjectType.TYPEstr)
            Maengel.MNGaeda = CheckDBNull(MArs("MNGaeda"), enumObjectType.TYPEdat)
            Maengel.MNGaeuser = CheckDBNull(MArs("MNGaeuser"), enumObjectType.TYPEstr)
            Maengel.MNGerda = CheckDBNull(MArs("MNGerda"), enumObjectType.TYPEdat)
            Maengel.MNGeruser = CheckDBNull(MArs("MNGeruser"), enumObjectType.TYPEstr)
            Maengel.MNGbesicht = CheckDBNull(MArs("MNGbesicht"), enumObjectType.TYPElng)
            Maengel.MNGvsfall = CheckDBNull(MArs("MNGvsfall"), enumObjectType.TYPElng)
            Maengel.MNGvsdat = CheckDBNull(MArs("MNGvsdat"), enumObjectType.TYPEdat)
            Maengel.MNGvsan = CheckDBNull(MArs("MNGvsan"), enumObjectType.TYPEstr)
            Maengel.MNGvszust = CheckDBNull(MArs("MNGvszust"), enumObjectType.TYPEstr)
            Maengel.MNGvsfreidat = CheckDBNull(MArs("MNGvsfreidat"), enumObjectType.TYPEdat)
            Maengel.MNGvsfreivon = CheckDBNull(MArs("MNGvsfreivon"), enumObjectType.TYPEstr)
            Maengel.MNGvsabger = CheckDBNull(MArs("MNGvsabger"), enumObjectType.TYPElng)
            Maengel.MNGvssbh = CheckDBNull(MArs("MNGvssbh"), enumObjectType.TYPEdec)
            Maengel.MNGvserst = CheckDBNull(MArs("MNGvserst"), enumObjectType.TYPEdec)
            Maengel.MNGvserstam = CheckDBNull(MArs("MNGvserstam"), enumObjectType.TYPEdat)
            Maengel.MNGvstext = CheckDBNull(MArs("MNGvstext"), enumObjectType.TYPEstr)

            ' Suffix mapping from the query aliases: AD1 (MNGadnrWV) to U, AD2 (MNGadnrEH) to K1,
            ' AD3 (MNGadnr2EH) to K2, AD4 (MNGadnrERL) to N, AD5 (MNGadnr) to KO.
            Maengel._ADsubeU = CheckDBNull(MArs("AD1sube"), enumObjectType.TYPEstr)
            Maengel._ADsubeK1 = CheckDBNull(MArs("AD2sube"), enumObjectType.TYPEstr)
            Maengel._ADsubeK2 = CheckDBNull(MArs("AD3sube"), enumObjectType.TYPEstr)
            Maengel._ADsubeN = CheckDBNull(MArs("AD4sube"), enumObjectType.TYPEstr)
            Maengel._ADsubeKO = CheckDBNull(MArs("AD5sube"), enumObjectType.TYPEstr)

            Maengel._PJname = CheckDBNull(MArs("PJname"), enumObjectType.TYPEstr)
            Maengel._PJkurzzeichen = CheckDBNull(MArs("PJkurzzeichen"), enumObjectType.TYPEstr)
            Maengel._PJbereich = CheckDBNull(MArs("PJbereich"), enumObjectType.TYPEstr)
            Maengel._PJland = CheckDBNull(MArs("PJland"), enumObjectType.TYPEstr)
            ' Holds the converted value of the Docs subquery, which is 1 when documents exist and
            ' NULL otherwise.
            Maengel._Docs = CheckDBNull(MArs("Docs"), enumObjectType.TYPElng)

            ' Net open amount from the REoffen subquery, read as a decimal.
            Maengel._REoffen = CheckDBNull(MArs("REoffen"), enumObjectType.TYPEdec)

            Maengel._GEWbezeichnung = CheckDBNull(MArs("GEWbezeichnung"), enumObjectType.TYPEstr)

            ' Keys come only from lfdnr, which is unique within one load, so Add cannot meet a
            ' duplicate key even if the join returns the same MNGid several times.
            lstMAENGEL.Add(lfdnr, Maengel)
        Loop

        ' Closing here and leaving with Exit Sub keeps the normal path from falling into the error
        ' handler below.
        MArs.Close()
        Exit Sub
L0:
        ' MArs is still Nothing if the error came before ExecuteReader, so it is checked before
        ' the IsClosed test.
        If Not MArs Is Nothing AndAlso Not MArs.IsClosed Then MArs.Close()
        ' The error is only shown to the user and not passed on. The caller cannot tell a failed
        ' load from a short result except through Count_MAENGEL.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MAENGEL")
    End Sub

    ''' <summary>
    ''' Looks up the argument against the row-number keys set in Load_MAENGEL_Liste. Returns Nothing
    ''' when that key is absent, and also when the lookup throws.
    ''' </summary>
    Function Get_MAENGEL(ByVal mMNGid As Long) As MAENGEL

        Try
            ' The argument is a Long, matching the type of the stored keys, so the SortedList
            ' comparison between them works.
            Get_MAENGEL = lstMAENGEL(mMNGid)
        Catch
            Get_MAENGEL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reflects the number of rows kept by the most recent Load_MAENGEL_Liste, including a partial
    ''' load that was cut off by an error.
    ''' </summary>
    Public Property Count_MAENGEL() As Long
        Get
            Count_MAENGEL = lstMAENGEL.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

End Class
