' Shared A_BO helpers that read and write project, contract and invoice rows over the shared OleDb
' connection gCnn. One helper lists the interested parties of a unit, and others total the
' retentions when a work contract is closed, reduce the due retention on payment, switch
' rental-contract unit statuses and link a business case to a contract. The key helpers each read
' the highest existing value with TOP 1 … ORDER BY … DESC and add a step, falling back to a start
' value when no row matches. Errors jump to an On Error label, show a message box and leave the
' function with whatever its result holds at that point.
Imports System.Data.SqlClient
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports Infragistics.Win
Imports Infragistics.Win.Misc

Partial Public Class A_BO

#Region "Update/Delete von TOPS + TOP_STATUS"
    ''' <summary>
    ''' Returns the SUBE values of up to two addresses linked to TOP_STATUS rows of the given
    ''' project, unit and sales status, separated by a line break, and marks that more exist when a
    ''' third row is read; for rows A, B, C, D the result is "A" &amp; vbCrLf &amp; "B
    ''' ...weitere...", and with no rows the string stays Nothing.
    ''' </summary>
    Public Shared Function TOPS_ReadInteressent(xProjektnr As Long, xEinheitennr As String, xStatus As String) As String
        Dim Counter As Integer
        Dim AdrSube As String
        Dim myReader1 As OleDb.OleDbDataReader
        Dim commandDB1 As New OleDb.OleDbCommand

        On Error GoTo Err_

        ' OleDb binds ? placeholders by position, so the unit parameter must be added before the
        ' status parameter; the project number is a Long and is written into the text directly.
        commandDB1.CommandText = "SELECT ADsube as SUBE " & " FROM TOP_STATUS LEFT JOIN ADRESSE on TOP_STATUS.TSTadnr = ADRESSE.ADadnr " & " WHERE TSTprojektnr = " & xProjektnr & " AND TSTeinheitennr = ? AND TSTvkstatus = ?"
        ' A Nothing unit or status is sent as an empty string, so it matches rows with an empty
        ' value.
        commandDB1.Parameters.AddWithValue("@Einheitennr", If(xEinheitennr, ""))
        commandDB1.Parameters.AddWithValue("@Status", If(xStatus, ""))
        commandDB1.Connection = gCnn

        myReader1 = commandDB1.ExecuteReader()

        ' Counter stops the loop after the third row, so at most two names plus the marker are
        ' built however many rows match.
        Do While myReader1.Read() And Counter < 3
            Counter += 1
            If Counter = 1 Then
                AdrSube = myReader1.Item("SUBE")
            End If
            If Counter = 2 Then
                AdrSube = AdrSube & vbCrLf & myReader1.Item("SUBE")
            End If
            If Counter = 3 Then
                AdrSube = AdrSube & "  ...weitere..."
            End If
        Loop
        myReader1.Close()

        Return AdrSube

Err_:
        ' The reader is closed here as well because the error may occur while it is still open;
        ' the function then ends without a return value.
        If myReader1 IsNot Nothing AndAlso Not myReader1.IsClosed Then myReader1.Close()
        Dim rCerr As String = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in TOPS_ReadInteressent")

    End Function

#End Region

#Region "Sicherungseinbehalte abrechnen"
    ''' <summary>
    ''' Closes a work contract and stores its due liability retention and other retentions, taken
    ''' from the last SR invoice that Load_ER_Liste returned for the contract. Each retention amount
    ''' is converted to gross with that invoice's VAT rate, sign-flipped and rounded to 2 places;
    ''' for EREbetrag -1000 and ERustproz 20 this gives 1200. Without an SR invoice both totals stay
    ''' 0 and are still written. Returns False when the update or any step fails.
    ''' </summary>
    Public Shared Function WVERTRAG_abgerechnet(xWVnr As Long) As Boolean

        Dim nFälliger_Haftrücklass As Double
        Dim nEinbehalt As Double
        Dim ERListe As ERListe
        Dim EListe As ER_EINBEHALTEListe
        Dim E As ER_EINBEHALTE
        Dim E1 As ER
        Dim commandDB As OleDb.OleDbCommand
        Dim cSQL As String
        Dim cPGM As String

        On Error GoTo Err_

        nFälliger_Haftrücklass = 0

        ERListe = New ERListe
        E1 = New ER
        EListe = New ER_EINBEHALTEListe
        E = New ER_EINBEHALTE

        ERListe.Load_ER_Liste("", "WHERE ERrechnungsart = 'SR' AND ERwvnr = " & xWVnr, False)

        If ERListe.Count_ER > 0 Then
            ' Get_ER is indexed from 1, so Count_ER addresses the last entry of the loaded list.
            E1 = ERListe.Get_ER(ERListe.Count_ER)
            EListe.Load_ER_EINBEHALTE_Liste("", "WHERE EREabzugsart = 'H' AND EREwvnr = " & E1.ERwvnr & " AND EREposnr = " & E1.ERposnr)
            ' Liability retentions ('H') are only counted when option PARKM6.x6 is not "N", at
            ' least one exists and the first one has a nonzero amount.
            If Programmoptionen.PARKM6.x6 <> "N" And EListe.Count_ER_EINBEHALTE > 0 Then
                If EListe.Get_ER_EINBEHALTE(1).EREbetrag <> 0 Then
                    ' Answering No leaves the due liability retention at 0, so the contract is
                    ' closed without it.
                    If (MessageBox.Show("Wurde der Haftrücklass einbehalten ?", "Werkvertrag abschließen", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes) Then
                        For y As Long = 1 To EListe.Count_ER_EINBEHALTE
                            E = EListe.Get_ER_EINBEHALTE(y)
                            nFälliger_Haftrücklass = nFälliger_Haftrücklass + MathRound(E.EREbetrag * (1 + (E1.ERustproz / 100)) * -1, 2)
                        Next
                    End If
                End If
            End If
            ' The same list object is reloaded for the other retentions ('E'); nEinbehalt starts
            ' at the default 0 and is summed the same way.
            EListe.Load_ER_EINBEHALTE_Liste("", "WHERE EREabzugsart = 'E' AND EREwvnr = " & E1.ERwvnr & " AND EREposnr = " & E1.ERposnr)
            If EListe.Count_ER_EINBEHALTE > 0 Then
                For y As Long = 1 To EListe.Count_ER_EINBEHALTE
                    E = EListe.Get_ER_EINBEHALTE(y)
                    nEinbehalt = nEinbehalt + MathRound(E.EREbetrag * (1 + (E1.ERustproz / 100)) * -1, 2)
                Next
            End If
        End If

        ' The status '*' marks the contract as closed, WVhaftrlbez is cleared so the liability
        ' retention counts as unpaid, and the change date and Windows user are stamped.
        cSQL = "UPDATE WVERTRAG set WVstatus = '*', WVhaftrl = " & gAZ & StrFld(nFälliger_Haftrücklass) & gAZ & ", WVhaftrlbez = '', WVeinbehalte = " & gAZ & StrFld(nEinbehalt) & gAZ & ", WVaeda = " & gAZ & Now() & gAZ & ", WVaeuser = " & gAZ & gWinUser & gAZ & " WHERE WVwvnr = " & xWVnr

        commandDB = New OleDb.OleDbCommand(cSQL, gCnn)

        cPGM = "WVERTRAG"

        If OleCommand(commandDB, cPGM) = False Then Return False

        Return True

Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in WVERTRAG_Update_WVstatus")
        Return False

    End Function
    ''' <summary>
    ''' Books a payment against the due liability retention of a work contract: the invoice at the
    ''' given contract and position is read, and False is returned if it does not exist. The
    ''' retention is reduced by ERzahlbetrag when that is positive and the invoice is not reverse
    ''' charge ("J"), otherwise by ERbrutto. With WVhaftrl 1200, a payment of 500 leaves 700; a
    ''' payment of 1500 gives -300, which is clamped to 0 and sets WVhaftrlbez to "J".
    ''' </summary>
    Public Shared Function WVERTRAG_Haftrl_bezahlt(xWVnr As Long, xPosnr As Long) As Boolean

        Dim E As ER
        Dim W As WVERTRAG
        Dim commandDB As OleDb.OleDbCommand
        Dim cSQL As String
        Dim cPGM As String

        On Error GoTo Err_

        E = New ER

        E = E.Read_ER(xWVnr, xPosnr)
        If E Is Nothing Then Return False
        W = New WVERTRAG
        W = W.Read_WVERTRAG(xWVnr)

        ' Fälligen Haftrücklass reduzieren + evt. Haftrlbez kennzeichnen:
        If E.ERzahlbetrag > 0 And E.ERrevCharge <> "J" Then
            W.WVhaftrl = W.WVhaftrl - E.ERzahlbetrag
        Else
            W.WVhaftrl = W.WVhaftrl - E.ERbrutto
        End If
        If W.WVhaftrl < 0 Then W.WVhaftrl = 0
        If W.WVhaftrl = 0 Then W.WVhaftrlbez = "J"

        ' WVhaftrlbez is written back as read unless the clamp above set it, so a partial payment
        ' keeps the existing flag.
        cSQL = "UPDATE WVERTRAG set WVstatus = '*' , WVhaftrl = " & gAZ & StrFld(W.WVhaftrl) & gAZ & ", WVhaftrlbez = " & gAZ & W.WVhaftrlbez & gAZ & ", WVaeda = " & gAZ & Now() & gAZ & ", WVaeuser = " & gAZ & gWinUser & gAZ & " WHERE WVwvnr = " & xWVnr

        commandDB = New OleDb.OleDbCommand(cSQL, gCnn)

        cPGM = "WVERTRAG"

        If OleCommand(commandDB, cPGM) = False Then Return False

        Return True

Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in WVERTRAG_Update_WVstatus")
        Return False

    End Function
#End Region
#Region "Mietvertrag"
    ''' <summary>
    ''' Switches all units of a rental contract between sales status '6' and '7'. For "1" the units
    ''' move from '6' to '7', TOPehstatus2 is cleared and MVERTRAG_TOP gets status '1'; any other
    ''' value moves them back from '7' to '6', sets TOPehstatus2 to '6' and MVERTRAG_TOP status to
    ''' '0'. Returns True without checking the RunSQL results.
    ''' </summary>
    Public Shared Function MVERTRAG_UpdateStatus(xVertragsnr As Long, xStatus As String) As Boolean
        If xStatus = "1" Then

            ' TOPS must be updated before TOP_STATUS because this join selects by the old status;
            ' after the next statement no rows would match.
            RunSQL("UPDATE TOPS set TOPehstatus2 ='' from TOP_STATUS left join TOPS on TOP_STATUS.TSTprojektnr = TOPS.TOPprojektnr and TOP_STATUS.TSTeinheitennr = TOPS.TOPeinheitennr where TSTvertragsnr = " & xVertragsnr & "and TSTvkstatus = '6'", "TOP_STATUS")
            RunSQL("UPDATE TOP_STATUS set TSTvkstatus ='7' where TSTvertragsnr = " & xVertragsnr & "and TSTvkstatus = '6'", "TOP_STATUS")
            RunSQL("UPDATE MVERTRAG_TOP set MVTstatus ='1' where MVTvertragsnr = " & xVertragsnr, "MVERTRAG_TOP")

        Else

            ' Same order for the reverse direction: TOPS first, while TOP_STATUS still holds '7'.
            RunSQL("UPDATE TOPS set TOPehstatus2 ='6' from TOP_STATUS left join TOPS on TOP_STATUS.TSTprojektnr = TOPS.TOPprojektnr and TOP_STATUS.TSTeinheitennr = TOPS.TOPeinheitennr where TSTvertragsnr = " & xVertragsnr & "and TSTvkstatus = '7'", "TOP_STATUS")
            RunSQL("UPDATE TOP_STATUS set TSTvkstatus ='6' where TSTvertragsnr = " & xVertragsnr & "and TSTvkstatus = '7'", "TOP_STATUS")
            RunSQL("UPDATE MVERTRAG_TOP set MVTstatus ='0' where MVTvertragsnr = " & xVertragsnr, "MVERTRAG_TOP")


        End If

        Return True

    End Function
#End Region
#Region "Geschäftsfall aktullisieren"
    ''' <summary>
    ''' Stores the contract number and template number on the business case with the given number;
    ''' the values are Longs written straight into the SQL text.
    ''' </summary>
    Public Shared Sub GFALL_UPDATE_kvertragsnr(nGFnummer As Long, nVertragsnr As Long, nVorlagenr As Long)

        RunSQL("UPDATE GFALL set GFkvertragsnr = " & nVertragsnr & ", GFgfvorlagenr = " & nVorlagenr & " WHERE GFgfnummer = " & nGFnummer, "GFALL")

    End Sub

#End Region

#Region "SQL zur Ermittlung von neuen Primarykey-Nummern"
    ''' <summary>
    ''' Next ADFpos for an address and field: highest existing position plus 1, or 1 when none
    ''' exists; for positions 1, 2, 5 the result is 6, so gaps are not refilled.
    ''' </summary>
    Public Shared Function ADF_GetPosnr(xAdnr As Long, xFldnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 ADFpos FROM AD_FLD " & "WHERE ADFadnr = " & xAdnr & " AND ADFnr = " & xFldnr & " ORDER BY ADFpos DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        ' The result of Read is not used; HasRows tells whether the query returned a row, and only
        ' then is the column read.
        myReader.Read()

        If myReader.HasRows Then
            ADF_GetPosnr = myReader.Item("ADFpos") + 1
        Else
            ADF_GetPosnr = 1
        End If

        myReader.Close()

        ' Exit Function keeps the normal path out of the error handler below.
        Exit Function

' When the query fails the function result has not been assigned, so the caller receives 0.
Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ADF_GetPosnr")

    End Function

    ''' <summary>
    ''' Next text position of an invoice: highest ARTarechnungspos for the invoice number plus 1, or
    ''' 1 for an invoice without text rows.
    ''' </summary>
    Public Shared Function ART_GetPosnr(xRechnungsnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 ARTarechnungspos FROM AR_TXT " & "WHERE ARTarechnungsnr = " & xRechnungsnr & " ORDER BY ARTarechnungspos DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            ART_GetPosnr = myReader.Item("ARTarechnungspos") + 1
        Else
            ART_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ART_GetPosnr")

    End Function
    ''' <summary>
    ''' Next running number of DOKVL within a project: highest DVLlfdnr plus 1, or 1 for a project
    ''' without rows.
    ''' </summary>
    Public Shared Function DVL_GetPosnr(nProjekt As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT TOP 1 DVLlfdnr FROM DOKVL where DVLprojektnr = " & nProjekt & " ORDER BY DVLlfdnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            DVL_GetPosnr = myReader.Item("DVLlfdnr") + 1
        Else
            DVL_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in FLD_GetPosnr")

    End Function
    ''' <summary>
    ''' Next invoice position within a work contract, max ERposnr plus 1 or 1 when the contract has
    ''' none; for contract number 0 the value comes from GetNewRecordID("ER") instead of the table.
    ''' </summary>
    Public Shared Function ER_GetPosnr(xVertragsnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        If xVertragsnr <> 0 Then

            commandDB.CommandText = "SELECT " & "TOP 1 ERposnr FROM ER " & "WHERE ERwvnr = " & xVertragsnr & " ORDER BY ERposnr DESC"
            commandDB.Connection = gCnn

            myReader = commandDB.ExecuteReader()

            myReader.Read()

            If myReader.HasRows Then
                ER_GetPosnr = myReader.Item("ERposnr") + 1
            Else
                ER_GetPosnr = 1
            End If

            myReader.Close()

        Else

            ER_GetPosnr = GetNewRecordID("ER")

        End If

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ER_GetPosnr")

    End Function

    ''' <summary>
    ''' Next retention number of one invoice position: highest EREeanr for contract and position
    ''' plus 1, or 1.
    ''' </summary>
    Public Shared Function ERE_GetPosnr(xVertragsnr As Long, xPosnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 EREeanr FROM ER_EINBEHALTE " & "WHERE EREwvnr = " & xVertragsnr & " AND EREposnr = " & xPosnr & " ORDER BY EREeanr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            ERE_GetPosnr = myReader.Item("EREeanr") + 1
        Else
            ERE_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ERE_GetPosnr")

    End Function
    ''' <summary>
    ''' Next project number over the whole PROJEKT table; the value passes CheckDBNull as a string
    ''' and the + 1 then converts it to a number, so "41" gives 42.
    ''' </summary>
    Public Shared Function PJ_GetProjektnr() As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 PJprojektnr FROM PROJEKT " & "ORDER BY PJprojektnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            PJ_GetProjektnr = CheckDBNull(myReader.Item("PJprojektnr"), enumObjectType.StrType) + 1
        Else
            PJ_GetProjektnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ER_GetProjektlfd")

    End Function
    ''' <summary>
    ''' Same query as ERE_GetPosnr but numbered in steps of 10 starting at 10; with a highest
    ''' EREeanr of 30 the result is 40.
    ''' </summary>
    Public Shared Function ER_EINBEHALTE_POS_GetPosnr(xVertragsnr As Long, xPosnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 EREeanr FROM ER_EINBEHALTE " & "WHERE EREwvnr = " & xVertragsnr & " AND EREposnr = " & xPosnr & " ORDER BY EREeanr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            ER_EINBEHALTE_POS_GetPosnr = myReader.Item("EREeanr") + 10
        Else
            ER_EINBEHALTE_POS_GetPosnr = 10
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in ER_EINBEHALTE_POS_GetPosnr")

    End Function
    ''' <summary>
    ''' Next position in a retention template, in steps of 10 starting at 10; the template number is
    ''' a string and goes in as a parameter, with Nothing sent as an empty string.
    ''' </summary>
    Public Shared Function EINBEHALTE_POS_GetPosnr(xVorlagenr As String) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 EAPeanr FROM EINBEHALTE_POS " & "WHERE EAPeavorlagenr = ? ORDER BY EAPeanr DESC"
        commandDB.Parameters.AddWithValue("@Vorlagenr", If(xVorlagenr, ""))
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            EINBEHALTE_POS_GetPosnr = myReader.Item("EAPeanr") + 10
        Else
            EINBEHALTE_POS_GetPosnr = 10
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in EINBEHALTE_POS_GetPosnr")

    End Function
    ''' <summary>
    ''' Next field number over the whole FLDREF table: highest FLDnr plus 1, or 1 for an empty
    ''' table.
    ''' </summary>
    Public Shared Function FLD_GetPosnr() As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 FLDnr FROM FLDREF " & "ORDER BY FLDnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            FLD_GetPosnr = myReader.Item("FLDnr") + 1
        Else
            FLD_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in FLD_GetPosnr")

    End Function
    ''' <summary>
    ''' Next template number over the whole GFALL_VORLAGE table: highest GVLgfvorlagenr plus 1, or 1
    ''' for an empty table.
    ''' </summary>
    Public Shared Function GFV_GetPosnr() As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 GVLgfvorlagenr FROM GFALL_VORLAGE ORDER BY GVLgfvorlagenr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            GFV_GetPosnr = myReader.Item("GVLgfvorlagenr") + 1
        Else
            GFV_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in GFV_GetPosnr")

    End Function
    ''' <summary>
    ''' Next purchase-contract position in steps of 10, counting only positions below 999, so
    ''' positions from 999 up do not raise the result.
    ''' </summary>
    Public Shared Function KVERTRAG_POS_GetPosnr(xVertragsnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 KVPposnr FROM KVERTRAG_POS WHERE KVPvertragsnr = " & xVertragsnr & " AND KVPposnr < 999 ORDER BY KVPposnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            KVERTRAG_POS_GetPosnr = myReader.Item("KVPposnr") + 10
        Else
            KVERTRAG_POS_GetPosnr = 10
        End If

        myReader.Close()

        ' 99 only arises when the highest position is 89, and it is moved to 100 so that 99 is
        ' never handed out.
        If KVERTRAG_POS_GetPosnr = 99 Then
            KVERTRAG_POS_GetPosnr = 100
        End If

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in KVERTRAG_POS_GetPosnr")

    End Function
    ''' <summary>
    ''' Next guarantee position of a contract, ignoring guarantee type 'E'; with no such rows the
    ''' result is 2, so this function never returns 1.
    ''' </summary>
    Public Shared Function KVERTRAG_BG_GetPosnr(xVertragsnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 KVBposnr FROM KVERTRAG_BG WHERE KVBvertragsnr = " & xVertragsnr & " AND KVBgarantieart <> 'E' ORDER BY KVBposnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            KVERTRAG_BG_GetPosnr = myReader.Item("KVBposnr") + 1
        Else
            KVERTRAG_BG_GetPosnr = 2
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in KVERTRAG_BG_GetPosnr")

    End Function
    ''' <summary>
    ''' Next KSKswnr within a contract: highest existing value plus 1, or 1 when the contract has
    ''' none.
    ''' </summary>
    Public Shared Function KVERTRAG_SWK_GetPosnr(xVertragsnr As Long) As Long
        Dim myReader As OleDb.OleDbDataReader
        Dim commandDB As New OleDb.OleDbCommand

        On Error GoTo Err_

        commandDB.CommandText = "SELECT " & "TOP 1 KSKswnr FROM KVERTRAG_SWK WHERE KSKvertragsnr = " & xVertragsnr & " ORDER BY KSKswnr DESC"
        commandDB.Connection = gCnn

        myReader = commandDB.ExecuteReader()

        myReader.Read()

        If myReader.HasRows Then
            KVERTRAG_SWK_GetPosnr = myReader.Item("KSKswnr") + 1
        Else
            KVERTRAG_SWK_GetPosnr = 1
        End If

        myReader.Close()

        Exit Function

Err_:
        rC = MsgBox(Err.Number & " - " & ErrorToString(), vbCritical, "Fehler in KVERTRAG_SWK_GetPosnr")

    End Function

#End Region

End Class
