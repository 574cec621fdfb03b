Imports CALTEZO.Modul_Word
Imports DevExpress.Utils.Win.Hook
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Imports Vintasoft.Imaging
Imports Vintasoft.Imaging.Pdf.Drawing

Imports PdfSharp.Pdf

Imports Infragistics.Win.UltraWinTree
Imports System.Globalization
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports DevExpress.Printing.ExportHelpers
Imports s2industries.ZUGFeRD
Imports SautinSoft
Imports Vintasoft.Imaging.Pdf

REM = "ER" Rechnungs Daten

Partial Public Class A_BO

#Region "Funktionen mit Projekt und Liste"
    REM AD-Link Projekt
    Public Shared Function PJA_erzeugen(ByVal xProjektnr As Long,
                                        ByVal xWvnr As Long,
                                        ByVal xAdnr As Long,
                                        ByVal xAdnr2 As Long,
                                        ByVal xArbeiten As String,
                                        Optional ByVal xAktion As String = "",
                                        Optional ByVal xGruppe As String = "") As Boolean

        ' An empty work type is stored as "0", so the comparison with the stored entry matches.
        If xArbeiten = "" Then xArbeiten = "0"
        Dim pPJAar As String = xArbeiten
        Dim rstp As New PROJEKT_AD
        rstp = rstp.Read_PROJEKT_AD_WV(xProjektnr, xWvnr)
        If Not rstp Is Nothing Then

            REM 08.05.2018 wegen zwei Gruppen
            REM Besteller nun raus
            If Programmoptionen.PARKM5.x4 = "A" Then GoTo Exit_Function

            REM nur eine Person sonst alles vorhandene löschen, known issue, dass nur einer im DB eingetragen werden kann
            If xAdnr2 = 0 Then GoTo Exit_Function

            REM schauen, ob gleicher Bearbeiter und gleiche ABS
            REM wenn gleicher Bearbeiter und gleiche ABS dann nur bei ÄnderungsZähler anheben, nicht soritien keine neue zeile anlegen
            If rstp.PJAadnr2 = xAdnr2 And rstp.PJAarbeiten = pPJAar Then GoTo Exit_Function

            REM löschen
            rstp.Delete_PROJEKT_AD(rstp)

        Else

            REM Projekt_AD Eintrag nicht vorhanden
            REM wenn bei mehreren AD gleichzeitig die Onlinekopie erzeugt wurde, vorab ld_PROJEKT die Projekt_AD layoutet und bei zweitem Mal rstp ist nothing, aber layout nicht.
            If xAktion = "UPD" Then GoTo Exit_Function

        End If

        ' Reached after deleting the old entry, which is then reused for the insert, or when none
        ' existed.
        If rstp Is Nothing Then rstp = New PROJEKT_AD
        rstp.PJAprojektnr = xProjektnr
        rstp.PJAadnr = xAdnr
        rstp.PJAadnr2 = xAdnr2
        rstp.PJAarbeiten = pPJAar
        ' Only group "7" maps to "001"; anything else, including empty, gives "002".
        If xGruppe = "7" Then
            rstp.PJAgruppe = "001"
        Else
            rstp.PJAgruppe = "002"
        End If
        rstp.PJAkzdruck = True
        rstp.PJAsort = 10
        rstp.PJAwvnr = xWvnr

        rstp.Insert_PROJEKT_AD_WV(rstp, xWvnr)

        ' Only a completed insert returns True; every early exit returns False.
        PJA_erzeugen = True

Exit_Function:

    End Function

    Public Shared Function ER_Summe_Monat(ByVal rGEW As GEWERKE, ByVal nBruNet As String, ByVal nDatum As Date) As Double

        Dim dDat As String
        If GCON.syKonstanten.gDBsql = "S" Then
            dDat = "'" & nDatum.ToShortDateString & "'"
        Else
            ' Access date literal with 23:59:59 so bookings on nDatum itself still count;
            ' invariant culture keeps month/day order regardless of user locale.
            dDat = nDatum.ToString("#MM/dd/yyyy 23:59:59#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If
        ' OleDb binds ? placeholders by position, so the three AddWithValue calls must stay in
        ' this order. nBruNet picks the column, e.g. "X" sums ERX4.
        Dim strSQL As String = "SELECT Sum(ER.ER" & nBruNet & "4) as Summe FROM ER WHERE ERprojektnr = " & rGEW.GEWprojektnr & " AND ERbaulos = ? AND ERgewgruppe = ? AND ERgewerknr = ? AND ERbuchmon <= " & dDat
        Dim rODBCcmd As OleDb.OleDbCommand
        Dim rODBCdtr As OleDb.OleDbDataReader

        Try
            rODBCcmd = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
            ' Nothing becomes "" so every placeholder gets a value.
            rODBCcmd.Parameters.AddWithValue("@baulos", If(rGEW.GEWbaulos, ""))
            rODBCcmd.Parameters.AddWithValue("@gewgruppe", If(rGEW.GEWgewgruppe, ""))
            rODBCcmd.Parameters.AddWithValue("@gewerknr", If(rGEW.GEWgewerknr, ""))
            rODBCdtr = rODBCcmd.ExecuteReader
        Catch myException As OleDb.OleDbException
            Throw
        End Try
        ' Without a reader the function returns the Double default 0.
        If rODBCdtr Is Nothing Then Exit Function
        If rODBCdtr.HasRows Then
            rODBCdtr.Read()
            ' Sum always returns one row; Summe is DBNull when no invoice matches.
            ER_Summe_Monat = GCON.syFunktionen.CheckDBNull(rODBCdtr("Summe"), GCON.syKonstanten.enumObjectType.CDouble)
        End If
        rODBCdtr.Close()

    End Function

#End Region

End Class
