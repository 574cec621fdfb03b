Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds the result of one query as GEWERKE objects in memory. Load_GEWERKE_Liste fills the list,
''' and Get_GEWERKE and Count_GEWERKE read from it, so readers see only what the latest load
''' produced.
''' </summary>
Public Class GEWERKEListe
    ''' <summary>
    ''' Keys are the Long row counter 1..n, so the sorted order is the order in which the reader
    ''' returned the rows. Each value is a GEWERKE object.
    ''' </summary>
    Private lstGEWERKE As Collections.SortedList

    Public Sub New()
        lstGEWERKE = New Collections.SortedList
    End Sub

    ''' <summary>
    ''' Runs one SELECT that joins each GEWERKE row to its PROJEKT row and adds four derived
    ''' columns, then copies each row into a new GEWERKE stored under its 1-based position.
    ''' gSQLlimit is pasted right after SELECT and gSQLwhere after the join, so each must be a valid
    ''' SQL fragment or empty. Errors are shown in a message box and are not raised to the caller.
    ''' </summary>
    Public Sub Load_GEWERKE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        ' Starts at 0 and is incremented before each Add, so the first row gets key 1 and the
        ' second gets key 2.
        Dim mICount As Long
        Dim GEWERK As GEWERKE

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        Dim mSQL As String

        ' Clearing first means an empty or failed query never leaves rows from an earlier load
        ' behind.
        lstGEWERKE.Clear()
        ' Any runtime error from here jumps to L0. Rows added before the failure stay in the list.
        On Error GoTo L0

        ' Docs, History and WVvorhanden are 1 when at least one matching row exists in DOK_GEW,
        ' GEWHST or WVERTRAG, and NULL otherwise. History matches a GEWHST row on either of its
        ' two group/number pairs. Unternehmer collects the distinct ADsube values reached through
        ' WVERTRAG and ADRESSE, matching on project, group and number only, sorts them and joins
        ' them with CHAR(10) via FOR XML PATH. STUFF then drops the leading separator, so A and B
        ' become "A", line feed, "B", and no contracts gives NULL.
        mSQL = "SET ANSI_NULLS ON; " &
            "SET QUOTED_IDENTIFIER ON; " &
            "SELECT " & gSQLlimit & " GEWERKE.*, " &
            " (SELECT TOP 1 1 from DOK_GEW WHERE GEWprojektnr = DGWprojektnr AND GEWbaulos = DGWbaulos AND GEWgewgruppe = DGWgewgruppe AND GEWgewerknr = DGWgewerknr) as Docs, " &
            " (SELECT TOP 1 1 from GEWHST WHERE GEWprojektnr = GWHprojektnr AND GEWbaulos = GWHbaulos AND ((GEWgewgruppe = GWHgewgruppe AND GEWgewerknr = GWHgewerknr) or (GEWgewgruppe = GWHgewgruppe2 AND GEWgewerknr = GWHgewerknr2))) as History, " &
            " (SELECT TOP 1 1 from WVERTRAG WHERE GEWprojektnr = WVprojektnr AND GEWbaulos = WVbaulos AND GEWgewgruppe = WVgewgruppe AND GEWgewerknr = WVgewerknr) as WVvorhanden, " &
            " PROJEKT.PJname, PROJEKT.PJland, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, PROJEKT.PJprojektstatus, PROJEKT.PJfertigdat, PROJEKT.PJgrundflaeche, " &
            " PROJEKT.PJbebauteflaeche, PROJEKT.PJgrundflaechenetto, PROJEKT.PJbrugeschfl, PROJEKT.PJbrugeschflUG, " &
            " PROJEKT.PJbaunutzungsziffer, PROJEKT.PJkubatur, PROJEKT.PJbaumassezahl, " &
            " STUFF((SELECT CHAR(10) + v.ADsube " &
            "FROM (SELECT DISTINCT ADsube from WVERTRAG " &
            "LEFT JOIN ADRESSE ON ADadnr = WVadnr " &
            "WHERE WVprojektnr = GEWprojektnr AND WVgewgruppe = GEWgewgruppe AND WVgewerknr  = GEWgewerknr) as v " &
            "ORDER BY v.ADsube " &
            "FOR XML PATH(''), TYPE).value('.', 'nvarchar(max)'), 1, 1, '' ) AS Unternehmer " &
            "FROM GEWERKE " &
            "LEFT JOIN PROJEKT on GEWERKE.GEWprojektnr = PROJEKT.PJprojektnr " &
            gSQLwhere
        ' gCnn is the shared connection. It has to be open before this method runs.
        cmd = New OleDb.OleDbCommand(mSQL, gCnn)
        dr = cmd.ExecuteReader

        ' Each column is converted by CheckDBNull using the enumObjectType that matches the target
        ' property. Reading a column name that is not in the result raises an error, which ends
        ' the load through L0.
        While dr.Read
            mICount += 1

            GEWERK = New GEWERKE
            GEWERK.GEWprojektnr = CheckDBNull(dr("GEWprojektnr"), enumObjectType.TYPElng)
            GEWERK.GEWbaulos = CheckDBNull(dr("GEWbaulos"), enumObjectType.TYPEstr)
            GEWERK.GEWgewgruppe = CheckDBNull(dr("GEWgewgruppe"), enumObjectType.TYPEstr)
            GEWERK.GEWgewerknr = CheckDBNull(dr("GEWgewerknr"), enumObjectType.TYPEstr)
            GEWERK.GEWgwvorlage = CheckDBNull(dr("GEWgwvorlage"), enumObjectType.TYPEstr)
            GEWERK.GEWnummer = CheckDBNull(dr("GEWnummer"), enumObjectType.TYPEstr)
            GEWERK.GEWgewgruppeU = CheckDBNull(dr("GEWgewgruppeU"), enumObjectType.TYPEstr)
            GEWERK.GEWart = CheckDBNull(dr("GEWart"), enumObjectType.TYPEstr)
            GEWERK.GEWbezeichnung = CheckDBNull(dr("GEWbezeichnung"), enumObjectType.TYPEstr)
            GEWERK.GEWwert = CheckDBNull(dr("GEWwert"), enumObjectType.TYPEcur)
            GEWERK.GEWberechnung = CheckDBNull(dr("GEWberechnung"), enumObjectType.TYPEstr)
            GEWERK.GEWustproz = CheckDBNull(dr("GEWustproz"), enumObjectType.TYPEcur)
            GEWERK.GEWka_netto = CheckDBNull(dr("GEWka_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWks_netto = CheckDBNull(dr("GEWks_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWvs_netto = CheckDBNull(dr("GEWvs_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_netto = CheckDBNull(dr("GEWpr_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWre_netto = CheckDBNull(dr("GEWre_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWza_netto = CheckDBNull(dr("GEWza_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWka_ust = CheckDBNull(dr("GEWka_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWks_ust = CheckDBNull(dr("GEWks_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWvs_ust = CheckDBNull(dr("GEWvs_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_ust = CheckDBNull(dr("GEWpr_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWre_ust = CheckDBNull(dr("GEWre_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWza_ust = CheckDBNull(dr("GEWza_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWka_brutto = CheckDBNull(dr("GEWka_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWks_brutto = CheckDBNull(dr("GEWks_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWvs_brutto = CheckDBNull(dr("GEWvs_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_brutto = CheckDBNull(dr("GEWpr_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWre_brutto = CheckDBNull(dr("GEWre_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWza_brutto = CheckDBNull(dr("GEWza_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWbemerkung = CheckDBNull(dr("GEWbemerkung"), enumObjectType.TYPEstr)
            GEWERK.GEWstoreid = CheckDBNull(dr("GEWstoreid"), enumObjectType.TYPElng)
            GEWERK.GEWkostenart = CheckDBNull(dr("GEWkostenart"), enumObjectType.TYPEstr)
            GEWERK.GEWkzvergeben = CheckDBNull(dr("GEWkzvergeben"), enumObjectType.TYPEint)
            GEWERK.GEWkzprks = CheckDBNull(dr("GEWkzprks"), enumObjectType.TYPEint)
            GEWERK.GEWkzabgerechnet = CheckDBNull(dr("GEWkzabgerechnet"), enumObjectType.TYPEint)
            GEWERK.GEWaufschlag = CheckDBNull(dr("GEWaufschlag"), enumObjectType.TYPEcur)
            GEWERK.GEWsolldb = CheckDBNull(dr("GEWsolldb"), enumObjectType.TYPEcur)
            GEWERK.GEWps_netto = CheckDBNull(dr("GEWps_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWps_ust = CheckDBNull(dr("GEWps_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWps_brutto = CheckDBNull(dr("GEWps_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWfstdate = CheckDBNull(dr("GEWfstdate"), enumObjectType.TYPEdat)
            GEWERK.GEWfstproz = CheckDBNull(dr("GEWfstproz"), enumObjectType.TYPEcur)
            GEWERK.GEWvp_netto = CheckDBNull(dr("GEWvp_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWvp_ust = CheckDBNull(dr("GEWvp_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWvp_brutto = CheckDBNull(dr("GEWvp_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWfb_netto = CheckDBNull(dr("GEWfb_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWfb_ust = CheckDBNull(dr("GEWfb_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWfb_brutto = CheckDBNull(dr("GEWfb_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWnt_netto = CheckDBNull(dr("GEWnt_netto"), enumObjectType.TYPEcur)
            GEWERK.GEWnt_ust = CheckDBNull(dr("GEWnt_ust"), enumObjectType.TYPEcur)
            GEWERK.GEWnt_brutto = CheckDBNull(dr("GEWnt_brutto"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_nettoA = CheckDBNull(dr("GEWpr_nettoA"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_ustA = CheckDBNull(dr("GEWpr_ustA"), enumObjectType.TYPEcur)
            GEWERK.GEWpr_bruttoA = CheckDBNull(dr("GEWpr_bruttoA"), enumObjectType.TYPEcur)
            GEWERK.GEWintern = CheckDBNull(dr("GEWintern"), enumObjectType.TYPEint)
            GEWERK.GEWkonto = CheckDBNull(dr("GEWkonto"), enumObjectType.TYPEstr)
            GEWERK.GEWkostSt = CheckDBNull(dr("GEWkostSt"), enumObjectType.TYPEstr)
            GEWERK.GEWkostTr = CheckDBNull(dr("GEWkostTr"), enumObjectType.TYPEstr)
            GEWERK.GEWangebot = CheckDBNull(dr("GEWangebot"), enumObjectType.TYPEint)
            GEWERK.GEWloek = CheckDBNull(dr("GEWloek"), enumObjectType.TYPEstr)
            GEWERK.GEWaeda = CheckDBNull(dr("GEWaeda"), enumObjectType.TYPEdat)
            GEWERK.GEWaeuser = CheckDBNull(dr("GEWaeuser"), enumObjectType.TYPEstr)
            GEWERK.GEWerda = CheckDBNull(dr("GEWerda"), enumObjectType.TYPEdat)
            GEWERK.GEWeruser = CheckDBNull(dr("GEWeruser"), enumObjectType.TYPEstr)

            ' These columns come from the LEFT JOIN. For a GEWERKE row with no matching PROJEKT,
            ' all of them arrive as NULL and go through CheckDBNull like the rest.
            GEWERK._PJname = CheckDBNull(dr("PJname"), enumObjectType.TYPEstr)
            GEWERK._PJland = CheckDBNull(dr("PJland"), enumObjectType.TYPEstr)
            GEWERK._PJkurzzeichen = CheckDBNull(dr("PJkurzzeichen"), enumObjectType.TYPEstr)
            GEWERK._PJbereich = CheckDBNull(dr("PJbereich"), enumObjectType.TYPEstr)
            GEWERK._PJprojektstatus = CheckDBNull(dr("PJprojektstatus"), enumObjectType.TYPEstr)
            GEWERK._PJfertigdat = CheckDBNull(dr("PJfertigdat"), enumObjectType.TYPEdat)
            GEWERK._PJgrundflaeche = CheckDBNull(dr("PJgrundflaeche"), enumObjectType.TYPEcur)
            GEWERK._PJbebauteflaeche = CheckDBNull(dr("PJbebauteflaeche"), enumObjectType.TYPEcur)
            GEWERK._PJgrundflaechenetto = CheckDBNull(dr("PJgrundflaechenetto"), enumObjectType.TYPEcur)
            GEWERK._PJbrugeschfl = CheckDBNull(dr("PJbrugeschfl"), enumObjectType.TYPEcur)
            GEWERK._PJbrugeschflUG = CheckDBNull(dr("PJbrugeschflUG"), enumObjectType.TYPEcur)
            GEWERK._PJbaunutzungsziffer = CheckDBNull(dr("PJbaunutzungsziffer"), enumObjectType.TYPEcur)
            GEWERK._PJbaumassezahl = CheckDBNull(dr("PJbaumassezahl"), enumObjectType.TYPEcur)
            GEWERK._PJkubatur = CheckDBNull(dr("PJkubatur"), enumObjectType.TYPEcur)

            ' The three existence flags are read as Long. They are NULL in the row whenever no
            ' dependent record matched.
            GEWERK._Docs = CheckDBNull(dr("Docs"), enumObjectType.TYPElng)
            GEWERK._History = CheckDBNull(dr("History"), enumObjectType.TYPElng)
            GEWERK._WVvorhanden = CheckDBNull(dr("WVvorhanden"), enumObjectType.TYPElng)
            GEWERK._Unternehmer = CheckDBNull(dr("Unternehmer"), enumObjectType.TYPEstr)

            ' The key is the load position, not a database key, so callers of Get_GEWERKE must
            ' pass this position.
            lstGEWERKE.Add(mICount, GEWERK)
        End While
        ' The reader is closed before the next command is executed on the same connection.
        dr.Close()

        ' Turns QUOTED_IDENTIFIER off again on the shared connection once the rows have been read.
        ' The batch above switched it on.
        mSQL = "SET QUOTED_IDENTIFIER OFF"
        cmd = New OleDb.OleDbCommand(mSQL, gCnn)
        cmd.ExecuteNonQuery()

        ' Leaves before the label so the normal path never runs the error handler.
        Exit Sub

L0:
        ' dr can still be open when the error happened while reading. Closing it here frees the
        ' connection for later commands.
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_GEWERKE")
    End Sub

    ''' <summary>
    ''' Looks up a GEWERKE by the 1-based load position used as the key in Load_GEWERKE_Liste,
    ''' whatever the parameter name says. A position not in the list, or any exception during the
    ''' lookup, returns Nothing.
    ''' </summary>
    Public Function Get_GEWERKE(ByVal mGEWprojektnr As Long) As GEWERKE
        Dim mGEWERK As GEWERKE
        Try
            mGEWERK = lstGEWERKE(mGEWprojektnr)
        Catch ex As Exception
            mGEWERK = Nothing
        End Try
        Return mGEWERK
    End Function

    ''' <summary>
    ''' Reports how many rows the last load stored. Assigning a value has no effect.
    ''' </summary>
    Public Property Count_GEWERKE() As Long
        Get
            Return lstGEWERKE.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
