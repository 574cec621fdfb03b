' Recalculates contract amounts, rolls pending rent index values into current ones, sums monthly
' payments, rebuilds an address's phone lookup rows, syncs follow-up entries with task items,
' stores an imported file and answers small lookups, all as shared members of A_BO. Every query
' runs on the shared connection gCnn, with numbers or dates concatenated into the SQL text.
' Kaufvertrag_neu_berechnen has a fixed order: it totals the unit rows first, then spreads the
' gross total over the service positions, then fills the special positions -3, -1, -2 and 99, and
' finally updates the contract status. Several methods report exceptions in a message box and
' return False.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen


Partial Public Class A_BO

  ''' <summary>
  ''' Returns False when the contract cannot be read or any step throws, and True after all
  ''' positions and the status are written.
  ''' </summary>
  Public Shared Function Kaufvertrag_neu_berechnen(ByVal nVertragsnr As Long) As Boolean

    Dim nPROJEKT As New PROJEKT
    Dim nKVK As New KVERTRAG
    Dim xKVP As New KVERTRAG_POS
    Dim xTOP_List As New KVERTRAG_TOPListe
    Dim xKVP_List As New KVERTRAG_POSListe
    Try
      Dim lngX As Long
      Dim dblNetto As Double, dblMWST As Double, dblBrutto As Double, dblSumNetto As Double, dblSumBrutto As Double
      Dim dblHonorina As Double
      Dim mSteuer As String, mSteuerkz As String, mSteuertext As String
      Dim xCodeP As CODE_POS

      xCodeP = New CODE_POS
      ' The first lookup's CTPtxt1 becomes the key of the MWST lookup; the second lookup's CTPnum1
      ' is the tax rate used for the broker fee when the tax flag is "x".
      xCodeP = xCodeP.Lade_CODE_POS("*STD", "1")
      xCodeP = xCodeP.Lade_CODE_POS("MWST", xCodeP.CTPtxt1)

      ''1.Lesen Datenobjekt ******
      nKVK = nKVK.Read_KVERTRAG(nVertragsnr)
      If nKVK Is Nothing Then Return False
      nPROJEKT = nPROJEKT.Read_PROJEKT(nKVK.KVKprojektnr)
      ' Used only for the corporate tax position, which adds it to the gross sum.
      Dim dblPauschRG As Double = nKVK.KVKpauschRG

      ''Steuer und Steuertext ******
      mSteuer = LadeCodebezeichnung_2("VERKAUFSSTEUERUNG", nPROJEKT.PJland2, "A")
      ' If the code text is shorter than four characters the exception is swallowed and mSteuerkz
      ' stays Nothing, so the later "x" test is simply False.
      Try
        mSteuerkz = mSteuer.Substring(3, 1)
      Catch
      End Try
      mSteuertext = LadeCodebezeichnung_4("VERKAUFSSTEUERUNG", nPROJEKT.PJland2, "A")

      ''2.neues Datenobjekt anlegen und übertragen
      ''2.1.Summen aus TOP's aufaddieren
      xTOP_List.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & nVertragsnr, False)
      ' List access is 1-based, so the loop runs from 1 to the count; the three sums feed every
      ' position computed below.
      Dim xTmax As Long = xTOP_List.Count_KVERTRAG_TOP
      lngX = 1
      Do While lngX <= xTmax
        dblSumNetto += CType(xTOP_List.Get_KVERTRAG_TOP(lngX).KVTnetto, Double)
        dblMWST += CType(xTOP_List.Get_KVERTRAG_TOP(lngX).KVTmwst, Double)
        dblSumBrutto += CType(xTOP_List.Get_KVERTRAG_TOP(lngX).KVTbrutto, Double)
        lngX += 1
      Loop

      ''---- 1.Durchgang = Verteilung Kaufpreis auf Leistungs-Positionen ----

      xKVP_List.Load_KVERTRAG_POS_Liste("", "WHERE KVPvertragsnr = " & nVertragsnr & " AND KVPpositionsart = 'V' AND KVPposnr > 0 AND KVPposnr <> 99")
      Dim Pmax As Long = xKVP_List.Count_KVERTRAG_POS
      lngX = 1
      Do While lngX <= Pmax
        xKVP = xKVP_List.Get_KVERTRAG_POS(lngX)
        ' Every position except the last gets its percentage of the gross sum, and the last one
        ' takes the remainder, so the positions add up exactly to dblSumBrutto; e.g. 1000.00 at
        ' 33.33% each gives 333.30, 333.30 and 1000 - 666.60 = 333.40. Despite its name, dblNetto
        ' accumulates gross amounts.
        If lngX <> xKVP_List.Count_KVERTRAG_POS Then
          xKVP.KVPbrutto = CType(System.Math.Round(dblSumBrutto * xKVP.KVPanteilproz / 100, 2), Decimal)
          ' VAT is extracted from a gross amount: 120 at 20% gives 120 / 120 * 20 = 20 VAT and 100
          ' net.
          xKVP.KVPmwst = System.Math.Round((xKVP.KVPbrutto / (100 + nKVK.KVKmwstproz)) * nKVK.KVKmwstproz, 2)
          xKVP.KVPnetto = System.Math.Round(xKVP.KVPbrutto - xKVP.KVPmwst, 2)
          dblNetto += CType(xKVP.KVPbrutto, Double)
        Else
          xKVP.KVPbrutto = CType(System.Math.Round(dblSumBrutto - dblNetto, 2), Decimal)
          xKVP.KVPmwst = System.Math.Round((xKVP.KVPbrutto / (100 + nKVK.KVKmwstproz)) * nKVK.KVKmwstproz, 2)
          xKVP.KVPnetto = System.Math.Round(xKVP.KVPbrutto - xKVP.KVPmwst, 2)
        End If
        ''2.3.1.2.VERTRAG_POS speichern - hinzufügen
        xKVP.Update_KVERTRAG_POS(xKVP)
        lngX += 1
      Loop

      ''---- Mäklergebühr ----
      xKVP = xKVP.Read_KVERTRAG_POS(nVertragsnr, -3)
      If xKVP IsNot Nothing Then
        If xKVP.KVPanteilproz <> 0 Then
          xKVP.KVPnetto = CType(System.Math.Round(dblSumNetto * xKVP.KVPanteilproz / 100, 2), Decimal)
          xKVP.KVPmwst = System.Math.Round((xKVP.KVPnetto * nKVK.KVKmwstproz) / 100, 2)
          If mSteuerkz = "x" Then
            xKVP.KVPnetto = CType(System.Math.Round(dblSumBrutto * xKVP.KVPanteilproz / 100, 2), Decimal)
            xKVP.KVPmwst = System.Math.Round((xKVP.KVPnetto * xCodeP.CTPnum1) / 100, 2)
          End If
          xKVP.KVPbrutto = xKVP.KVPnetto + xKVP.KVPmwst
          xKVP.Update_KVERTRAG_POS(xKVP)
        End If
      Else
        ' An empty object is needed because the next Read_KVERTRAG_POS is called as an instance
        ' method on xKVP, which would fail on Nothing.
        xKVP = New KVERTRAG_POS
      End If
      ''---- UVS-Anteil für Projektverantwortlichen ----
      xKVP = xKVP.Read_KVERTRAG_POS(nVertragsnr, -1)
      If xKVP IsNot Nothing Then
        ' The share is split per person: nD is 2 when a second address number is set, otherwise 1.
        Dim nD As Long = IIf(nKVK.KVKadnr2 <> 0, 2, 1)
        If mSteuertext = "2" Then
          ' Adding 0.49 before rounding to whole units pushes most fractional shares up. Example:
          ' net 100000, two persons, option 1.5% gives 750.49, which rounds to 750, times 2 is
          ' 1500. Text code "2" selects the net sum as the base, any other value the gross sum.
          xKVP.KVPbrutto = CDec(System.Math.Round((dblSumNetto / nD * Programmoptionen.PARVK2.z2 / 100) + 0.49, 0) * nD) ''### Anteil UVS
        Else
          xKVP.KVPbrutto = CDec(System.Math.Round((dblSumBrutto / nD * Programmoptionen.PARVK2.z2 / 100) + 0.49, 0) * nD) ''### Anteil UVS
        End If
        xKVP.KVPmwst = CType(0, Decimal)
        xKVP.KVPnetto = xKVP.KVPbrutto
        xKVP.Update_KVERTRAG_POS(xKVP)
      Else
        xKVP = New KVERTRAG_POS
      End If
      '' ---- Körperschaftssteuer ----
      xKVP = xKVP.Read_KVERTRAG_POS(nVertragsnr, -2)
      If xKVP IsNot Nothing Then
        ' Corporate tax is position -2: its percentage of the gross sum plus the flat amount,
        ' rounded to whole units, with no VAT.
        xKVP.KVPbrutto = System.Math.Round(((dblSumBrutto + dblPauschRG) * xKVP.KVPanteilproz / 100), 0)
        xKVP.KVPmwst = CType(0, Decimal)
        xKVP.KVPnetto = xKVP.KVPbrutto
        xKVP.Update_KVERTRAG_POS(xKVP)
      Else
        xKVP = New KVERTRAG_POS
      End If
      '' ---- Makler-USt-Anteil ----
      xKVP = xKVP.Read_KVERTRAG_POS(nVertragsnr, 99)
      If xKVP IsNot Nothing Then
        ' Position 99 only receives the summed unit VAT; its other amounts are left unchanged.
        xKVP.KVPmwst = CType(dblMWST, Decimal)
        xKVP.Update_KVERTRAG_POS(xKVP)
      End If
      ' Runs only after every position has been saved.
      KVERTRAG_UpdateStatus(nVertragsnr)

      Return True

    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.Critical, "Kaufvertrag_neu_berechnen")
      Return False
    End Try

  End Function


  ''' <summary>
  ''' Applies the pending index to a rent contract and returns the same object after saving it.
  ''' </summary>
  Public Shared Function Mietvertrag_indexieren(ByVal nMVK As MVERTRAG) As MVERTRAG

    Dim xTOP_List As New MVERTRAG_TOPListe
    Dim xT As New MVERTRAG_TOP
    ' Totals are rebuilt from zero because the loop adds each unit's new values to them.
    nMVK.MVKnetto = 0
    nMVK.MVKbrutto = 0

    xTOP_List.Load_MVERTRAG_TOP_Liste("", "WHERE MVTvertragsnr = " & nMVK.MVKvertragsnr)
    Dim TOPmax As Long = xTOP_List.Count_MVERTRAG_TOP
    For lngX As Long = 1 To TOPmax
      xT = xTOP_List.Get_MVERTRAG_TOP(lngX)
      ' The pending "A" values become the current ones. The second amounts move only when
      ' MVTbkindex is "J", but the pending second amounts are cleared in every case.
      xT.MVTnetto = xT.MVTnettoA
      xT.MVTmwst = xT.MVTmwstA
      xT.MVTbrutto = xT.MVTbruttoA
      If xT.MVTbkindex = "J" Then
        xT.MVTnetto2 = xT.MVTnetto2A
        xT.MVTmwst2 = xT.MVTmwst2A
        xT.MVTbrutto2 = xT.MVTbrutto2A
      End If
      xT.MVTnettoA = 0
      xT.MVTmwstA = 0
      xT.MVTbruttoA = 0
      xT.MVTnetto2A = 0
      xT.MVTmwst2A = 0
      xT.MVTbrutto2A = 0
      xT.MVTdatum = Nothing
      xT.Update_MVERTRAG_TOP(xT)
      nMVK.MVKnetto += xT.MVTnetto
      nMVK.MVKbrutto += xT.MVTbrutto
      ''' Update TOP.TOPmiete
      Dim xTOP As New TOPS
      ' The unit master record gets the new rent, when it exists.
      xTOP = xTOP.Read_TOPS(xT.MVTprojektnr, xT.MVTeinheitennr, "")
      If xTOP IsNot Nothing Then
        xTOP.TOPmieteN = xT.MVTnetto
        xTOP.TOPmieteMwstP = xT.MVTmwstproz
        xTOP.TOPmieteB = xT.MVTbrutto
        xTOP.Update_TOPS_Mietwerte(xTOP)
      End If
    Next

    ''' Update MVERTRAG Indexanpassung
    nMVK.MVKindexanp1 = nMVK.MVKindexanp2
    nMVK.MVKindexanp2 = Nothing
    nMVK.Update_MVERTRAG_Werte(nMVK)
    ' Cleared after the save so the object no longer counts as modified.
    nMVK._UPDATE = False

    Return nMVK

  End Function

  ''' <summary>
  ''' Sums the payments booked for one contract and month, and returns 0 when no row comes back.
  ''' </summary>
  Public Shared Function Mvertrag_ZA_Summe(ByVal nVertragsnr As Long, ByVal nMonat As Date) As Double

    Dim xSql As String = "SELECT SUM(MVZbetrag) as bezahlt from MVERTRAG_ZA" &
                         " WHERE MVZvertragsnr = " & nVertragsnr &
                         " AND MVZmonat = '" & nMonat.ToShortDateString & "'"
    Dim xCmd As New OleDbCommand(xSql, gCnn)
    Dim xRead As OleDbDataReader, dblBezahlt As Double
    xRead = xCmd.ExecuteReader
    If xRead.HasRows Then
      xRead.Read()
      dblBezahlt = CheckDBNull(xRead("bezahlt"), enumObjectType.DblType)
    End If
    xRead.Close()

    Return dblBezahlt

  End Function

  ''' <summary>
  ''' Rebuilds the phone lookup rows of an address from its phone fields.
  ''' </summary>
  Shared Sub SynchCTIfields(ByVal rAD As ADRESSE, ByVal Art As String)
    ''' nachträglich ergänzt, für Offerte-Import
    Dim xSql As String = "DELETE FROM AD_CI" &
                         " WHERE ACIadnr = " & rAD.ADadnr &
                         " AND ACIart < '001'"
    Dim xCmd As New OleDbCommand(xSql, gCnn)
    OleCommand(xCmd, "AD_CI")

    ' Mode "L" only removes the rows.
    If Art = "L" Then Exit Sub

    '' P = Telefon Privat1 Haupt
    '' F = Fax
    '' M1,M2 = Mobiltelefon 1,2
    If rAD.ADtelp <> "" Then
      Dim neuCI As New AD_CI
      neuCI.ACIadnr = rAD.ADadnr
      neuCI.ACIart = " P "
      neuCI.ACIcti = GetPhoneNumber(rAD.ADtelp)
      ' A field whose converted number is empty produces no row.
      If neuCI.ACIcti <> "" Then neuCI.Insert_AD_CI(neuCI)
    End If

    If rAD.ADtelf <> "" Then
      Dim neuCI As New AD_CI
      neuCI.ACIadnr = rAD.ADadnr
      neuCI.ACIart = " F "
      neuCI.ACIcti = GetPhoneNumber(rAD.ADtelf)
      If neuCI.ACIcti <> "" Then neuCI.Insert_AD_CI(neuCI)
    End If

    If rAD.ADmobil1 <> "" Then
      Dim neuCI As New AD_CI
      neuCI.ACIadnr = rAD.ADadnr
      neuCI.ACIart = " M1"
      neuCI.ACIcti = GetPhoneNumber(rAD.ADmobil1)
      If neuCI.ACIcti <> "" Then neuCI.Insert_AD_CI(neuCI)
    End If

    If rAD.ADmobil2 <> "" Then
      Dim neuCI As New AD_CI
      neuCI.ACIadnr = rAD.ADadnr
      neuCI.ACIart = " M2"
      neuCI.ACIcti = GetPhoneNumber(rAD.ADmobil2)
      If neuCI.ACIcti <> "" Then neuCI.Insert_AD_CI(neuCI)
    End If

  End Sub

  ''' <summary>
  ''' Returns True when a new task was created or an existing entry was handled, and False when
  ''' creation returned no entry id or an exception occurred.
  ''' </summary>
  Shared Function Wiedervorlage_Outlook(ByVal mA As WIEDERVORLAGE, ByVal nModus As String) As Boolean

    ''' 1.Ermitteln Subject + Text
    ''' 2.Aufruf CreateTaskItem()
    ''' 3.Update_WIEDERVORLAGE_OL()
    Dim Eintrag As String, Subject As String, Text As String, fExit As Boolean = False
    Try

      ' A record without an entry id has not been synced yet: the task is created, and its id and
      ' the "*" mark are stored. Without gWVdoppelt the local record is then deleted.
      If mA.TMNentryid = "" Then
        Subject = mA.TMNsubject
        Text = mA.TMNtext
        Eintrag = CreateTaskItem(mA.TMNid, mA.TMNdatum, Subject, Text)
        If Eintrag <> "" Then
          mA.TMNsynch = "*"
          mA.TMNentryid = Eintrag
          mA.Update_WIEDERVORLAGE_OL(mA)
          If Not gWVdoppelt Then mA.Delete_WIEDERVORLAGE_OL(mA)
          fExit = True
        End If
      Else
        ' For records already synced, mode "A" updates the task and mode "L" removes it, and only
        ' when gWVdoppelt is set.
        If nModus = "A" Then ''' nachträglich geändert
          If gWVdoppelt Then
            UpdDelTaskItem(mA, "A")
            mA.TMNsynch = "*"
            mA.Update_WIEDERVORLAGE_OL(mA)
          End If
        End If
        If nModus = "L" Then
          If gWVdoppelt Then UpdDelTaskItem(mA, "L")
        End If
        fExit = True
      End If
      Return fExit

    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.Critical, "Wiedervorlage für Outlook erstellen")
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Copies a chosen or given file into gFilePath and creates or updates its SYSTORE record.
  ''' Returns False on cancel, on a non-PDF file for area "AR" or on a failed save.
  ''' </summary>
  Shared Function Datei_laden(ByVal nProjektnr As Long, ByVal nBereich As String, ByVal nDocNumber As Long, ByVal nDocAblage As String, ByVal nTitel As String, Optional ByVal xFile As String = "") As Boolean

    Dim xDlg As OpenFileDialog, xret As DialogResult, xS As String, xsys As SYSTORE
    Try
loop1:
      If xFile = "" Then
        xDlg = New OpenFileDialog
        If nBereich = "AR" Then xDlg.Filter = "PDF|*.pdf"
        xDlg.Title = "Bitte Datei auswählen"
        xDlg.Multiselect = False
        Trace.WriteLine("Datei laden - OpenFileDialog Start")
        xret = xDlg.ShowDialog
        Trace.WriteLine("Datei laden - OpenFileDialog Ende " & xret & "(1=ok")
        If xret = DialogResult.OK And xDlg.FileName <> "" Then
          xS = xDlg.FileName
          If nBereich = "AR" And Not xS.ToLower.EndsWith(".pdf") Then
            MessageBox.Show("Nur PDF-Dokumente sind unterstützt", "Dokument laden", MessageBoxButtons.OK)
            Return False
          End If
        Else
          Return False
        End If
      Else
        xS = xFile
      End If
      ''' Dateiname extrahieren:
      If Len(nTitel) = 0 Then
        ' Mid is 1-based and LastIndexOf 0-based, so +2 starts right after the last backslash.
        ' "C:\a\Bericht.pdf" gives "Bericht.pdf", then "Bericht". Without a dot the length is -1,
        ' Mid throws, and the title keeps the whole name.
        nTitel = Mid(xS, xS.LastIndexOf("\") + 2)
        Try
          nTitel = Mid(nTitel, 1, nTitel.LastIndexOf("."))
        Catch
        End Try
      End If

      ' A zero document number takes a new id from the "ST" counter, and the storage name is
      ' derived from it when none is given.
      If nDocNumber = 0 Then nDocNumber = GetNewRecordID("ST")
      If Len(nDocAblage) = 0 Then nDocAblage = CreateFileName(nProjektnr, 0, nDocNumber, nBereich, nTitel)
      xsys = New SYSTORE
      xsys = xsys.Read_SYSTORE(nDocNumber)
      If xsys Is Nothing Then
        xsys = New SYSTORE
        xsys.STstoreid = nDocNumber
        xsys.STtitel = nTitel
        xsys.STklasse = "0"
        xsys.STprev = 0
        xsys.STnext = 0
        xsys.STrevision = 0
        xsys.STdatum = Now()
        xsys.STfilesize = 0
        xsys.STfileorig = xS
        xsys.STfilename = nDocAblage
        Dim fi As New System.IO.FileInfo(xS)
        ' Extension includes the leading dot, which is dropped here. A file without an extension
        ' makes Substring throw, and the outer handler returns False.
        xsys.STfiletype = fi.Extension.Substring(1, Len(fi.Extension) - 1)
        xsys.STfilename = xsys.STfilename & fi.Extension
        Try
          FileCopy(xS, gFilePath & xsys.STfilename)
        Catch ex As Exception
          MsgBox(ex.ToString, MsgBoxStyle.Critical, "Vorlagedokument kopieren")
          xFile = ""
          ' A failed copy clears xFile and jumps back, so the file dialog opens again; the number
          ' and storage name set earlier are reused.
          GoTo loop1
        End Try
        If Not xsys.Insert_SYSTORE(xsys) Then Return False
      Else
        Try
          ' An existing record's previous file is deleted before it is replaced; errors from the
          ' deletion are ignored.
          FileDelete(xFilePath(gFilePath & xsys.STfilename))
        Catch
        End Try
        xsys.STtitel = nTitel
        xsys.STdatum = Now()
        xsys.STfileorig = xS
        xsys.STfilename = nDocAblage
        Dim fi As New System.IO.FileInfo(xS)
        xsys.STfiletype = fi.Extension.Substring(1, Len(fi.Extension) - 1)
        xsys.STfilename = xsys.STfilename & fi.Extension
        Try
          FileCopy(xS, gFilePath & xsys.STfilename)
        Catch ex As Exception
          MsgBox(ex.ToString, MsgBoxStyle.Critical, "Vorlagedokument kopieren")
          xFile = ""
          GoTo loop1
        End Try
        If Not xsys.Update_SYSTORE(xsys) Then Return False
      End If
      Return True
    Catch ex As Exception
      MsgBox("Fehler beim Verarbeiten der Datei " & xS & vbCrLf & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Dokument erstellen")
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Finds the customer's most recent project number, with the source chosen by gProjektnrDefault.
  ''' Any mode other than "S" or "G" returns 0.
  ''' </summary>
  Public Shared Function GetLastProjektnr(ByVal nAdnr As Long) As Long

    Dim xProjpar As String = gProjektnrDefault
    Dim xSQL As String
    Dim xCmd As OleDbCommand, xRead As OleDbDataReader
    Dim xProjn As Long
    Select Case xProjpar
      Case "S"
        xSQL = "SELECT TOP 1 TSTprojektnr" &
            " FROM TOP_STATUS" &
            " WHERE TSTadnr = " & nAdnr &
            " ORDER BY TSTaeda DESC"
        xCmd = New OleDb.OleDbCommand(xSQL, gCnn)
        xRead = xCmd.ExecuteReader
        If xRead.HasRows Then
          xRead.Read()
          xProjn = CheckDBNull(xRead("TSTprojektnr"), enumObjectType.LngType)
        End If
        xRead.Close()
        ' In mode "S" the latest case link is only used when the status table yields no project.
        If xProjn = 0 Then
          xSQL = "SELECT TOP 1 GFprojektnr" &
                 " FROM GFALL_VTL LEFT JOIN GFALL on GFALL_VTL.GFVgfnummer = GFALL.GFgfnummer" &
                 " WHERE GFVadnr = " & nAdnr &
                 " ORDER BY GFdatum DESC"
          xCmd = New OleDb.OleDbCommand(xSQL, gCnn)
          xRead = xCmd.ExecuteReader
          If xRead.HasRows Then
            xRead.Read()
            xProjn = CheckDBNull(xRead("GFprojektnr"), enumObjectType.LngType)
          End If
          xRead.Close()
        End If
      Case "G"
        xSQL = "SELECT TOP 1 GFprojektnr" &
          " FROM GFALL_VTL LEFT JOIN GFALL on GFALL_VTL.GFVgfnummer = GFALL.GFgfnummer" &
          " WHERE GFVadnr = " & nAdnr &
          " ORDER BY GFdatum DESC"
        xCmd = New OleDb.OleDbCommand(xSQL, gCnn)
        xRead = xCmd.ExecuteReader
        If xRead.HasRows Then
          xRead.Read()
          xProjn = CheckDBNull(xRead("GFprojektnr"), enumObjectType.LngType)
        End If
        xRead.Close()
    End Select

    Return xProjn

  End Function

  ''' <summary>
  ''' Collects the distinct non-empty user names from both columns over all matching projects; the
  ''' SortedList keeps them ordered by name.
  ''' </summary>
  Shared Function Liste_Freigabebenutzer(ByVal nProjektnr As Long) As SortedList

    Dim xSql As String
    Dim xCmd As OleDbCommand, xRead As OleDbDataReader
    Dim xLst As New SortedList
    Dim xProjn As Long

    xSql = "SELECT PJuserPF1, PJuserPF2 FROM PROJEKT WHERE PJprojektnrDok = " & nProjektnr
    xCmd = New OleDb.OleDbCommand(xSql, gCnn)
    xRead = xCmd.ExecuteReader
    If xRead.HasRows Then
      Do While xRead.Read()
        Dim bez As String = CheckDBNull(xRead("PJuserPF1"), enumObjectType.StrType)
        If bez <> "" And Not xLst.ContainsKey(bez) Then xLst.Add(bez, bez)
        bez = CheckDBNull(xRead("PJuserPF2"), enumObjectType.StrType)
        If bez <> "" And Not xLst.ContainsKey(bez) Then xLst.Add(bez, bez)
      Loop
    End If
    xRead.Close()

    Return xLst

  End Function

  ''' <summary>
  ''' Links fAD to rAD as partner unless fAD has type "F" or is already linked. Exceptions are
  ''' ignored.
  ''' </summary>
  Shared Sub Partner_verknüpfen(ByVal rAD As ADRESSE, ByVal fAD As ADRESSE)
    Try
      If fAD.ADadtype = "F" Then Exit Sub
      If fAD.ADfadnr <> 0 Then Exit Sub
      fAD.ADfadnr = rAD.ADadnr
      ' Codes are mirrored: "P" gives the partner "2" and "2" gives "P". Both tests read rAD, so
      ' the second one cannot undo the first.
      If rAD.ADzuskennz = "P" Then fAD.ADzuskennz = "2"
      If rAD.ADzuskennz = "2" Then fAD.ADzuskennz = "P"
      fAD.Update_ADRESSE(fAD)
    Catch ex As Exception
    End Try
  End Sub
End Class
