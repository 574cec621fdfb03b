' Builds one ZREPORT3 row per project by running a series of aggregate queries on gCnn over TOPS,
' KVERTRAG, KVERTRAG_TOP, KVERTRAG_POS, AR, ZAHLUNG, GEWERKE and PROJEKT_EN, combining the sums in
' memory and inserting the totals, while Delete_ZREPORT3 removes a project's stored row.
' Insert_ZREPORT3 works on gross columns and Insert_ZREPORT3_netto on net columns; both follow the
' same order of steps, read the project number from the ZREPORT3 object they are given and write
' every result into that object rather than into Me. Several totals are built by adding onto the
' object's current values, so each insert expects a freshly created object. A per-trade loop over
' GEWERKEListe, steered by options in Programmoptionen, decides what each trade contributes to
' APR, and the contracts in WVERTRAGListe feed PRsw. Both insert methods report errors in a
' message box and return False.
Imports System.Data.OleDb
Imports System.Math
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT3
    ''' <summary>
    ''' Project key; every query in the three methods filters on it, and it is the first value of
    ''' the inserted row.
    ''' </summary>
    Private mPJprojektnr As Long
    ''' <summary>
    ''' Starts as the unit price sum of non-deleted TOPS rows, then grows by AR rows with
    ''' ARKvertragsnr 0 and by contract type '2' totals; it is the base of ERGP and ERGPproz.
    ''' </summary>
    Private mEEINP As Decimal
    ''' <summary>
    ''' Built in several steps: units outside status '4', status '4' units without a KVERTRAG_TOP
    ''' row, contract unit lines, AR rows without a contract and type '2' contract totals.
    ''' </summary>
    Private mEEINn As Decimal
    ''' <summary>
    ''' KVTmwst sum of type '1' contracts in the gross report; the net report sets it to 0.
    ''' </summary>
    Private mEMWST As Decimal
    ''' <summary>
    ''' KVPpositionsart '1' sum of type '1' contracts, plus the 'M' positions when their combined
    ''' sum is positive.
    ''' </summary>
    Private mEMEP As Decimal
    ''' <summary>
    ''' KVPpositionsart '2' sum, plus the 'M' positions when their combined sum is zero or negative.
    ''' </summary>
    Private mEMIP As Decimal
    ''' <summary>
    ''' EEINn plus EMEP plus EMIP, computed once all additions to EEINn are done.
    ''' </summary>
    Private mEEIN As Decimal
    ''' <summary>
    ''' KVKbrutto or KVKnetto of type '1' contracts, filtered by signature when PARSY7.x3 is 'U',
    ''' plus AR rows without a contract and type '2' totals.
    ''' </summary>
    Private mEKV As Decimal
    Private mEVE As Decimal
    ''' <summary>
    ''' Paid AR amounts of type '1' contracts, paid AR rows without a contract and ZAHLUNG payments
    ''' on type '2' contracts.
    ''' </summary>
    Private mEZA As Decimal
    ''' <summary>
    ''' Total of the GEWka columns, replaced by AKS when that total is 0; subtracted from EEINP to
    ''' give ERGP.
    ''' </summary>
    Private mAVK As Decimal
    Private mAKS As Decimal
    ''' <summary>
    ''' Rebuilt in the trade loop from the column chosen by PARKM1.x2.
    ''' </summary>
    Private mAVS As Decimal
    Private mAVE As Decimal
    ''' <summary>
    ''' Total of the GEWza columns; APR minus AZA gives AOF.
    ''' </summary>
    Private mAZA As Decimal
    Private mAOF As Decimal
    ''' <summary>
    ''' In the gross report the sum of the chosen per-trade tax amounts, scaled by area, usage value
    ''' or PJsollzins; the net report stores 0.
    ''' </summary>
    Private mUST As Decimal
    ''' <summary>
    ''' ERGP and ERGI are result amounts, the proz fields their percentage of EEINP and EEIN, set to
    ''' 0 outside -999..999.
    ''' </summary>
    Private mERGP As Decimal
    Private mERGPproz As Decimal
    Private mERGI As Decimal
    Private mERGIproz As Decimal
    ''' <summary>
    ''' PEbetrag total of the project's non-deleted PROJEKT_EN rows.
    ''' </summary>
    Private mBTENT As Decimal
    Private mBN As String
    ''' <summary>
    ''' Sum of the amount chosen per trade in the loop; APRi sums the GEWps column minus internal
    ''' trades.
    ''' </summary>
    Private mAPR As Decimal
    Private mAPRi As Decimal
    ''' <summary>
    ''' Only the type '2' contract total, assigned rather than added.
    ''' </summary>
    Private mEEINgu As Decimal
    ''' <summary>
    ''' Copy of the first EEINn step, before the later additions.
    ''' </summary>
    Private mEEINnv As Decimal
    Private mGEWintern As String
    Private mUMSintern As Decimal
    Private mERGintern As Decimal
    Private mEEINPnv As Decimal
    Private mEEINiv As Decimal
    Private mEINtop As Decimal
    Private mEINsw As Decimal
    Private mPRtop As Decimal
    Private mPRsw As Decimal
    Private mARS As Decimal

    ''' <summary>
    ''' Removes the stored ZREPORT3 row of the passed object's project, reading PJprojektnr
    ''' late-bound from the Object parameter; the insert methods never delete, so call this first
    ''' when a row for the project may already exist.
    ''' </summary>
    Public Function Delete_ZREPORT3(ByVal mZREPORT3 As Object) As Boolean
        On Error GoTo L0
        Dim mSQL As String
        mSQL = "DELETE FROM ZREPORT3 WHERE " & _
            "PJprojektnr = " & CStr(mZREPORT3.PJprojektnr)

        Dim mCmd As New OleDb.OleDbCommand(mSQL, gCnn)
        ' The command's success is taken from OleCommand and passed on as the result.
        If Not OleCommand(mCmd, "ZREPORT3") Then Return False
        Return True
' Reached only through On Error: shows the error number and text and returns False.
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ZREPORT3")
        Return False
    End Function
    ' Ausgabe Gesamtprognose
    Public Function Insert_ZREPORT3(ByVal rPJ As PROJEKT, ByVal mZREPORT3 As ZREPORT3) As Boolean

        ' Gross variant. Each block runs one aggregate query, reads its single row and assigns or
        ' adds into mZREPORT3; a SQL Sum over no matching rows still returns one row holding NULL,
        ' so HasRows is true and the NULL goes through CheckDBNull before CDec. NFL, NW, NFLU and
        ' NWU are used only for the UST scaling further down.
        Dim NFL As Double
        Dim NW As Double
        Dim NFLU As Double
        Dim NWU As Double
        Dim mSQL As String
        Dim mCmd As OleDbCommand
        Dim mReader As OleDbDataReader

        ' From here on, any runtime error, including a failed query, jumps to L2 and the method
        ' returns False without inserting.
        On Error GoTo L2
        ' First EEINP value: TOPvkpreisbrutto over the project's units whose TOPloek is not '*'.
        mSQL = "SELECT Sum(TOPvkpreisbrutto) as EEINP FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*'"
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = CDec(CheckDBNull(mReader.Item("EEINP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' Units outside TOPehstatus '4': their TOPvkISTbrutto sum starts EEINn and is kept
        ' unchanged in EEINnv, while their TOPvkpreisbrutto sum goes to EEINPnv.
        mSQL = "SELECT Sum(TOPvkISTbrutto) as EEINn, Sum(TOPvkpreisbrutto) as EEINPnv FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*' AND TOPehstatus <> '4'"
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EEINnv = CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EEINPnv = CDec(CheckDBNull(mReader.Item("EEINPnv"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' verkaufte
        mSQL = "SELECT Sum(TOPvkISTbrutto) as EEINn FROM TOPS " & _
        "LEFT JOIN KVERTRAG_TOP on TOPS.TOPprojektnr = KVERTRAG_TOP.KVTprojektnr and TOPS.TOPeinheitennr = KVERTRAG_TOP.KVTeinheitennr " & _
        "WHERE TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*' AND TOPehstatus = '4' AND KVERTRAG_TOP.KVTprojektnr is Null"
        ' The LEFT JOIN with the KVTprojektnr is Null test keeps only status '4' units that have
        ' no KVERTRAG_TOP row, so units tied to a contract are not counted twice; their amounts
        ' come in through the KVTbrutto sum in the next block.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        ' Type '1' contracts joined to their KVERTRAG_TOP lines: KVTbrutto is added to EEINn and
        ' EEINiv, and KVTmwst becomes EMWST. Example: EEINn 500000 from the first two steps plus
        ' KVTbrutto 300000 gives 800000.
        mSQL = "SELECT Sum(KVTmwst) as EMWST, Sum(KVTbrutto) as EEINn FROM KVERTRAG LEFT JOIN KVERTRAG_TOP " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_TOP.KVTvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1'"

        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EMWST = CDec(CheckDBNull(mReader.Item("EMWST"), enumObjectType.TypeCLng))
            mZREPORT3.EEINiv = mZREPORT3.EEINiv + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        ' EINsw takes TOPvkISTbrutto of units with TOPeinheitenart 'SW', regardless of their
        ' status.
        mSQL = "SELECT Sum(TOPvkISTbrutto) as SWbrutto FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPeinheitenart = 'SW' and TOPloek <> '*'"
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EINsw = mZREPORT3.EINsw + CDec(CheckDBNull(mReader.Item("SWbrutto"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' EINtop is taken here, before AR rows without a contract and type '2' totals are added to
        ' EEINn, so those later amounts are not part of it. Example: EEINn 800000 and EINsw 50000
        ' give EINtop 750000.
        mZREPORT3.EINtop = mZREPORT3.EEINn - mZREPORT3.EINsw
        ' eMEP
        mSQL = "SELECT Sum(KVPbrutto) as EMEP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = '1'"

        ' KVPpositionsart '1' positions of type '1' contracts set EMEP; the next block sets EMIP
        ' from '2' positions.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EMEP = CDec(CheckDBNull(mReader.Item("EMEP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' eMIP
        mSQL = "SELECT Sum(KVPbrutto) as EMIP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = '2'"

        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EMIP = CDec(CheckDBNull(mReader.Item("EMIP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' MPP
        mSQL = "SELECT Sum(KVPbrutto) as EMMP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = 'M'"

        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            ' The 'M' positions are booked as one combined amount by its sign: a positive sum
            ' raises EMEP, zero or negative raises EMIP. Example: 800 goes to EMEP, -1200 to EMIP.
            If CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng) > 0 Then
                mZREPORT3.EMEP = mZREPORT3.EMEP + CDec(CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng))
            Else
                mZREPORT3.EMIP = mZREPORT3.EMIP + CDec(CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng))
            End If
        End If
        mReader.Close()
        ' Projektkosten und verrechnete Umsätze
        mSQL = "SELECT Sum(KVKbrutto) as EKV, Sum(KVKbruttoRE) as EVE FROM KVERTRAG " & _
        "WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
         " AND KVKvertragsart = '1' "
        ' With PARSY7.x3 'U' only contracts with KVKunterzeichnet other than 0 count toward EKV
        ' and EVE; any other value takes every type '1' contract.
        If Programmoptionen.PARSY7.x3 = "U" Then
            mSQL = mSQL & " AND KVKunterzeichnet <> 0"
        End If
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EKV = CDec(CheckDBNull(mReader.Item("EKV"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = CDec(CheckDBNull(mReader.Item("EVE"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' bezahlte Zahlungen zur Abrechnung
        mSQL = "SELECT Sum(AR.ARKbezahlt) as EZA FROM AR " & _
        "LEFT JOIN KVERTRAG on AR.ARKvertragsnr = KVERTRAG.KVKvertragsnr " & _
        "WHERE ARKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        "  AND ARKstatus <> '4' AND KVKvertragsart = '1'"

        ' AR rows not in ARKstatus '4' whose contract is of type '1'; the condition on the joined
        ' KVERTRAG column also drops AR rows without a matching contract.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EZA = CDec(CheckDBNull(mReader.Item("EZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' AR Schlußschlußrechnungen noch nicht
        mSQL = "SELECT Sum(AR.ARKbrutto) as ESFb, Sum(AR.ARKbezahlt) as ESFza FROM AR " & _
        "WHERE ARKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        "  AND ARKstatus <> '4' AND ARKvertragsnr = 0"

        ' AR rows with ARKvertragsnr 0 have no contract; their ARKbrutto is added to EEINP, EEINn,
        ' EKV, EVE and ARS, and their ARKbezahlt to EZA.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = mZREPORT3.EEINP + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EKV = mZREPORT3.EKV + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = mZREPORT3.EVE + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EZA = mZREPORT3.EZA + CDec(CheckDBNull(mReader.Item("ESFza"), enumObjectType.TypeCLng))
            mZREPORT3.ARS = mZREPORT3.ARS + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        mSQL = "SELECT Sum(KVERTRAG.KVKbrutto) AS SuGUAuftrag , Sum(KVERTRAG.KVKbruttoRE) AS SuGUAuftragRE FROM KVERTRAG" & _
        " WHERE KVERTRAG.KVKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & " AND KVERTRAG.KVKvertragsart = '2'"

        ' Type '2' contract totals: KVKbrutto raises EEINP, EEINn and EKV and is the whole of
        ' EEINgu, while KVKbruttoRE raises EVE.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = mZREPORT3.EEINP + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EEINgu = CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EKV = mZREPORT3.EKV + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = mZREPORT3.EVE + CDec(CheckDBNull(mReader.Item("SuGUAuftragRE"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        mSQL = "SELECT Sum(ZLGbetrag) AS SuGUAuftragZA FROM ZAHLUNG" & _
        " LEFT JOIN KVERTRAG ON ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr" & _
        " WHERE ZAHLUNG.ZLGprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVERTRAG.KVKvertragsart = '2'"
        ' Payments in ZAHLUNG whose contract is of type '2' are added to EZA; payments without a
        ' matching contract fail the KVKvertragsart test.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EZA = mZREPORT3.EZA + CDec(CheckDBNull(mReader.Item("SuGUAuftragZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' EIN
        mZREPORT3.EEIN = mZREPORT3.EEINn + mZREPORT3.EMEP + mZREPORT3.EMIP
        'AUS
        mSQL = "SELECT Sum(GEWERKE.GEWpr_ust) AS UST, Sum(GEWERKE.GEWka_brutto) AS AVK, Sum(GEWERKE.GEWks_brutto) AS AKS, " & _
        "Sum(GEWERKE.GEWvp_brutto) AS AVS, Sum(GEWERKE.GEWre_brutto) AS AVE, Sum(GEWERKE.GEWza_brutto) AS AZA " & _
        "FROM GEWERKE WHERE GEWERKE.GEWprojektnr = " & CStr(mZREPORT3.PJprojektnr)
        ' EEIN was formed just above from the final EEINn plus EMEP and EMIP, so every addition to
        ' EEINn must stay before that line. This query reads the trade totals; its AVS and UST
        ' values are overwritten further down.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.UST = CDec(CheckDBNull(mReader.Item("UST"), enumObjectType.TypeCLng))
            mZREPORT3.AVK = CDec(CheckDBNull(mReader.Item("AVK"), enumObjectType.TypeCLng))
            mZREPORT3.AKS = CDec(CheckDBNull(mReader.Item("AKS"), enumObjectType.TypeCLng))
            mZREPORT3.AVS = CDec(CheckDBNull(mReader.Item("AVS"), enumObjectType.TypeCLng))
            mZREPORT3.AVE = CDec(CheckDBNull(mReader.Item("AVE"), enumObjectType.TypeCLng))
            mZREPORT3.AZA = CDec(CheckDBNull(mReader.Item("AZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        'Gewerkesliste eingelesen.
        If mZREPORT3.AVK = 0 Then mZREPORT3.AVK = mZREPORT3.AKS

        ' Cleared because the loop below rebuilds these four totals trade by trade; the AVS and
        ' UST just read from the aggregate query are not kept.
        mZREPORT3.AVS = 0
        mZREPORT3.APR = 0
        mZREPORT3.APRi = 0
        mZREPORT3.UST = 0

        Dim i As Long
        Dim rGEW_aktuell As New GEWERKE

        ' GEWks_Netto and GEWks_ust hold the amount chosen for the current trade; in this variant
        ' GEWks_Netto carries gross values. GEWre_Netto is never assigned, so it stays 0 and the
        ' comparisons against it test the sign of GEWre_netto.
        Dim GEWks_Netto As Double
        Dim GEWks_ust As Double
        Dim GEWre_Netto As Double

        Dim mGEWERKEListe As New GEWERKEListe
        ' Loads every trade of the project; the loop reads them by index from 1 to Count_GEWERKE.
        mGEWERKEListe.Load_GEWERKE_Liste("", "WHERE GEWERKE.GEWprojektnr = " & CStr(mZREPORT3.PJprojektnr))

        Dim mWVERTRAGListe As WVERTRAGListe

        ' Each pass picks one amount per trade through a chain of rules in which the last matching
        ' rule wins, then adds it to APR and its tax to UST.
        For i = 1 To mGEWERKEListe.Count_GEWERKE

            rGEW_aktuell = mGEWERKEListe.Get_GEWERKE(i)

            GEWks_Netto = rGEW_aktuell.GEWks_brutto
            GEWks_ust = rGEW_aktuell.GEWks_ust

            ' With PARKM8.x4 'J', a trade with GEWkzvergeben set, a nonzero GEWpr_netto and
            ' _WVvorhanden above 0 starts from its GEWpr values.
            If rGEW_aktuell.GEWkzvergeben = True And rGEW_aktuell.GEWpr_netto <> 0 And Programmoptionen.PARKM8.x4 = "J" And rGEW_aktuell._WVvorhanden > 0 Then
                GEWks_Netto = rGEW_aktuell.GEWpr_brutto
                GEWks_ust = rGEW_aktuell.GEWpr_ust
            End If

            ' For non-negative GEWks_netto a lower GEWpr_netto replaces the value, and any
            ' GEWre_netto of 0 or more then replaces it again with the GEWre values. Example:
            ' GEWks_netto 1000, GEWpr_netto 900 and GEWre_netto 0 end this block with
            ' GEWre_brutto.
            If Not rGEW_aktuell.GEWks_netto < 0 Then

                If rGEW_aktuell.GEWpr_netto < rGEW_aktuell.GEWks_netto Then
                    GEWks_Netto = rGEW_aktuell.GEWpr_brutto
                    GEWks_ust = rGEW_aktuell.GEWpr_ust
                End If

                If rGEW_aktuell.GEWre_netto >= GEWre_Netto Then
                    GEWks_Netto = rGEW_aktuell.GEWre_brutto
                    GEWks_ust = rGEW_aktuell.GEWre_ust
                End If

            End If

            ' Mirror rule for negative GEWks_netto: a GEWpr_netto above it takes over, then any
            ' GEWre_netto of 0 or below.
            If rGEW_aktuell.GEWks_netto < 0 Then

                If rGEW_aktuell.GEWpr_netto > rGEW_aktuell.GEWks_netto Then
                    GEWks_Netto = rGEW_aktuell.GEWpr_brutto
                    GEWks_ust = rGEW_aktuell.GEWpr_ust
                End If

                If rGEW_aktuell.GEWre_netto <= GEWre_Netto Then
                    GEWks_Netto = rGEW_aktuell.GEWre_brutto
                    GEWks_ust = rGEW_aktuell.GEWre_ust
                End If

            End If

            ' GEWkzabgerechnet forces the GEWre values over every rule above.
            If rGEW_aktuell.GEWkzabgerechnet = True Then
                GEWks_Netto = rGEW_aktuell.GEWre_brutto
                GEWks_ust = rGEW_aktuell.GEWre_ust
            End If
            ' Under the same PARKM8.x4 and _WVvorhanden conditions, a GEWkzvergeben trade with
            ' neither GEWvs_netto nor GEWre_netto is set to 0 before the payment comparison.
            If rGEW_aktuell.GEWkzvergeben And rGEW_aktuell.GEWvs_netto = 0 And rGEW_aktuell.GEWre_netto = 0 And Programmoptionen.PARKM8.x4 = "J" And rGEW_aktuell._WVvorhanden > 0 Then
                GEWks_ust = 0
                GEWks_Netto = 0
            End If

            ' Abfrage Programmoptionen.PARKM2.x6 "Zahlungsverkehr an Rechnungsdatum oder Zahlungssummen erstellen"
            If Programmoptionen.PARKM2.x6 = "F" Then

                ' With PARKM2.x6 'F' the GEWfb amounts act as a floor for a non-negative trade: a
                ' chosen value at or below GEWfb_brutto is raised to it. For a negative trade a
                ' value at or above GEWfb_netto is replaced by GEWfb_brutto.
                If Not rGEW_aktuell.GEWks_netto < 0 Then

                    If GEWks_Netto <= rGEW_aktuell.GEWfb_brutto Then
                        GEWks_Netto = rGEW_aktuell.GEWfb_brutto
                        GEWks_ust = rGEW_aktuell.GEWfb_ust
                    End If

                Else

                    If GEWks_Netto >= rGEW_aktuell.GEWfb_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWfb_brutto
                        GEWks_ust = rGEW_aktuell.GEWfb_ust
                    End If

                End If
            Else

                ' Any other PARKM2.x6 value applies the same rule with the GEWza amounts,
                ' comparing against GEWza_netto and assigning GEWza_brutto. Example: chosen 0 and
                ' GEWza_netto 400 give GEWza_brutto.
                If Not rGEW_aktuell.GEWks_netto < 0 Then

                    If GEWks_Netto <= rGEW_aktuell.GEWza_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWza_brutto
                        GEWks_ust = rGEW_aktuell.GEWza_ust
                    End If

                Else

                    If GEWks_Netto >= rGEW_aktuell.GEWza_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWza_brutto
                        GEWks_ust = rGEW_aktuell.GEWza_ust
                    End If

                End If

            End If

            ' A trade still at 0 after these rules takes its GEWre values.
            If GEWks_Netto = 0 Then
                GEWks_Netto = rGEW_aktuell.GEWre_brutto
                GEWks_ust = rGEW_aktuell.GEWre_ust

            End If

            ' PARKM9.z1 = 1 replaces the result of every rule before with GEWpr_bruttoA and
            ' GEWpr_ustA.
            If Programmoptionen.PARKM9.z1 = 1 Then
                GEWks_ust = rGEW_aktuell.GEWpr_ustA
                GEWks_Netto = rGEW_aktuell.GEWpr_bruttoA
            End If

            ' GEWkzprks is checked last, so its GEWka values win over every other rule, including
            ' PARKM9.
            If rGEW_aktuell.GEWkzprks = True Then
                GEWks_ust = rGEW_aktuell.GEWka_ust
                GEWks_Netto = rGEW_aktuell.GEWka_brutto
            End If

            ' APR and UST get the chosen amount and tax, while APRi adds GEWps_brutto for every
            ' trade, whichever amount was chosen.
            mZREPORT3.APR = mZREPORT3.APR + GEWks_Netto
            mZREPORT3.UST = mZREPORT3.UST + GEWks_ust

            mZREPORT3.APRi = mZREPORT3.APRi + rGEW_aktuell.GEWps_brutto

            ' An internal trade moves its chosen amount into UMSintern and takes it back out of
            ' APRi; GEWintern becomes 'J' once any trade is internal. Example: GEWps_brutto 1000
            ' and chosen 400 give APRi +600 and UMSintern +400.
            If rGEW_aktuell.GEWintern = True Then
                mZREPORT3.UMSintern = mZREPORT3.UMSintern + GEWks_Netto
                mZREPORT3.APRi = mZREPORT3.APRi - GEWks_Netto
                mZREPORT3.GEWintern = "J"
            End If

            ' PARKM1.x2 picks the column AVS sums: 'J' GEWvp, 'N' GEWvs, 'A' GEWpr; any other
            ' value leaves AVS at the 0 set before the loop.
            Select Case Programmoptionen.PARKM1.x2

                Case "J"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWvp_brutto
                Case "N"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWvs_brutto
                Case "A"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWpr_brutto

            End Select

        Next i

        'FAK
        ' AOF
        mZREPORT3.AOF = mZREPORT3.APR - mZREPORT3.AZA

        ' Wohnflächen ermitteln
        mSQL = "SELECT Sum(TOPwohnflaeche) as NFL, Sum(TOPnutzwert) as NW FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*'"

        ' NFL and NW are the TOPwohnflaeche and TOPnutzwert totals of all non-deleted units of the
        ' project.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            NFL = CDbl(CheckDBNull(mReader.Item("NFL"), enumObjectType.TypeCLng))
            NW = CDbl(CheckDBNull(mReader.Item("NW"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        mSQL = "SELECT Sum(TOPwohnflaeche) AS NFLU, Sum(TOPnutzwert) AS NWU" & _
        " FROM  (KVERTRAG LEFT JOIN KVERTRAG_TOP ON KVERTRAG.KVKvertragsnr = KVERTRAG_TOP.KVTvertragsnr)" & _
        " LEFT JOIN TOPS ON KVERTRAG_TOP.KVTprojektnr = TOPS.TOPprojektnr AND KVERTRAG_TOP.KVTeinheitennr = TOPS.TOPeinheitennr" & _
        " WHERE KVKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
         " AND KVKvertragsart = '1' AND KVKsteuertyp = '2'"

        ' NFLU and NWU sum the same columns only for units linked through KVERTRAG_TOP to type '1'
        ' contracts with KVKsteuertyp '2'; a unit linked by several such lines is counted once per
        ' line.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            NFLU = CDbl(CheckDBNull(mReader.Item("NFLU"), enumObjectType.TypeCLng))
            NWU = CDbl(CheckDBNull(mReader.Item("NWU"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' With PJsollzins 0 the summed tax is scaled by NWU/NW unless PARIN1.x3 is 'NFL' or NW is
        ' 0, then by NFLU/NFL, and with NFL also 0 it becomes 0; otherwise PJsollzins is used as a
        ' percentage. Results are rounded to 2 places. Example: UST 10000 with NWU 300 and NW 1000
        ' gives 3000; PJsollzins 20 gives 2000.
        If rPJ.PJsollzins = 0 Then
            If Programmoptionen.PARIN1.x3 <> "NFL" And NW <> 0 Then
                mZREPORT3.UST = MathRound(mZREPORT3.UST * NWU / NW, 2)
            Else
                If NFL <> 0 Then
                    mZREPORT3.UST = MathRound(mZREPORT3.UST * NFLU / NFL, 2)
                Else
                    mZREPORT3.UST = 0
                End If
            End If
        Else
            mZREPORT3.UST = MathRound(mZREPORT3.UST * rPJ.PJsollzins / 100, 2)
        End If


        'Nachträge beim Umsatz abziehen für Gesamtprognose zuzüglich Umsatz für Nachtragspositionen an Kunden
        mWVERTRAGListe = New WVERTRAGListe
        ' For each contract of the project, PRsw adds element 2 of the array from
        ' Prognose_berechnen_Nachtrag_SW; the net method takes element 1.
        mWVERTRAGListe.Load_WVERTRAG_Liste("", "WHERE WVprojektnr = " & CStr(rPJ.PJprojektnr))

        For i = 1 To mWVERTRAGListe.Count_WVERTRAG

            Dim Prognose_Nachtrag_array() As Double = Prognose_berechnen_Nachtrag_SW(mWVERTRAGListe.Get_WVERTRAG(i))
            mZREPORT3.PRsw = mZREPORT3.PRsw + Prognose_Nachtrag_array(2)
        Next

        ' PRtop is what remains of APR after PRsw, e.g. APR 900000 and PRsw 60000 give 840000.
        mZREPORT3.PRtop = mZREPORT3.APR - mZREPORT3.PRsw

        ' Ergebnis Projektdefiniert
        mZREPORT3.ERGP = mZREPORT3.EEINP - mZREPORT3.AVK

        ' Ergebnis insgesamt
        mZREPORT3.ERGI = mZREPORT3.EEIN - mZREPORT3.EMWST - mZREPORT3.APR + mZREPORT3.UST

        ' ERGP just above is EEINP minus AVK, and ERGI is EEIN minus EMWST minus APR plus the
        ' scaled UST; ERGintern subtracts UMSintern in place of APR and leaves UST out. Example:
        ' EEIN 1000000, EMWST 150000, APR 700000 and UST 3000 give ERGI 153000.
        mZREPORT3.ERGintern = mZREPORT3.EEIN - mZREPORT3.UMSintern - mZREPORT3.EMWST

        ' A zero base gives 0 instead of dividing; e.g. ERGP 50000 on EEINP 200000 gives 25.
        If mZREPORT3.EEINP <> 0 Then
            mZREPORT3.ERGPproz = mZREPORT3.ERGP / mZREPORT3.EEINP * 100
        Else
            mZREPORT3.ERGPproz = 0
        End If
        ' Percentages outside -999..999 are stored as 0, e.g. ERGP -5000 on EEINP 100 gives -5000
        ' and becomes 0.
        If mZREPORT3.ERGPproz < -999 Or mZREPORT3.ERGPproz > 999 Then
            mZREPORT3.ERGPproz = 0
        End If
        If mZREPORT3.EEIN <> 0 Then
            mZREPORT3.ERGIproz = mZREPORT3.ERGI / mZREPORT3.EEIN * 100
        Else
            mZREPORT3.ERGIproz = 0
        End If
        If mZREPORT3.ERGIproz < -999 Or mZREPORT3.ERGIproz > 999 Then
            mZREPORT3.ERGIproz = 0
        End If

        ' Bautenstand Entwick.
        mSQL = "SELECT Sum(PEbetrag) as BTENT " & _
        " FROM PROJEKT_EN WHERE PEprojektnr = " & _
        CStr(mZREPORT3.PJprojektnr) & " AND PEloek <> '*'"

        ' BTENT sums PEbetrag of the project's PROJEKT_EN rows whose PEloek is not '*'.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.BTENT = CDec(CheckDBNull(mReader.Item("BTENT"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        ' Every value except BN is placed in the statement text between gAZ marks, the numbers
        ' formatted through StrFld; the value order must match the column list, and the single '?'
        ' is BN's slot.
        mSQL = "INSERT INTO ZREPORT3 (" & _
        "PJprojektnr, " & _
        "EEINP, " & _
        "EEINn, " & _
        "EMWST, " & _
        "EMEP, " & _
        "EMIP, " & _
        "EEIN, " & _
        "EKV, " & _
        "EVE, " & _
        "EZA, " & _
        "AVK, " & _
        "AKS, " & _
        "AVS, " & _
        "APR, " & _
        "APRi, " & _
        "AVE, " & _
        "AZA, " & _
        "AOF, " & _
        "UST, " & _
        "ERGP, " & _
        "ERGPproz, " & _
        "ERGI, " & _
        "ERGIproz, " & _
        "BTENT, " & _
        "EEINgu, " & _
        "EEINnv, " & _
        "GEWintern, " & _
        "BN, " & _
        "UMSintern, " & _
        "ERGintern, " & _
        "EINtop, " & _
        "EINsw, " & _
        "PRtop, " & _
        "PRsw, " & _
        "ARS) VALUES (" & _
        gAZ & CStr(mZREPORT3.PJprojektnr) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINn) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMWST) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMEP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMIP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEIN) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EKV) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EVE) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EZA) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVK) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AKS) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVS) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.APR) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.APRi) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVE) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AZA) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AOF) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.UST) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGPproz) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGI) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGIproz) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.BTENT) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINgu) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINnv) & gAZ & ", " & _
        gAZ & mZREPORT3.GEWintern & gAZ & ", " & _
        "?, " & _
        gAZ & StrFld(mZREPORT3.UMSintern) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGintern) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EINtop) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EINsw) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.PRtop) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.PRsw) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ARS) & gAZ & ")"

        Dim mCmd1 As New OleDb.OleDbCommand(mSQL, gCnn)
        ' OleDb binds parameters by position, so the name @BN is not matched and this value fills
        ' the only '?'; a Nothing BN is sent as an empty string.
        mCmd1.Parameters.AddWithValue("@BN", If(mZREPORT3.BN, ""))
        ' True is returned only after OleCommand reports success for the insert.
        If Not OleCommand(mCmd1, "ZREPORT3") Then Return False
        Return True
L2:
        ' Error exit for the whole method: DupKeyError separates a duplicate-key message from any
        ' other error, and both paths show a message box and return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, _
            "Fehler in Insert ZREPORT3")
            Return False

        Else

            MsgBox("Fehler: " & CStr(Err.Number) & " - " & _
            Err.Description, MsgBoxStyle.Critical, _
            "Fehler in Insert ZREPORT3")
            Return False

        End If
    End Function
    ''' <summary>
    ''' Net variant of the same steps: it reads the netto columns, turns AR and ZAHLUNG payments
    ''' into net amounts with the stored tax rate, sets EMWST and UST to 0 and takes element 1 of
    ''' the contract array.
    ''' </summary>
    Public Function Insert_ZREPORT3_netto(ByVal rPJ As PROJEKT, ByVal mZREPORT3 As ZREPORT3) As Boolean
        Dim mSQL As String
        Dim mCmd As OleDbCommand
        Dim mReader As OleDbDataReader

        On Error GoTo L2
        mSQL = "SELECT Sum(TOPvkpreisnetto) as EEINP FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*'"
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = CDec(CheckDBNull(mReader.Item("EEINP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' Same start as the gross method with TOPvkISTnetto and TOPvkpreisnetto; EEINnv keeps the
        ' sum over units outside status '4'.
        mSQL = "SELECT Sum(TOPvkISTnetto) as EEINn, Sum(TOPvkpreisnetto) as EEINPnv FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*' AND TOPehstatus <> '4'"
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EEINnv = CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EEINPnv = CDec(CheckDBNull(mReader.Item("EEINPnv"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' verkaufte
        mSQL = "SELECT Sum(TOPvkISTnetto) as EEINn FROM TOPS " & _
        "LEFT JOIN KVERTRAG_TOP on TOPS.TOPprojektnr = KVERTRAG_TOP.KVTprojektnr and TOPS.TOPeinheitennr = KVERTRAG_TOP.KVTeinheitennr " & _
        "WHERE TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPloek <> '*' AND TOPehstatus = '4' AND KVERTRAG_TOP.KVTprojektnr is Null"
        ' Status '4' units without a KVERTRAG_TOP row, counted by their TOPvkISTnetto.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        mSQL = "SELECT Sum(TOPvkISTnetto) as SWnetto FROM TOPS WHERE " & _
        "TOPprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND TOPeinheitenart = 'SW' and TOPloek <> '*'"
        ' EINsw takes TOPvkISTnetto of the 'SW' units.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EINsw = mZREPORT3.EINsw + CDec(CheckDBNull(mReader.Item("SWnetto"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' Here EINtop is taken before the KVTnetto contract lines are added to EEINn, unlike the
        ' gross method, so it covers only the unit sums.
        mZREPORT3.EINtop = mZREPORT3.EEINn - mZREPORT3.EINsw

        ' eMEP
        mSQL = "SELECT Sum(KVPnetto) as EMEP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = '1'"

        ' EMEP, EMIP and the 'M' positions follow the gross rules with KVPnetto.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EMEP = CDec(CheckDBNull(mReader.Item("EMEP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' eMIP
        mSQL = "SELECT Sum(KVPnetto) as EMIP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = '2'"

        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EMIP = CDec(CheckDBNull(mReader.Item("EMIP"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        ' MPP
        mSQL = "SELECT Sum(KVPnetto) as EMMP FROM KVERTRAG LEFT JOIN KVERTRAG_POS " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1' AND KVPpositionsart = 'M'"

        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            If CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng) > 0 Then
                mZREPORT3.EMEP = mZREPORT3.EMEP + CDec(CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng))
            Else
                mZREPORT3.EMIP = mZREPORT3.EMIP + CDec(CheckDBNull(mReader.Item("EMMP"), enumObjectType.TypeCLng))
            End If
        End If
        mReader.Close()
        ' Projektkosten und verrechnete Umsätze
        mSQL = "SELECT Sum(KVTmwst) as EMWST, Sum(KVTnetto) as EEINn FROM KVERTRAG LEFT JOIN KVERTRAG_TOP " & _
        "on KVERTRAG.KVKvertragsnr = KVERTRAG_TOP.KVTvertragsnr WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVKvertragsart = '1'"

        ' KVTnetto is added to EEINn and EEINiv; EMWST is set to 0, so the EMWST terms in ERGI and
        ' ERGintern subtract nothing in this variant.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
            mZREPORT3.EMWST = 0
            mZREPORT3.EEINiv = mZREPORT3.EEINiv + CDec(CheckDBNull(mReader.Item("EEINn"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        mSQL = "SELECT Sum(KVKnetto) as EKV, Sum(KVKnettoRE) as EVE FROM KVERTRAG " & _
        "WHERE KVKprojektnr  = " & CStr(mZREPORT3.PJprojektnr) & _
         " AND KVKvertragsart = '1' "
        ' Same signature filter as the gross method, on KVKnetto and KVKnettoRE.
        If Programmoptionen.PARSY7.x3 = "U" Then
            mSQL = mSQL & " AND KVKunterzeichnet <> 0"
        End If
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EKV = CDec(CheckDBNull(mReader.Item("EKV"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = CDec(CheckDBNull(mReader.Item("EVE"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        mSQL = "SELECT Sum(AR.ARKbezahlt/(100+AR.ARKmwstproz) *100) as EZA FROM AR " & _
        "LEFT JOIN KVERTRAG on AR.ARKvertragsnr = KVERTRAG.KVKvertragsnr " & _
        "WHERE ARKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        "  AND ARKstatus <> '4' AND KVKvertragsart = '1'"

        ' Each AR row's paid amount is turned into a net amount by dividing by 100 plus
        ' ARKmwstproz and multiplying by 100, e.g. 1200 paid at 20 gives 1000.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EZA = CDec(CheckDBNull(mReader.Item("EZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        mSQL = "SELECT Sum(AR.ARKnetto) as ESFb, Sum(AR.ARKbezahlt/(100+AR.ARKmwstproz)*100) as ESFza FROM AR " & _
        "WHERE ARKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        "  AND ARKstatus <> '4' AND ARKvertragsnr = 0"

        ' AR rows without a contract add ARKnetto and their net paid amount, converted the same
        ' way.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = mZREPORT3.EEINP + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EKV = mZREPORT3.EKV + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = mZREPORT3.EVE + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
            mZREPORT3.EZA = mZREPORT3.EZA + CDec(CheckDBNull(mReader.Item("ESFza"), enumObjectType.TypeCLng))
            mZREPORT3.ARS = mZREPORT3.ARS + CDec(CheckDBNull(mReader.Item("ESFb"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        mSQL = "SELECT Sum(KVERTRAG.KVKnetto) AS SuGUAuftrag, Sum(KVERTRAG.KVKnettoRE) AS SuGUAuftragRE FROM KVERTRAG" & _
        " WHERE KVERTRAG.KVKprojektnr = " & CStr(mZREPORT3.PJprojektnr) & " AND KVERTRAG.KVKvertragsart = '2'"

        ' Type '2' contract totals from KVKnetto and KVKnettoRE, booked as in the gross method.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EEINP = mZREPORT3.EEINP + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EEINn = mZREPORT3.EEINn + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EEINgu = CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EKV = mZREPORT3.EKV + CDec(CheckDBNull(mReader.Item("SuGUAuftrag"), enumObjectType.TypeCLng))
            mZREPORT3.EVE = mZREPORT3.EVE + CDec(CheckDBNull(mReader.Item("SuGUAuftragRE"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        mSQL = "SELECT Sum([ZLGbetrag]/(100+[KVKmwstproz])*100) AS SuGUAuftragZA FROM ZAHLUNG" & _
        " LEFT JOIN KVERTRAG ON ZAHLUNG.ZLGvertragsnr = KVERTRAG.KVKvertragsnr" & _
        " WHERE ZAHLUNG.ZLGprojektnr = " & CStr(mZREPORT3.PJprojektnr) & _
        " AND KVERTRAG.KVKvertragsart = '2'"
        ' ZLGbetrag is converted with the contract's KVKmwstproz in the same way before being
        ' added to EZA.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.EZA = mZREPORT3.EZA + CDec(CheckDBNull(mReader.Item("SuGUAuftragZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        mZREPORT3.EEIN = mZREPORT3.EEINn + mZREPORT3.EMEP + mZREPORT3.EMIP
        'AUS
        mSQL = "SELECT Sum(GEWERKE.GEWpr_ust) AS UST, Sum(GEWERKE.GEWka_netto) AS AVK, Sum(GEWERKE.GEWks_netto) AS AKS, " & _
           "Sum(GEWERKE.GEWvp_netto) AS AVS, Sum(GEWERKE.GEWre_netto) AS AVE, Sum(GEWERKE.GEWza_netto) AS AZA " & _
           "FROM GEWERKE WHERE GEWERKE.GEWprojektnr = " & CStr(mZREPORT3.PJprojektnr)
        ' EEIN was formed just above from the final net EEINn; this query supplies AVK, AKS, AVE
        ' and AZA from the netto trade columns, while its UST value is overwritten with 0 after
        ' the loop.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.UST = CDec(CheckDBNull(mReader.Item("UST"), enumObjectType.TypeCLng))
            mZREPORT3.AVK = CDec(CheckDBNull(mReader.Item("AVK"), enumObjectType.TypeCLng))
            mZREPORT3.AKS = CDec(CheckDBNull(mReader.Item("AKS"), enumObjectType.TypeCLng))
            mZREPORT3.AVS = CDec(CheckDBNull(mReader.Item("AVS"), enumObjectType.TypeCLng))
            mZREPORT3.AVE = CDec(CheckDBNull(mReader.Item("AVE"), enumObjectType.TypeCLng))
            mZREPORT3.AZA = CDec(CheckDBNull(mReader.Item("AZA"), enumObjectType.TypeCLng))
        End If
        mReader.Close()
        'Gewerkesliste eingelesen.
        If mZREPORT3.AVK = 0 Then mZREPORT3.AVK = mZREPORT3.AKS

        ' UST is not cleared here because the net loop never adds to it.
        mZREPORT3.AVS = 0
        mZREPORT3.APR = 0
        mZREPORT3.APRi = 0
        Dim i As Long
        Dim rGEW_aktuell As New GEWERKE

        ' GEWre_Netto is never assigned and stays 0, so the comparisons against it test the sign
        ' of GEWre_netto.
        Dim GEWks_Netto As Double
        Dim GEWre_Netto As Double

        Dim mGEWERKEListe As New GEWERKEListe
        mGEWERKEListe.Load_GEWERKE_Liste("", "WHERE GEWERKE.GEWprojektnr = " & CStr(mZREPORT3.PJprojektnr))

        Dim mWVERTRAGListe As WVERTRAGListe


        ' Same ordered rules as the gross loop, using only netto fields and tracking no tax
        ' amounts.
        For i = 1 To mGEWERKEListe.Count_GEWERKE

            rGEW_aktuell = mGEWERKEListe.Get_GEWERKE(i)

            GEWks_Netto = rGEW_aktuell.GEWks_netto

            If rGEW_aktuell.GEWkzvergeben = True And rGEW_aktuell.GEWpr_netto <> 0 And Programmoptionen.PARKM8.x4 = "J" And rGEW_aktuell._WVvorhanden > 0 Then
                GEWks_Netto = rGEW_aktuell.GEWpr_netto
            End If

            If Not rGEW_aktuell.GEWks_netto < 0 Then

                If rGEW_aktuell.GEWpr_netto < rGEW_aktuell.GEWks_netto Then
                    GEWks_Netto = rGEW_aktuell.GEWpr_netto
                End If

                If rGEW_aktuell.GEWre_netto >= GEWre_Netto Then
                    GEWks_Netto = rGEW_aktuell.GEWre_netto
                End If

            End If

            If rGEW_aktuell.GEWks_netto < 0 Then

                If rGEW_aktuell.GEWpr_netto > rGEW_aktuell.GEWks_netto Then
                    GEWks_Netto = rGEW_aktuell.GEWpr_netto
                End If

                If rGEW_aktuell.GEWre_netto <= GEWre_Netto Then
                    GEWks_Netto = rGEW_aktuell.GEWre_netto
                End If

            End If

            If rGEW_aktuell.GEWkzabgerechnet = True Then
                GEWks_Netto = rGEW_aktuell.GEWre_netto
            End If
            If rGEW_aktuell.GEWkzvergeben And rGEW_aktuell.GEWvs_netto = 0 And rGEW_aktuell.GEWre_netto = 0 And Programmoptionen.PARKM8.x4 = "J" And rGEW_aktuell._WVvorhanden > 0 Then
                GEWks_Netto = 0
            End If

            ' Here the GEWfb and GEWza comparisons use netto values on both sides.
            If Programmoptionen.PARKM2.x6 = "F" Then

                If Not rGEW_aktuell.GEWks_netto < 0 Then

                    If GEWks_Netto <= rGEW_aktuell.GEWfb_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWfb_netto
                    End If

                Else

                    If GEWks_Netto >= rGEW_aktuell.GEWfb_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWfb_netto
                    End If

                End If
            Else

                If Not rGEW_aktuell.GEWks_netto < 0 Then

                    If GEWks_Netto <= rGEW_aktuell.GEWza_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWza_netto
                    End If

                Else

                    If GEWks_Netto >= rGEW_aktuell.GEWza_netto Then
                        GEWks_Netto = rGEW_aktuell.GEWza_netto
                    End If

                End If

            End If

            If GEWks_Netto = 0 Then
                GEWks_Netto = rGEW_aktuell.GEWre_netto

            End If


            ' PARKM9.z1 = 1 takes GEWpr_nettoA; GEWkzprks below still overrides it with
            ' GEWka_netto.
            If Programmoptionen.PARKM9.z1 = 1 Then
                GEWks_Netto = rGEW_aktuell.GEWpr_nettoA
            End If

            If rGEW_aktuell.GEWkzprks = True Then
                GEWks_Netto = rGEW_aktuell.GEWka_netto
            End If

            mZREPORT3.APR = mZREPORT3.APR + GEWks_Netto
            ' APRi adds GEWps_netto per trade; internal trades are taken back out just below.
            mZREPORT3.APRi = mZREPORT3.APRi + rGEW_aktuell.GEWps_netto

            If rGEW_aktuell.GEWintern = True Then
                mZREPORT3.UMSintern = mZREPORT3.UMSintern + GEWks_Netto
                mZREPORT3.APRi = mZREPORT3.APRi - GEWks_Netto
                mZREPORT3.GEWintern = "J"
            End If

            Select Case Programmoptionen.PARKM1.x2

                Case "J"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWvp_netto
                Case "N"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWvs_netto
                Case "A"
                    mZREPORT3.AVS = mZREPORT3.AVS + rGEW_aktuell.GEWpr_netto

            End Select

        Next i

        'FAK
        ' AOF
        mZREPORT3.AOF = mZREPORT3.APR - mZREPORT3.AZA
        ' With EMWST and UST both 0 in this variant, ERGI reduces to EEIN minus APR.
        mZREPORT3.UST = 0

        'Nachträge beim Umsatz abziehen für Gesamtprognose zuzüglich Umsatz für Nachtragspositionen an Kunden
        mWVERTRAGListe = New WVERTRAGListe
        ' Each contract adds element 1 of the returned array to PRsw.
        mWVERTRAGListe.Load_WVERTRAG_Liste("", "WHERE WVprojektnr = " & CStr(rPJ.PJprojektnr))

        For i = 1 To mWVERTRAGListe.Count_WVERTRAG

            Dim Prognose_Nachtrag_array() As Double = Prognose_berechnen_Nachtrag_SW(mWVERTRAGListe.Get_WVERTRAG(i))
            mZREPORT3.PRsw = mZREPORT3.PRsw + Prognose_Nachtrag_array(1)
        Next

        mZREPORT3.PRtop = mZREPORT3.APR - mZREPORT3.PRsw

        ' Ergebnis Projektdefiniert
        mZREPORT3.ERGP = mZREPORT3.EEINP - mZREPORT3.AVK

        ' Ergebnis insgesamt
        mZREPORT3.ERGI = mZREPORT3.EEIN - mZREPORT3.EMWST - mZREPORT3.APR + mZREPORT3.UST

        mZREPORT3.ERGintern = mZREPORT3.EEIN - mZREPORT3.UMSintern - mZREPORT3.EMWST

        If mZREPORT3.EEINP <> 0 Then
            mZREPORT3.ERGPproz = mZREPORT3.ERGP / mZREPORT3.EEINP * 100
        Else
            mZREPORT3.ERGPproz = 0
        End If
        If mZREPORT3.ERGPproz < -999 Or mZREPORT3.ERGPproz > 999 Then
            mZREPORT3.ERGPproz = 0
        End If
        If mZREPORT3.EEIN <> 0 Then
            mZREPORT3.ERGIproz = mZREPORT3.ERGI / mZREPORT3.EEIN * 100
        Else
            mZREPORT3.ERGIproz = 0
        End If
        If mZREPORT3.ERGIproz < -999 Or mZREPORT3.ERGIproz > 999 Then
            mZREPORT3.ERGIproz = 0
        End If

        ' Bautenstand Entwick.
        mSQL = "SELECT Sum(PEbetrag) as BTENT " & _
        " FROM PROJEKT_EN WHERE PEprojektnr = " & _
        CStr(mZREPORT3.PJprojektnr) & " AND PEloek <> '*'"

        ' BTENT does not depend on gross or net and is read as in the gross method.
        mCmd = New OleDbCommand(mSQL, gCnn)
        mReader = mCmd.ExecuteReader
        If mReader.HasRows Then
            mReader.Read()
            mZREPORT3.BTENT = CDec(CheckDBNull(mReader.Item("BTENT"), enumObjectType.TypeCLng))
        End If
        mReader.Close()

        ' Same column list and value order as the gross insert, with BN again bound to the single
        ' '?'.
        mSQL = "INSERT INTO ZREPORT3 (" & _
        "PJprojektnr, " & _
        "EEINP, " & _
        "EEINn, " & _
        "EMWST, " & _
        "EMEP, " & _
        "EMIP, " & _
        "EEIN, " & _
        "EKV, " & _
        "EVE, " & _
        "EZA, " & _
        "AVK, " & _
        "AKS, " & _
        "AVS, " & _
        "APR, " & _
        "APRi, " & _
        "AVE, " & _
        "AZA, " & _
        "AOF, " & _
        "UST, " & _
        "ERGP, " & _
        "ERGPproz, " & _
        "ERGI, " & _
        "ERGIproz, " & _
        "BTENT, " & _
        "EEINgu, " & _
        "EEINnv, " & _
        "GEWintern, " & _
        "BN, " & _
        "UMSintern, " & _
        "ERGintern, " & _
        "EINtop, " & _
        "EINsw, " & _
        "PRtop, " & _
        "PRsw, " & _
        "ARS) VALUES (" & _
         gAZ & CStr(mZREPORT3.PJprojektnr) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINn) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMWST) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMEP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EMIP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEIN) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EKV) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EVE) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EZA) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVK) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AKS) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVS) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.APR) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.APRi) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AVE) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AZA) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.AOF) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.UST) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGP) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGPproz) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGI) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGIproz) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.BTENT) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINgu) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EEINnv) & gAZ & ", " & _
        gAZ & mZREPORT3.GEWintern & gAZ & ", " & _
        "?, " & _
        gAZ & StrFld(mZREPORT3.UMSintern) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ERGintern) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EINtop) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.EINsw) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.PRtop) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.PRsw) & gAZ & ", " & _
        gAZ & StrFld(mZREPORT3.ARS) & gAZ & ")"

        Dim mCmd1 As New OleDb.OleDbCommand(mSQL, gCnn)
        mCmd1.Parameters.AddWithValue("@BN", If(mZREPORT3.BN, ""))
        If Not OleCommand(mCmd1, "ZREPORT3") Then Return False
        Return True
L2:
        ' Same error handling as the gross insert: a duplicate-key message or any other error ends
        ' in a message box and False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, _
            "Fehler in Insert ZREPORT3")
            Return False

        Else

            MsgBox("Fehler: " & CStr(Err.Number) & " - " & _
            Err.Description, MsgBoxStyle.Critical, _
            "Fehler in Insert ZREPORT3")
            Return False

        End If
    End Function
    Public Property PJprojektnr() As Long
        Get
            Return mPJprojektnr
        End Get
        Set(ByVal Value As Long)
            mPJprojektnr = Value
        End Set
    End Property
    Public Property EEINP() As Decimal
        Get
            Return mEEINP
        End Get
        Set(ByVal Value As Decimal)
            mEEINP = Value
        End Set
    End Property
    Public Property EEINn() As Decimal
        Get
            Return mEEINn
        End Get
        Set(ByVal Value As Decimal)
            mEEINn = Value
        End Set
    End Property
    Public Property EMWST() As Decimal
        Get
            Return mEMWST
        End Get
        Set(ByVal Value As Decimal)
            mEMWST = Value
        End Set
    End Property
    Public Property EMEP() As Decimal
        Get
            Return mEMEP
        End Get
        Set(ByVal Value As Decimal)
            mEMEP = Value
        End Set
    End Property
    Public Property EMIP() As Decimal
        Get
            Return mEMIP
        End Get
        Set(ByVal Value As Decimal)
            mEMIP = Value
        End Set
    End Property
    Public Property EEIN() As Decimal
        Get
            Return mEEIN
        End Get
        Set(ByVal Value As Decimal)
            mEEIN = Value
        End Set
    End Property
    Public Property EKV() As Decimal
        Get
            Return mEKV
        End Get
        Set(ByVal Value As Decimal)
            mEKV = Value
        End Set
    End Property
    Public Property EVE() As Decimal
        Get
            Return mEVE
        End Get
        Set(ByVal Value As Decimal)
            mEVE = Value
        End Set
    End Property
    Public Property EZA() As Decimal
        Get
            Return mEZA
        End Get
        Set(ByVal Value As Decimal)
            mEZA = Value
        End Set
    End Property
    Public Property AVK() As Decimal
        Get
            Return mAVK
        End Get
        Set(ByVal Value As Decimal)
            mAVK = Value
        End Set
    End Property
    Public Property AKS() As Decimal
        Get
            Return mAKS
        End Get
        Set(ByVal Value As Decimal)
            mAKS = Value
        End Set
    End Property
    Public Property AVS() As Decimal
        Get
            Return mAVS
        End Get
        Set(ByVal Value As Decimal)
            mAVS = Value
        End Set
    End Property
    Public Property AVE() As Decimal
        Get
            Return mAVE
        End Get
        Set(ByVal Value As Decimal)
            mAVE = Value
        End Set
    End Property
    Public Property AZA() As Decimal
        Get
            Return mAZA
        End Get
        Set(ByVal Value As Decimal)
            mAZA = Value
        End Set
    End Property
    Public Property AOF() As Decimal
        Get
            Return mAOF
        End Get
        Set(ByVal Value As Decimal)
            mAOF = Value
        End Set
    End Property
    Public Property UST() As Decimal
        Get
            Return mUST
        End Get
        Set(ByVal Value As Decimal)
            mUST = Value
        End Set
    End Property
    Public Property ERGP() As Decimal
        Get
            Return mERGP
        End Get
        Set(ByVal Value As Decimal)
            mERGP = Value
        End Set
    End Property
    Public Property ERGPproz() As Decimal
        Get
            Return mERGPproz
        End Get
        Set(ByVal Value As Decimal)
            mERGPproz = Value
        End Set
    End Property
    Public Property ERGI() As Decimal
        Get
            Return mERGI
        End Get
        Set(ByVal Value As Decimal)
            mERGI = Value
        End Set
    End Property
    Public Property ERGIproz() As Decimal
        Get
            Return mERGIproz
        End Get
        Set(ByVal Value As Decimal)
            mERGIproz = Value
        End Set
    End Property
    Public Property BTENT() As Decimal
        Get
            Return mBTENT
        End Get
        Set(ByVal Value As Decimal)
            mBTENT = Value
        End Set
    End Property
    ''' <summary>
    ''' BN is never set by the insert methods; whatever the caller assigned is written through the
    ''' bound parameter.
    ''' </summary>
    Public Property BN() As String
        Get
            Return mBN
        End Get
        Set(ByVal Value As String)
            mBN = Value
        End Set
    End Property
    Public Property APR() As Decimal
        Get
            Return mAPR
        End Get
        Set(ByVal Value As Decimal)
            mAPR = Value
        End Set
    End Property
    Public Property APRi() As Decimal
        Get
            Return mAPRi
        End Get
        Set(ByVal Value As Decimal)
            mAPRi = Value
        End Set
    End Property
    Public Property EEINgu() As Decimal
        Get
            Return mEEINgu
        End Get
        Set(ByVal Value As Decimal)
            mEEINgu = Value
        End Set
    End Property
    Public Property EEINnv() As Decimal
        Get
            Return mEEINnv
        End Get
        Set(ByVal Value As Decimal)
            mEEINnv = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds 'J' when the loop met an internal trade; otherwise the caller's value stays and is
    ''' written between gAZ marks.
    ''' </summary>
    Public Property GEWintern() As String
        Get
            Return mGEWintern
        End Get
        Set(ByVal Value As String)
            mGEWintern = Value
        End Set
    End Property
    ''' <summary>
    ''' The loops add onto this value without clearing it, so a reused object carries its earlier
    ''' total into the next run.
    ''' </summary>
    Public Property UMSintern() As Decimal
        Get
            Return mUMSintern
        End Get
        Set(ByVal Value As Decimal)
            mUMSintern = Value
        End Set
    End Property
    ''' <summary>
    ''' EEIN minus UMSintern minus EMWST, assigned after the trade loop.
    ''' </summary>
    Public Property ERGintern() As Decimal
        Get
            Return mERGintern
        End Get
        Set(ByVal Value As Decimal)
            mERGintern = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigned from the unit price sum of units outside status '4'.
    ''' </summary>
    Public Property EEINPnv() As Decimal
        Get
            Return mEEINPnv
        End Get
        Set(ByVal Value As Decimal)
            mEEINPnv = Value
        End Set
    End Property
    ''' <summary>
    ''' Added onto rather than assigned, so it starts from the object's current value.
    ''' </summary>
    Public Property EEINiv() As Decimal
        Get
            Return mEEINiv
        End Get
        Set(ByVal Value As Decimal)
            mEEINiv = Value
        End Set
    End Property
    ''' <summary>
    ''' EEINn minus EINsw at the moment it is taken; that point lies before different additions in
    ''' the gross and net methods.
    ''' </summary>
    Public Property EINtop() As Decimal
        Get
            Return mEINtop
        End Get
        Set(ByVal Value As Decimal)
            mEINtop = Value
        End Set
    End Property
    ''' <summary>
    ''' Added onto, so a fresh object is needed for a correct sum of the 'SW' units.
    ''' </summary>
    Public Property EINsw() As Decimal
        Get
            Return mEINsw
        End Get
        Set(ByVal Value As Decimal)
            mEINsw = Value
        End Set
    End Property
    ''' <summary>
    ''' APR minus PRsw, taken after the contract loop.
    ''' </summary>
    Public Property PRtop() As Decimal
        Get
            Return mPRtop
        End Get
        Set(ByVal Value As Decimal)
            mPRtop = Value
        End Set
    End Property
    ''' <summary>
    ''' Accumulates one array element per contract of the project, element 2 in the gross method and
    ''' element 1 in the net method.
    ''' </summary>
    Public Property PRsw() As Decimal
        Get
            Return mPRsw
        End Get
        Set(ByVal Value As Decimal)
            mPRsw = Value
        End Set
    End Property
    ''' <summary>
    ''' Added onto from AR rows without a contract: ARKbrutto in the gross method, ARKnetto in the
    ''' net method.
    ''' </summary>
    Public Property ARS() As Decimal
        Get
            Return mARS
        End Get
        Set(ByVal Value As Decimal)
            mARS = Value
        End Set
    End Property


End Class
