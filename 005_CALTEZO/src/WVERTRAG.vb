' Maps one row of the WVERTRAG table to an object and keeps the running totals of the matching
' GEWERKE row in step with it. The write methods build SQL for the shared connection gCnn and run
' it through OleCommand. Where text values occur, they go in as positional OleDb parameters;
' numbers and dates are spliced in between gAZ. Insert_WVERTRAG, both full update methods and
' Delete_WVERTRAG convert the record's amounts with WVwkurs, round them through Runden, and then
' add them to, shift by difference in, or subtract them from the GEWERKE row found by
' Read_GEWERKE. The two full updates first load the stored row through Read_WVERTRAG so they can
' compute those differences. Every method catches runtime errors at an On Error label that shows a
' message box and returns False, 0 or Nothing.
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbCommand
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb.OleDbDataReader
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WVERTRAG
    ''' <summary>
    ''' Reloaded with Read_PROJEKT for the record's WVprojektnr right before Prognose_berechnen runs
    ''' in Insert_WVERTRAG, Update_WVERTRAG and Update_WVERTRAG_NT, so it holds the PROJEKT of the
    ''' record this instance last saved through one of those methods.
    ''' </summary>
    Private rPJ As New PROJEKT

    ''' <summary>
    ''' Row key: every SELECT, UPDATE and DELETE in this class finds its WVERTRAG row by WVwvnr
    ''' alone, and Insert_WVERTRAG takes it from the caller rather than generating it.
    ''' </summary>
    Private mWVwvnr As Long
    ''' <summary>
    ''' Together with WVbaulos, WVgewgruppe and WVgewerknr, this is the four-part key that
    ''' Read_GEWERKE receives to find the GEWERKE row whose totals this record feeds.
    ''' </summary>
    Private mWVprojektnr As Long
    Private mWVbaulos As String
    Private mWVgewgruppe As String
    Private mWVgewerknr As String
    ''' <summary>
    ''' Compared between the stored and the new object in Update_WVERTRAG; when it differs, ER rows
    ''' linked through ERwvnr are rewritten with the new value.
    ''' </summary>
    Private mWVadnr As Long
    Private mWVvertragsnr As String
    Private mWVvertragsdat As Date
    Private mWVangebotnr As String
    Private mWVangebotdat As Date
    ''' <summary>
    ''' The _netto/_brutto amounts are stored unconverted; every GEWERKE adjustment first multiplies
    ''' them by WVwkurs, rounds to two places and applies Runden.
    ''' </summary>
    Private mWVvs_netto As Decimal
    Private mWVustproz As Decimal
    Private mWVvs_brutto As Decimal
    Private mWVreermittlung As String
    Private mWVskontotage1 As Long
    Private mWVskonto1 As Decimal
    Private mWVskontotage2 As Long
    Private mWVskonto2 As Decimal
    Private mWVzahlziel As Long
    Private mWVzahlzielTR As Long
    Private mWVeavorlagenr As String
    Private mWVabnahmedatum As Date
    Private mWVgarantie As Date
    ''' <summary>
    ''' The nt pair counts twice in GEWERKE: it is added into the vs totals together with the vs
    ''' pair, and, when Programmoptionen.PARKM1.x2 is "N", also into the nt totals.
    ''' </summary>
    Private mWVnt_netto As Decimal
    Private mWVnt_brutto As Decimal
    Private mWVvorlagedok As String
    Private mWVgfnummer As Long
    Private mWVgfnrpos As Long
    Private mWVgfnummer2 As Long
    Private mWVgfnrpos2 As Long
    ''' <summary>
    ''' A value of "*" makes every GEWERKE calculation take the WVre_netto/WVre_brutto pair in place
    ''' of the pr and vp pairs, in Insert_WVERTRAG, both full updates and Delete_WVERTRAG alike.
    ''' </summary>
    Private mWVstatus As String
    ''' <summary>
    ''' The pr, vp, npr and nvp pairs are overwritten from Prognose_berechnen on every
    ''' Insert_WVERTRAG, Update_WVERTRAG and Update_WVERTRAG_NT, so values a caller sets here are
    ''' replaced before saving; only Update_WVERTRAG_PR writes them exactly as given.
    ''' </summary>
    Private mWVpr_netto As Decimal
    Private mWVpr_brutto As Decimal
    Private mWVnpr_netto As Decimal 'Negativ Preis netto
    Private mWVnpr_brutto As Decimal 'Negativ Preis brutto
    ''' <summary>
    ''' Written as given by Insert_WVERTRAG and Update_WVERTRAG, and used in place of the pr and vp
    ''' pairs whenever WVstatus is "*".
    ''' </summary>
    Private mWVre_netto As Decimal
    Private mWVre_brutto As Decimal
    Private mWVza_netto As Decimal
    Private mWVza_brutto As Decimal
    Private mWVvp_netto As Decimal
    Private mWVvp_brutto As Decimal
    Private mWVnvp_netto As Decimal 'Negativ verfügung Preis netto
    Private mWVnvp_brutto As Decimal 'Negativ verfügung Preis brutto
    Private mWVbemerkung As String
    Private mWVarbeitenCode As String
    Private mWVarbeiten As String
    Private mWVmemo1 As String
    Private mWVmemo2 As String
    Private mWVmemo3 As String
    Private mWVvergabe As Date
    Private mWVtrfrist As Long
    Private mWVsrfrist As Long
    Private mWVarbbeginn As String
    Private mWVfertigstellung As String
    ''' <summary>
    ''' Passed to PJA_erzeugen by Insert_WVERTRAG and Update_WVERTRAG; Update_WVERTRAG_bauleiter
    ''' stores a new value without that call.
    ''' </summary>
    Private mWVbauleiter As Long
    Private mWVlaufzeitBG As Long
    Private mWVhaftrl As Decimal
    Private mWVhaftrlbez As String
    Private mWVintern As String
    Private mWVdgnrchk As String
    Private mWVwcode As String
    ''' <summary>
    ''' Factor applied to every amount before it reaches GEWERKE. Insert_WVERTRAG and
    ''' Update_WVERTRAG replace it with GetWährungskurs for WVwcode at WVvertragsdat, while
    ''' Update_WVERTRAG_NT keeps the caller's value.
    ''' </summary>
    Private mWVwkurs As Decimal
    Private mWVeinbehalte As Decimal
    Private mWVrevCharge As String
    ''' <summary>
    ''' Insert_WVERTRAG and Update_WVERTRAG normalize it: "*" stays, and anything else, including an
    ''' empty string, becomes a single space.
    ''' </summary>
    Private mWVloek As String
    ''' <summary>
    ''' Change stamp. Update_WVERTRAG hands the stored and the caller's value to CheckAEDA before
    ''' writing, and both Insert_WVERTRAG and Update_WVERTRAG store Now here, with gWinUser in
    ''' WVaeuser.
    ''' </summary>
    Private mWVaeda As Date
    Private mWVaeuser As String
    ''' <summary>
    ''' Creation stamp. Insert_WVERTRAG sets it to Now and gWinUser, and Update_WVERTRAG writes back
    ''' whatever the caller's object holds.
    ''' </summary>
    Private mWVerda As Date
    Private mWVeruser As String
    Private mWVhaftrldat As Date
    ''' <summary>
    ''' The underscore-prefixed values below are not columns of WVERTRAG: no SQL in this class
    ''' writes them, and Read_WVERTRAG fills only _SumVerr.
    ''' </summary>
    Private m_ADsube As String
    Private m_GEWbezeichnung As String
    Private m_GEWnummer As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJbereich As String
    Private m_Docs As Long
    ''' <summary>
    ''' Set only by Read_WVERTRAG from its SumVerr subquery and never written back to the database.
    ''' </summary>
    Private m_SumVerr As Decimal

    ''' <summary>
    ''' Every UPDATE uses this value in its WHERE clause; Update_WVERTRAG also writes it back into
    ''' WVwvnr, so a row keeps its key through that method.
    ''' </summary>
    Property WVwvnr() As Long
        Get
            Return mWVwvnr
        End Get
        Set(ByVal Value As Long)
            mWVwvnr = Value
        End Set
    End Property
    Property WVprojektnr() As Long
        Get
            Return mWVprojektnr
        End Get
        Set(ByVal Value As Long)
            mWVprojektnr = Value
        End Set
    End Property
    Property WVbaulos() As String
        Get
            Return mWVbaulos
        End Get
        Set(ByVal Value As String)
            mWVbaulos = Value
        End Set
    End Property
    Property WVgewgruppe() As String
        Get
            Return mWVgewgruppe
        End Get
        Set(ByVal Value As String)
            mWVgewgruppe = Value
        End Set
    End Property
    Property WVgewerknr() As String
        Get
            Return mWVgewerknr
        End Get
        Set(ByVal Value As String)
            mWVgewerknr = Value
        End Set
    End Property
    Property WVadnr() As Long
        Get
            Return mWVadnr
        End Get
        Set(ByVal Value As Long)
            mWVadnr = Value
        End Set
    End Property
    Property WVvertragsnr() As String
        Get
            Return mWVvertragsnr
        End Get
        Set(ByVal Value As String)
            mWVvertragsnr = Value
        End Set
    End Property
    Property WVvertragsdat() As Date
        Get
            Return mWVvertragsdat
        End Get
        Set(ByVal Value As Date)
            mWVvertragsdat = Value
        End Set
    End Property
    Property WVangebotnr() As String
        Get
            Return mWVangebotnr
        End Get
        Set(ByVal Value As String)
            mWVangebotnr = Value
        End Set
    End Property
    Property WVangebotdat() As Date
        Get
            Return mWVangebotdat
        End Get
        Set(ByVal Value As Date)
            mWVangebotdat = Value
        End Set
    End Property
    Property WVvs_netto() As Decimal
        Get
            Return mWVvs_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVvs_netto = Value
        End Set
    End Property
    Property WVustproz() As Decimal
        Get
            Return mWVustproz
        End Get
        Set(ByVal Value As Decimal)
            mWVustproz = Value
        End Set
    End Property
    Property WVvs_brutto() As Decimal
        Get
            Return mWVvs_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVvs_brutto = Value
        End Set
    End Property
    Property WVreermittlung() As String
        Get
            Return mWVreermittlung
        End Get
        Set(ByVal Value As String)
            mWVreermittlung = Value
        End Set
    End Property
    Property WVskontotage1() As Long
        Get
            Return mWVskontotage1
        End Get
        Set(ByVal Value As Long)
            mWVskontotage1 = Value
        End Set
    End Property
    Property WVskonto1() As Decimal
        Get
            Return mWVskonto1
        End Get
        Set(ByVal Value As Decimal)
            mWVskonto1 = Value
        End Set
    End Property
    Property WVskontotage2() As Long
        Get
            Return mWVskontotage2
        End Get
        Set(ByVal Value As Long)
            mWVskontotage2 = Value
        End Set
    End Property
    Property WVskonto2() As Decimal
        Get
            Return mWVskonto2
        End Get
        Set(ByVal Value As Decimal)
            mWVskonto2 = Value
        End Set
    End Property
    Property WVzahlziel() As Long
        Get
            Return mWVzahlziel
        End Get
        Set(ByVal Value As Long)
            mWVzahlziel = Value
        End Set
    End Property
    Property WVzahlzielTR() As Long
        Get
            Return mWVzahlzielTR
        End Get
        Set(ByVal Value As Long)
            mWVzahlzielTR = Value
        End Set
    End Property
    Property WVeavorlagenr() As String
        Get
            Return mWVeavorlagenr
        End Get
        Set(ByVal Value As String)
            mWVeavorlagenr = Value
        End Set
    End Property
    Property WVabnahmedatum() As Date
        Get
            Return mWVabnahmedatum
        End Get
        Set(ByVal Value As Date)
            mWVabnahmedatum = Value
        End Set
    End Property
    Property WVgarantie() As Date
        Get
            Return mWVgarantie
        End Get
        Set(ByVal Value As Date)
            mWVgarantie = Value
        End Set
    End Property
    Property WVnt_netto() As Decimal
        Get
            Return mWVnt_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVnt_netto = Value
        End Set
    End Property
    Property WVnt_brutto() As Decimal
        Get
            Return mWVnt_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVnt_brutto = Value
        End Set
    End Property
    Property WVvorlagedok() As String
        Get
            Return mWVvorlagedok
        End Get
        Set(ByVal Value As String)
            mWVvorlagedok = Value
        End Set
    End Property
    Property WVgfnummer() As Long
        Get
            Return mWVgfnummer
        End Get
        Set(ByVal Value As Long)
            mWVgfnummer = Value
        End Set
    End Property
    Property WVgfnrpos() As Long
        Get
            Return mWVgfnrpos
        End Get
        Set(ByVal Value As Long)
            mWVgfnrpos = Value
        End Set
    End Property
    Property WVgfnummer2() As Long
        Get
            Return mWVgfnummer2
        End Get
        Set(ByVal Value As Long)
            mWVgfnummer2 = Value
        End Set
    End Property
    Property WVgfnrpos2() As Long
        Get
            Return mWVgfnrpos2
        End Get
        Set(ByVal Value As Long)
            mWVgfnrpos2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Compared with the literal "*" in every GEWERKE calculation; any other content, including
    ''' Nothing, selects the pr and vp pairs.
    ''' </summary>
    Property WVstatus() As String
        Get
            Return mWVstatus
        End Get
        Set(ByVal Value As String)
            mWVstatus = Value
        End Set
    End Property
    Property WVpr_netto() As Decimal
        Get
            Return mWVpr_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVpr_netto = Value
        End Set
    End Property
    Property WVpr_brutto() As Decimal
        Get
            Return mWVpr_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVpr_brutto = Value
        End Set
    End Property
    Property WVnpr_netto() As Decimal
        Get
            Return mWVnpr_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVnpr_netto = Value
        End Set
    End Property
    Property WVnpr_brutto() As Decimal
        Get
            Return mWVnpr_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVnpr_brutto = Value
        End Set
    End Property
    Property WVre_netto() As Decimal
        Get
            Return mWVre_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVre_netto = Value
        End Set
    End Property
    Property WVre_brutto() As Decimal
        Get
            Return mWVre_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVre_brutto = Value
        End Set
    End Property
    Property WVza_netto() As Decimal
        Get
            Return mWVza_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVza_netto = Value
        End Set
    End Property
    Property WVza_brutto() As Decimal
        Get
            Return mWVza_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVza_brutto = Value
        End Set
    End Property
    Property WVvp_netto() As Decimal
        Get
            Return mWVvp_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVvp_netto = Value
        End Set
    End Property
    Property WVvp_brutto() As Decimal
        Get
            Return mWVvp_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVvp_brutto = Value
        End Set
    End Property
    Property WVnvp_netto() As Decimal
        Get
            Return mWVnvp_netto
        End Get
        Set(ByVal Value As Decimal)
            mWVnvp_netto = Value
        End Set
    End Property
    Property WVnvp_brutto() As Decimal
        Get
            Return mWVnvp_brutto
        End Get
        Set(ByVal Value As Decimal)
            mWVnvp_brutto = Value
        End Set
    End Property
    Property WVbemerkung() As String
        Get
            Return mWVbemerkung
        End Get
        Set(ByVal Value As String)
            mWVbemerkung = Value
        End Set
    End Property
    Property WVarbeiten() As String
        Get
            Return mWVarbeiten
        End Get
        Set(ByVal Value As String)
            mWVarbeiten = Value
        End Set
    End Property
    Property WVarbeitenCode() As String
        Get
            Return mWVarbeitenCode
        End Get
        Set(ByVal Value As String)
            mWVarbeitenCode = Value
        End Set
    End Property
    Property WVmemo1() As String
        Get
            Return mWVmemo1
        End Get
        Set(ByVal Value As String)
            mWVmemo1 = Value
        End Set
    End Property
    Property WVmemo2() As String
        Get
            Return mWVmemo2
        End Get
        Set(ByVal Value As String)
            mWVmemo2 = Value
        End Set
    End Property
    Property WVmemo3() As String
        Get
            Return mWVmemo3
        End Get
        Set(ByVal Value As String)
            mWVmemo3 = Value
        End Set
    End Property
    Property WVvergabe() As Date
        Get
            Return mWVvergabe
        End Get
        Set(ByVal Value As Date)
            mWVvergabe = Value
        End Set
    End Property
    Property WVtrfrist() As Long
        Get
            Return mWVtrfrist
        End Get
        Set(ByVal Value As Long)
            mWVtrfrist = Value
        End Set
    End Property
    Property WVsrfrist() As Long
        Get
            Return mWVsrfrist
        End Get
        Set(ByVal Value As Long)
            mWVsrfrist = Value
        End Set
    End Property
    Property WVarbbeginn() As String
        Get
            Return mWVarbbeginn
        End Get
        Set(ByVal Value As String)
            mWVarbbeginn = Value
        End Set
    End Property
    Property WVfertigstellung() As String
        Get
            Return mWVfertigstellung
        End Get
        Set(ByVal Value As String)
            mWVfertigstellung = Value
        End Set
    End Property
    Property WVbauleiter() As Long
        Get
            Return mWVbauleiter
        End Get
        Set(ByVal Value As Long)
            mWVbauleiter = Value
        End Set
    End Property
    Property WVlaufzeitBG() As Long
        Get
            Return mWVlaufzeitBG
        End Get
        Set(ByVal Value As Long)
            mWVlaufzeitBG = Value
        End Set
    End Property
    Property WVhaftrl() As Decimal
        Get
            Return mWVhaftrl
        End Get
        Set(ByVal Value As Decimal)
            mWVhaftrl = Value
        End Set
    End Property
    Property WVhaftrlbez() As String
        Get
            Return mWVhaftrlbez
        End Get
        Set(ByVal Value As String)
            mWVhaftrlbez = Value
        End Set
    End Property
    Property WVintern() As String
        Get
            Return mWVintern
        End Get
        Set(ByVal Value As String)
            mWVintern = Value
        End Set
    End Property
    Property WVdgnrchk() As String
        Get
            Return mWVdgnrchk
        End Get
        Set(ByVal Value As String)
            mWVdgnrchk = Value
        End Set
    End Property
    Property WVwcode() As String
        Get
            Return mWVwcode
        End Get
        Set(ByVal Value As String)
            mWVwcode = Value
        End Set
    End Property
    Property WVwkurs() As Decimal
        Get
            Return mWVwkurs
        End Get
        Set(ByVal Value As Decimal)
            mWVwkurs = Value
        End Set
    End Property
    Property WVeinbehalte() As Decimal
        Get
            Return mWVeinbehalte
        End Get
        Set(ByVal Value As Decimal)
            mWVeinbehalte = Value
        End Set
    End Property
    Property WVrevCharge() As String
        Get
            Return mWVrevCharge
        End Get
        Set(ByVal Value As String)
            mWVrevCharge = Value
        End Set
    End Property
    Property WVloek() As String
        Get
            Return mWVloek
        End Get
        Set(ByVal Value As String)
            mWVloek = Value
        End Set
    End Property
    Property WVaeda() As Date
        Get
            Return mWVaeda
        End Get
        Set(ByVal Value As Date)
            mWVaeda = Value
        End Set
    End Property
    Property WVaeuser() As String
        Get
            Return mWVaeuser
        End Get
        Set(ByVal Value As String)
            mWVaeuser = Value
        End Set
    End Property
    Property WVerda() As Date
        Get
            Return mWVerda
        End Get
        Set(ByVal Value As Date)
            mWVerda = Value
        End Set
    End Property
    Property WVeruser() As String
        Get
            Return mWVeruser
        End Get
        Set(ByVal Value As String)
            mWVeruser = Value
        End Set
    End Property
    Property WVhaftrldat() As Date
        Get
            Return mWVhaftrldat
        End Get
        Set(ByVal Value As Date)
            mWVhaftrldat = Value
        End Set
    End Property

    Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property

    Property _GEWbezeichnung() As String
        Get
            Return m_GEWbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GEWbezeichnung = Value
        End Set
    End Property
    Property _GEWnummer() As String
        Get
            Return m_GEWnummer
        End Get
        Set(ByVal Value As String)
            m_GEWnummer = Value
        End Set
    End Property

    Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Property _PJbereich() As String
        Get
            Return m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property
    Property _Docs() As Long
        Get
            Return m_Docs
        End Get
        Set(ByVal Value As Long)
            m_Docs = Value
        End Set
    End Property

    Property _SumVerr() As Decimal
        Get
            Return m_SumVerr
        End Get
        Set(ByVal Value As Decimal)
            m_SumVerr = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletes the WVERTRAG row, subtracts what it contributed from its GEWERKE row and, unless
    ''' gPJAgen is "N", deletes its PROJEKT_AD rows. The amounts come from the stored row, read
    ''' before the DELETE, while the GEWERKE keys come from the passed object, so the caller's four
    ''' key fields must still match the stored ones. A failed OleCommand returns False. A failed
    ''' Update_GEWERKE leaves through Exit Function, which yields the Boolean default False after
    ''' the row is already gone.
    ''' </summary>
    Public Function Delete_WVERTRAG(ByVal mWVERTRAG As WVERTRAG) As Boolean
        Dim PrWert As Double
        Dim PrWertBR As Double
        Dim VpWert As Double
        Dim VpWertBR As Double
        Dim NtWert As Double
        Dim NtWertBR As Double
        Dim NprWert As Double
        Dim NvpWert As Double
        On Error GoTo Err_WVERTRAG
        Dim Command As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim x As String
        Dim mGEWERKE As GEWERKE

        ' Reads the current row first, so the subtraction uses the stored amounts and rate rather
        ' than whatever the caller's object holds.
        x = "SELECT * FROM WVERTRAG WHERE WVwvnr = " & mWVERTRAG.WVwvnr
        Command = New OleDbCommand(x, gCnn)
        Reader = Command.ExecuteReader()
        Reader.Read()
        ' When no row matches, every amount stays 0: the DELETE still runs, and GEWERKE is
        ' rewritten with nothing subtracted.
        If Reader.HasRows Then
            ' Example: WVvs_netto 1000 and WVnt_netto 200 give PrWert 1200, which becomes 1800 at
            ' a WVwkurs of 1.5 below. The local names do not follow the column names: NprWert
            ' carries WVvp_netto and NvpWert carries WVvp_brutto.
            PrWert = CheckDBNull(Reader("WVvs_netto"), enumObjectType.CurType) + CheckDBNull(Reader("WVnt_netto"), enumObjectType.CurType)
            VpWert = CheckDBNull(Reader("WVvs_brutto"), enumObjectType.CurType) + CheckDBNull(Reader("WVnt_brutto"), enumObjectType.CurType)
            ' Starting values for the pr and vp totals, replaced by the re pair on the next lines
            ' when status is "*".
            PrWertBR = CheckDBNull(Reader("WVpr_netto"), enumObjectType.CurType)
            VpWertBR = CheckDBNull(Reader("WVpr_brutto"), enumObjectType.CurType)
            NprWert = CheckDBNull(Reader("WVvp_netto"), enumObjectType.CurType)
            NvpWert = CheckDBNull(Reader("WVvp_brutto"), enumObjectType.CurType)
            ' The same "*" substitution that Insert_WVERTRAG applies, so with unchanged stored
            ' data this takes back what was added there.
            If CheckDBNull(Reader("WVstatus"), enumObjectType.StrType) = "*" Then
                PrWertBR = CheckDBNull(Reader("WVre_netto"), enumObjectType.CurType)
                VpWertBR = CheckDBNull(Reader("WVre_brutto"), enumObjectType.CurType)
                NprWert = CheckDBNull(Reader("WVre_netto"), enumObjectType.CurType)
                NvpWert = CheckDBNull(Reader("WVre_brutto"), enumObjectType.CurType)
            End If
            ' Each figure is multiplied by the stored WVwkurs, rounded to two places and passed
            ' through Runden, in the same order of steps Insert_WVERTRAG uses.
            PrWert = Runden(MathRound(PrWert * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            VpWert = Runden(MathRound(VpWert * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            PrWertBR = Runden(MathRound(PrWertBR * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            VpWertBR = Runden(MathRound(VpWertBR * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            NprWert = Runden(MathRound(NprWert * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            NvpWert = Runden(MathRound(NvpWert * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            ' Programmoptionen.PARKM1.x2 chooses which stored pair feeds the GEWERKE nt totals: nt
            ' for "N", nvp for "J", npr for "A". Any other value leaves NtWert and NtWertBR at 0,
            ' so those totals stay as they are.
            Select Case Programmoptionen.PARKM1.x2
                Case "N"
                    NtWert = Runden(MathRound(CheckDBNull(Reader("WVnt_netto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
                    NtWertBR = Runden(MathRound(CheckDBNull(Reader("WVnt_brutto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
                Case "J"
                    NtWert = Runden(MathRound(CheckDBNull(Reader("WVnvp_netto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
                    NtWertBR = Runden(MathRound(CheckDBNull(Reader("WVnvp_brutto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
                Case "A"
                    NtWert = Runden(MathRound(CheckDBNull(Reader("WVnpr_netto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
                    NtWertBR = Runden(MathRound(CheckDBNull(Reader("WVnpr_brutto"), enumObjectType.CurType) * CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType), 2))
            End Select

        End If
        ' Closed before the DELETE because an open OleDbDataReader keeps gCnn busy, and further
        ' commands on that connection fail until it is closed.
        Reader.Close()
        x = "DELETE FROM WVERTRAG WHERE WVwvnr = " & mWVERTRAG.WVwvnr
        Command = New OleDbCommand(x, gCnn)
        ' A False result returns before GEWERKE changes, so totals are reduced only after the
        ' DELETE went through.
        If Not OleCommand(Command, "WVERTRAG") Then Return False

        mGEWERKE = New GEWERKE
        ' Looked up with the caller's keys. When no GEWERKE row exists, the totals step is skipped
        ' and the delete still returns True.
        mGEWERKE = mGEWERKE.Read_GEWERKE(mWVERTRAG.WVprojektnr, mWVERTRAG.WVbaulos, mWVERTRAG.WVgewgruppe, mWVERTRAG.WVgewerknr)
        If Not mGEWERKE Is Nothing Then
            mGEWERKE.GEWvs_netto = mGEWERKE.GEWvs_netto - PrWert
            mGEWERKE.GEWvs_brutto = mGEWERKE.GEWvs_brutto - VpWert
            ' Each _ust field is recomputed as _brutto minus _netto after both were changed, so
            ' the three values stay consistent; every GEWERKE adjustment in this class follows the
            ' same pattern.
            mGEWERKE.GEWvs_ust = mGEWERKE.GEWvs_brutto - mGEWERKE.GEWvs_netto
            mGEWERKE.GEWnt_netto = mGEWERKE.GEWnt_netto - NtWert
            mGEWERKE.GEWnt_brutto = mGEWERKE.GEWnt_brutto - NtWertBR
            mGEWERKE.GEWnt_ust = mGEWERKE.GEWnt_brutto - mGEWERKE.GEWnt_netto
            mGEWERKE.GEWpr_netto = mGEWERKE.GEWpr_netto - PrWertBR
            mGEWERKE.GEWpr_brutto = mGEWERKE.GEWpr_brutto - VpWertBR
            mGEWERKE.GEWpr_ust = mGEWERKE.GEWpr_brutto - mGEWERKE.GEWpr_netto
            mGEWERKE.GEWvp_netto = mGEWERKE.GEWvp_netto - NprWert
            mGEWERKE.GEWvp_brutto = mGEWERKE.GEWvp_brutto - NvpWert
            mGEWERKE.GEWvp_ust = mGEWERKE.GEWvp_brutto - mGEWERKE.GEWvp_netto
            If Not mGEWERKE.Update_GEWERKE(mGEWERKE) Then Exit Function
        End If
        ' Same gPJAgen condition under which Insert_WVERTRAG and Update_WVERTRAG call
        ' PJA_erzeugen; rows are matched by both PJAprojektnr and PJAwvnr.
        If gPJAgen <> "N" Then
            Delete_ALL("PROJEKT_AD", "PJAprojektnr = " & mWVERTRAG.WVprojektnr & " AND PJAwvnr = " & mWVERTRAG.WVwvnr)
        End If
        Return True
' Reached from any failing step. The reader may still be open when the SELECT or a field read
' failed, so it is closed before the message, and the function returns False.
Err_WVERTRAG:
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WVERTRAG")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column of the WVERTRAG row and then shifts its GEWERKE row by the new
    ''' contribution minus the old one. It also refreshes PROJEKT_AD through PJA_erzeugen and, when
    ''' WVadnr changed, rewrites ER rows. The old vs and nt amounts come from the stored row. The
    ''' old pr and vp amounts and the old rate come from the caller's object before
    ''' Prognose_berechnen and GetWährungskurs overwrite them, so that object should still carry the
    ''' values last loaded for this row. With mControl "W", only the WVERTRAG row is written.
    ''' </summary>
    Public Function Update_WVERTRAG(ByVal mWVERTRAG As WVERTRAG, Optional ByVal mControl As String = "") As Boolean
        Dim Command As OleDbCommand
        Dim x As String
        Dim oWVERTRAG As New WVERTRAG
        Dim PrWert As Double
        Dim PrWertEUR As Double
        Dim VpWert As Double
        Dim NPrWert As Double
        Dim NVpWert As Double
        Dim NtWert As Double
        Dim NtWertBR As Double
        Dim NvpWertEUR As Double
        Dim PrWertEURAlt As Double
        Dim NPrWertAlt As Double
        Dim NVpWertAlt As Double
        Dim NvpWertEURAlt As Double
        Dim WKurs As Double
        Dim WKursAlt As Double
        Dim mGEWERKE As GEWERKE

        On Error GoTo Err_WVERTRAG

        ' Loads the stored row. When none exists, oWVERTRAG is Nothing, the next line raises a
        ' runtime error, and control goes to Err_WVERTRAG without writing anything.
        oWVERTRAG = oWVERTRAG.Read_WVERTRAG(mWVERTRAG.WVwvnr)
        ' CheckAEDA receives the stored and the caller's WVaeda; on False nothing is written.
        ' Reading the private field mWVaeda of another instance compiles because both objects are
        ' WVERTRAG.
        If Not CheckAEDA(oWVERTRAG.mWVaeda, mWVERTRAG.WVaeda) Then Return (False)
        If Not mWVERTRAG.WVloek = "*" Then mWVERTRAG.WVloek = " "
        ' Replace_Az changes the caller's object in place, so its return value is not needed here.
        Replace_Az(mWVERTRAG)

        ' Captured before WVwkurs and the pr/vp fields are replaced further down. These four
        ' figures are therefore the old contributions at the old rate; for example, WVpr_netto 500
        ' at rate 1.2 gives PrWertEURAlt 600.00.
        WKursAlt = mWVERTRAG.WVwkurs
        PrWertEURAlt = Runden(MathRound(mWVERTRAG.WVpr_netto * WKursAlt, 2))
        NPrWertAlt = Runden(MathRound(mWVERTRAG.WVpr_brutto * WKursAlt, 2))
        NVpWertAlt = Runden(MathRound(mWVERTRAG.WVvp_netto * WKursAlt, 2))
        NvpWertEURAlt = Runden(MathRound(mWVERTRAG.WVvp_brutto * WKursAlt, 2))

        ' An old status of "*" means the row had contributed its re pair at its stored rate, so
        ' that pair is what has to be taken back.
        If oWVERTRAG.WVstatus = "*" Then
            PrWertEURAlt = Runden(MathRound(oWVERTRAG.WVre_netto * oWVERTRAG.WVwkurs, 2))
            NPrWertAlt = Runden(MathRound(oWVERTRAG.WVre_brutto * oWVERTRAG.WVwkurs, 2))
            NVpWertAlt = Runden(MathRound(oWVERTRAG.WVre_netto * oWVERTRAG.WVwkurs, 2))
            NvpWertEURAlt = Runden(MathRound(oWVERTRAG.WVre_brutto * oWVERTRAG.WVwkurs, 2))
        End If

        ' Order matters: the Alt figures above must be taken before these assignments overwrite
        ' the pr, vp, npr and nvp fields. Array elements 1 to 8 are used, and element 0 is not
        ' read.
        rPJ = rPJ.Read_PROJEKT(mWVERTRAG.WVprojektnr)
        Dim mWerte As Double() = Prognose_berechnen(mWVERTRAG, False)
        mWVERTRAG.WVpr_netto = mWerte(1)
        mWVERTRAG.WVpr_brutto = mWerte(2)
        mWVERTRAG.WVvp_netto = mWerte(3)
        mWVERTRAG.WVvp_brutto = mWerte(4)
        mWVERTRAG.WVnpr_netto = mWerte(5)
        mWVERTRAG.WVnpr_brutto = mWerte(6)
        mWVERTRAG.WVnvp_netto = mWerte(7)
        mWVERTRAG.WVnvp_brutto = mWerte(8)
        ' The rate is fetched after Prognose_berechnen, from gPJwcd, WVwcode and WVvertragsdat. A
        ' changed WVvertragsdat or WVwcode therefore changes every converted amount below, and the
        ' new rate is stored with the row.
        mWVERTRAG.WVwkurs = GetWährungskurs(gPJwcd, mWVERTRAG.WVwcode, mWVERTRAG.WVvertragsdat)

        ' The command is created first because TextParam appends to its Parameters while the SQL
        ' grows. OleDb binds "?" markers by position, so the order of the TextParam calls has to
        ' match the marker order in the text.
        Command = New OleDbCommand(String.Empty, gCnn)
        ' Numbers and dates are concatenated between gAZ, with decimals passed through StrFld;
        ' only text values go through parameters.
        x = "UPDATE WVERTRAG set WVwvnr = " & gAZ & mWVERTRAG.WVwvnr & gAZ & ""
        x = x & ", WVprojektnr = " & gAZ & mWVERTRAG.WVprojektnr & gAZ & ""
        x = x & ", WVbaulos = " & TextParam(Command, mWVERTRAG.WVbaulos)
        x = x & ", WVgewgruppe = " & TextParam(Command, mWVERTRAG.WVgewgruppe)
        x = x & ", WVgewerknr = " & TextParam(Command, mWVERTRAG.WVgewerknr)
        x = x & ", WVadnr = " & gAZ & mWVERTRAG.WVadnr & gAZ & ""
        x = x & ", WVvertragsnr = " & TextParam(Command, mWVERTRAG.WVvertragsnr)
        x = x & ", WVvertragsdat = " & gAZ & mWVERTRAG.WVvertragsdat & gAZ & ""
        x = x & ", WVangebotnr = " & TextParam(Command, mWVERTRAG.WVangebotnr)
        x = x & ", WVangebotdat = " & gAZ & mWVERTRAG.WVangebotdat & gAZ & ""
        x = x & ", WVvs_netto = " & gAZ & StrFld(mWVERTRAG.WVvs_netto) & gAZ & ""
        x = x & ", WVustproz = " & gAZ & StrFld(mWVERTRAG.WVustproz) & gAZ & ""
        x = x & ", WVvs_brutto = " & gAZ & StrFld(mWVERTRAG.WVvs_brutto) & gAZ & ""
        x = x & ", WVreermittlung = " & TextParam(Command, mWVERTRAG.WVreermittlung)
        x = x & ", WVskontotage1 = " & gAZ & mWVERTRAG.WVskontotage1 & gAZ & ""
        x = x & ", WVskonto1 = " & gAZ & StrFld(mWVERTRAG.WVskonto1) & gAZ & ""
        x = x & ", WVskontotage2 = " & gAZ & mWVERTRAG.WVskontotage2 & gAZ & ""
        x = x & ", WVskonto2 = " & gAZ & StrFld(mWVERTRAG.WVskonto2) & gAZ & ""
        x = x & ", WVzahlziel = " & gAZ & mWVERTRAG.WVzahlziel & gAZ & ""
        x = x & ", WVzahlzielTR = " & gAZ & mWVERTRAG.WVzahlzielTR & gAZ & ""
        x = x & ", WVeavorlagenr = " & TextParam(Command, mWVERTRAG.WVeavorlagenr)
        x = x & ", WVabnahmedatum = " & gAZ & mWVERTRAG.WVabnahmedatum & gAZ & ""
        x = x & ", WVgarantie = " & gAZ & mWVERTRAG.WVgarantie & gAZ & ""
        x = x & ", WVnt_netto = " & gAZ & StrFld(mWVERTRAG.WVnt_netto) & gAZ & ""
        x = x & ", WVnt_brutto = " & gAZ & StrFld(mWVERTRAG.WVnt_brutto) & gAZ & ""
        x = x & ", WVvorlagedok = " & TextParam(Command, mWVERTRAG.WVvorlagedok)
        x = x & ", WVgfnummer = " & gAZ & mWVERTRAG.WVgfnummer & gAZ & ""
        x = x & ", WVgfnrpos = " & gAZ & mWVERTRAG.WVgfnrpos & gAZ & ""
        x = x & ", WVgfnummer2 = " & gAZ & mWVERTRAG.WVgfnummer2 & gAZ & ""
        x = x & ", WVgfnrpos2 = " & gAZ & mWVERTRAG.WVgfnrpos2 & gAZ & ""
        x = x & ", WVstatus = " & TextParam(Command, mWVERTRAG.WVstatus)
        x = x & ", WVpr_netto = " & gAZ & StrFld(mWVERTRAG.WVpr_netto) & gAZ & ""
        x = x & ", WVpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVpr_brutto) & gAZ & ""
        x = x & ", WVnpr_netto = " & gAZ & StrFld(mWVERTRAG.WVnpr_netto) & gAZ & ""
        x = x & ", WVnpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVnpr_brutto) & gAZ & ""
        x = x & ", WVre_netto = " & gAZ & StrFld(mWVERTRAG.WVre_netto) & gAZ & ""
        x = x & ", WVre_brutto = " & gAZ & StrFld(mWVERTRAG.WVre_brutto) & gAZ & ""
        x = x & ", WVza_netto = " & gAZ & StrFld(mWVERTRAG.WVza_netto) & gAZ & ""
        x = x & ", WVza_brutto = " & gAZ & StrFld(mWVERTRAG.WVza_brutto) & gAZ & ""
        x = x & ", WVvp_netto = " & gAZ & StrFld(mWVERTRAG.WVvp_netto) & gAZ & ""
        x = x & ", WVvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVvp_brutto) & gAZ & ""
        x = x & ", WVnvp_netto = " & gAZ & StrFld(mWVERTRAG.WVnvp_netto) & gAZ & ""
        x = x & ", WVnvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVnvp_brutto) & gAZ & ""
        x = x & ", WVbemerkung = " & TextParam(Command, mWVERTRAG.WVbemerkung)
        x = x & ", WVarbeiten = " & TextParam(Command, mWVERTRAG.WVarbeiten)
        x = x & ", WVarbeitenCode = " & TextParam(Command, mWVERTRAG.WVarbeitenCode)
        x = x & ", WVmemo1 = " & TextParam(Command, mWVERTRAG.WVmemo1)
        x = x & ", WVmemo2 = " & TextParam(Command, mWVERTRAG.WVmemo2)
        x = x & ", WVmemo3 = " & TextParam(Command, mWVERTRAG.WVmemo3)
        x = x & ", WVvergabe = " & gAZ & mWVERTRAG.WVvergabe & gAZ & ""
        x = x & ", WVtrfrist = " & gAZ & mWVERTRAG.WVtrfrist & gAZ & ""
        x = x & ", WVsrfrist = " & gAZ & mWVERTRAG.WVsrfrist & gAZ & ""
        x = x & ", WVarbbeginn = " & TextParam(Command, mWVERTRAG.WVarbbeginn)
        x = x & ", WVfertigstellung = " & TextParam(Command, mWVERTRAG.WVfertigstellung)
        x = x & ", WVbauleiter = " & gAZ & mWVERTRAG.WVbauleiter & gAZ & ""
        x = x & ", WVlaufzeitBG = " & gAZ & mWVERTRAG.WVlaufzeitBG & gAZ & ""
        x = x & ", WVhaftrl = " & gAZ & StrFld(mWVERTRAG.WVhaftrl) & gAZ & ""
        x = x & ", WVhaftrlbez = " & TextParam(Command, mWVERTRAG.WVhaftrlbez)
        x = x & ", WVintern = " & TextParam(Command, mWVERTRAG.WVintern)
        x = x & ", WVdgnrchk = " & TextParam(Command, mWVERTRAG.WVdgnrchk)
        x = x & ", WVwcode = " & TextParam(Command, mWVERTRAG.WVwcode)
        x = x & ", WVwkurs  = " & gAZ & StrFld(mWVERTRAG.WVwkurs) & gAZ & ""
        x = x & ", WVeinbehalte = " & gAZ & StrFld(mWVERTRAG.WVeinbehalte) & gAZ & ""
        x = x & ", WVrevCharge = " & TextParam(Command, mWVERTRAG.WVrevCharge)
        x = x & ", WVhaftrldat = " & gAZ & mWVERTRAG.WVhaftrldat & gAZ & ""
        x = x & ", WVloek = " & TextParam(Command, mWVERTRAG.WVloek)
        ' The change stamp always becomes Now and gWinUser, whatever the object holds, while
        ' WVerda and WVeruser are written back unchanged from the object.
        x = x & ", WVaeda = " & gAZ & Now & gAZ & ""
        x = x & ", WVaeuser = " & TextParam(Command, gWinUser)
        x = x & ", WVerda = " & gAZ & mWVERTRAG.WVerda & gAZ & ""
        x = x & ", WVeruser = " & TextParam(Command, mWVERTRAG.WVeruser) & _
        "  WHERE WVwvnr = " & mWVERTRAG.WVwvnr

        ' Assigned only after all parameters were added; the statement text and the parameter list
        ' must describe the same markers.
        Command.CommandText = x
        If Not OleCommand(Command, "WVERTRAG") Then Return False
        ' "W" stops here: the row is saved, but GEWERKE, PROJEKT_AD and ER are left as they were.
        If mControl = "W" Then Return True

        WKurs = mWVERTRAG.WVwkurs
        ' The vs plus nt contribution as a difference, with each side converted and rounded on its
        ' own. Example: an old vs of 1000 and nt of 0, and a new vs of 1100 and nt of 50, all at
        ' rate 1.0, give PrWert 1150 − 1000 = 150.
        PrWert = Runden(MathRound((mWVERTRAG.WVvs_netto + mWVERTRAG.WVnt_netto) * WKurs, 2) - MathRound((oWVERTRAG.WVvs_netto + oWVERTRAG.WVnt_netto) * WKursAlt, 2))
        VpWert = Runden(MathRound((mWVERTRAG.WVvs_brutto + mWVERTRAG.WVnt_brutto) * WKurs, 2) - MathRound((oWVERTRAG.WVvs_brutto + oWVERTRAG.WVnt_brutto) * WKursAlt, 2))
        ' New pr and vp contributions at the new rate; they are set against the Alt figures when
        ' GEWERKE is adjusted.
        PrWertEUR = Runden(MathRound(mWVERTRAG.WVpr_netto * WKurs, 2))
        NPrWert = Runden(MathRound(mWVERTRAG.WVpr_brutto * WKurs, 2))
        NVpWert = Runden(MathRound(mWVERTRAG.WVvp_netto * WKurs, 2))
        NvpWertEUR = Runden(MathRound(mWVERTRAG.WVvp_brutto * WKurs, 2))

        ' The current status decides the new side and the stored status decided the old side, so
        ' changing WVstatus moves GEWERKE by the gap between the re pair and the pr/vp values.
        If mWVERTRAG.WVstatus = "*" Then
            PrWertEUR = Runden(MathRound(mWVERTRAG.WVre_netto * WKurs, 2))
            NPrWert = Runden(MathRound(mWVERTRAG.WVre_brutto * WKurs, 2))
            NVpWert = Runden(MathRound(mWVERTRAG.WVre_netto * WKurs, 2))
            NvpWertEUR = Runden(MathRound(mWVERTRAG.WVre_brutto * WKurs, 2))
        End If
        ' Same Programmoptionen.PARKM1.x2 choice as in Delete_WVERTRAG, but as a difference: the
        ' new values at WKurs minus oWVERTRAG's stored values at WKursAlt.
        Select Case Programmoptionen.PARKM1.x2
            Case "N"
                NtWert = Runden(MathRound(mWVERTRAG.WVnt_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnt_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_brutto * WKursAlt, 2))
            Case "J"
                NtWert = Runden(MathRound(mWVERTRAG.WVnvp_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnvp_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnvp_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnvp_brutto * WKursAlt, 2))
            Case "A"
                NtWert = Runden(MathRound(mWVERTRAG.WVnpr_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnpr_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnpr_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnpr_brutto * WKursAlt, 2))
        End Select

        mGEWERKE = New GEWERKE
        ' Keys come from the stored row. If the update moved the record to another WVbaulos,
        ' WVgewgruppe or WVgewerknr, the whole difference is applied to the GEWERKE row it
        ' belonged to before.
        mGEWERKE = mGEWERKE.Read_GEWERKE(oWVERTRAG.WVprojektnr, oWVERTRAG.WVbaulos, oWVERTRAG.WVgewgruppe, oWVERTRAG.WVgewerknr)
        mGEWERKE.GEWvs_netto = mGEWERKE.GEWvs_netto + PrWert
        mGEWERKE.GEWvs_brutto = mGEWERKE.GEWvs_brutto + VpWert
        mGEWERKE.GEWvs_ust = mGEWERKE.GEWvs_brutto - mGEWERKE.GEWvs_netto
        mGEWERKE.GEWnt_netto = mGEWERKE.GEWnt_netto + NtWert
        mGEWERKE.GEWnt_brutto = mGEWERKE.GEWnt_brutto + NtWertBR
        mGEWERKE.GEWnt_ust = mGEWERKE.GEWnt_brutto - mGEWERKE.GEWnt_netto
        ' pr and vp totals move by new minus old; for example, GEWpr_netto 10000 with PrWertEUR
        ' 650 and PrWertEURAlt 600 becomes 10050.
        mGEWERKE.GEWpr_netto = mGEWERKE.GEWpr_netto + PrWertEUR - PrWertEURAlt
        mGEWERKE.GEWpr_brutto = mGEWERKE.GEWpr_brutto + NPrWert - NPrWertAlt
        mGEWERKE.GEWpr_ust = mGEWERKE.GEWpr_brutto - mGEWERKE.GEWpr_netto
        mGEWERKE.GEWvp_netto = mGEWERKE.GEWvp_netto + NVpWert - NVpWertAlt
        mGEWERKE.GEWvp_brutto = mGEWERKE.GEWvp_brutto + NvpWertEUR - NvpWertEURAlt
        mGEWERKE.GEWvp_ust = mGEWERKE.GEWvp_brutto - mGEWERKE.GEWvp_netto
        ' Exit Function yields the Boolean default False, even though the WVERTRAG row has already
        ' been saved.
        If Not mGEWERKE.Update_GEWERKE(mGEWERKE) Then Exit Function

        If gPJAgen <> "N" Then
            ' Called in "UPD" mode; its result is kept in gPJAgenDone and does not affect the
            ' return value.
            gPJAgenDone = PJA_erzeugen(mWVERTRAG.WVprojektnr, mWVERTRAG.WVwvnr, mWVERTRAG.WVadnr, mWVERTRAG.WVbauleiter, mWVERTRAG.WVarbeitenCode, "UPD", mWVERTRAG.WVgewgruppe)
        End If

        'STimmt projektadresse stimmt mit WVadnr überein
        If Not oWVERTRAG.WVadnr = mWVERTRAG.WVadnr Then
            ' Every ER row whose ERwvnr is this WVwvnr takes over the new address number. A
            ' failure here returns False after WVERTRAG and GEWERKE have already been updated.
            x = "UPDATE ER set ERadnr = " & gAZ & mWVERTRAG.WVadnr & gAZ & " WHERE ERwvnr = " & mWVERTRAG.WVwvnr
            Command = New OleDbCommand(x, gCnn)
            If Not OleCommand(Command, "ER") Then Return False
        End If

        Return True
' Any runtime error ends here with a message and False; statements that already ran before the
' error stay in the database.
Err_WVERTRAG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG")
        Return False
    End Function
    ''' <summary>
    ''' A narrower update that writes only the nt pair and the recomputed pr, vp, npr and nvp pairs,
    ''' then adjusts GEWERKE with the same new-minus-old rules as Update_WVERTRAG. It skips
    ''' CheckAEDA, Replace_Az, the rate lookup, PJA_erzeugen and ER. WVwkurs therefore stays the
    ''' caller's value, and WKurs equals WKursAlt throughout.
    ''' </summary>
    Public Function Update_WVERTRAG_NT(ByVal mWVERTRAG As WVERTRAG) As Boolean
        Dim Command As OleDbCommand
        Dim x As String
        Dim oWVERTRAG As New WVERTRAG
        Dim PrWert As Double
        Dim PrWertEUR As Double
        Dim VpWert As Double
        Dim NPrWert As Double
        Dim NVpWert As Double
        Dim NtWert As Double
        Dim NtWertBR As Double
        Dim NvpWertEUR As Double
        Dim PrWertEURAlt As Double
        Dim NPrWertAlt As Double
        Dim NVpWertAlt As Double
        Dim NvpWertEURAlt As Double
        Dim WKurs As Double
        Dim WKursAlt As Double
        Dim mGEWERKE As GEWERKE

        On Error GoTo Err_WVERTRAG

        ' The stored row supplies the old nt pair, the old npr and nvp pairs, and, for status "*",
        ' the old re pair with its own rate.
        oWVERTRAG = oWVERTRAG.Read_WVERTRAG(mWVERTRAG.WVwvnr)
        ' Taken before Prognose_berechnen overwrites the pr/vp fields; since no new rate is
        ' fetched, the same value is used as WKurs further down.
        WKursAlt = mWVERTRAG.WVwkurs
        PrWertEURAlt = Runden(MathRound(mWVERTRAG.WVpr_netto * WKursAlt, 2))
        NPrWertAlt = Runden(MathRound(mWVERTRAG.WVpr_brutto * WKursAlt, 2))
        NVpWertAlt = Runden(MathRound(mWVERTRAG.WVvp_netto * WKursAlt, 2))
        NvpWertEURAlt = Runden(MathRound(mWVERTRAG.WVvp_brutto * WKursAlt, 2))
        If oWVERTRAG.WVstatus = "*" Then
            PrWertEURAlt = Runden(MathRound(oWVERTRAG.WVre_netto * oWVERTRAG.WVwkurs, 2))
            NPrWertAlt = Runden(MathRound(oWVERTRAG.WVre_brutto * oWVERTRAG.WVwkurs, 2))
            NVpWertAlt = Runden(MathRound(oWVERTRAG.WVre_netto * oWVERTRAG.WVwkurs, 2))
            NvpWertEURAlt = Runden(MathRound(oWVERTRAG.WVre_brutto * oWVERTRAG.WVwkurs, 2))
        End If

        ' The values from Prognose_berechnen replace the object's pr, vp, npr and nvp pairs before
        ' the UPDATE stores them.
        rPJ = rPJ.Read_PROJEKT(mWVERTRAG.WVprojektnr)
        Dim mWerte As Double() = Prognose_berechnen(mWVERTRAG, False)
        mWVERTRAG.WVpr_netto = mWerte(1)
        mWVERTRAG.WVpr_brutto = mWerte(2)
        mWVERTRAG.WVvp_netto = mWerte(3)
        mWVERTRAG.WVvp_brutto = mWerte(4)
        mWVERTRAG.WVnpr_netto = mWerte(5)
        mWVERTRAG.WVnpr_brutto = mWerte(6)
        mWVERTRAG.WVnvp_netto = mWerte(7)
        mWVERTRAG.WVnvp_brutto = mWerte(8)

        ' Every value here is a number concatenated between gAZ, so the command needs no
        ' parameters.
        x = "UPDATE WVERTRAG set " & _
        "WVnt_netto = " & gAZ & StrFld(mWVERTRAG.WVnt_netto) & gAZ & "" & _
        ", WVnt_brutto = " & gAZ & StrFld(mWVERTRAG.WVnt_brutto) & gAZ & "" & _
        ", WVpr_netto = " & gAZ & StrFld(mWVERTRAG.WVpr_netto) & gAZ & "" & _
        ", WVpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVpr_brutto) & gAZ & "" & _
        ", WVnpr_netto = " & gAZ & StrFld(mWVERTRAG.WVnpr_netto) & gAZ & "" & _
        ", WVnpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVnpr_brutto) & gAZ & "" & _
        ", WVvp_netto = " & gAZ & StrFld(mWVERTRAG.WVvp_netto) & gAZ & "" & _
        ", WVvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVvp_brutto) & gAZ & "" & _
        ", WVnvp_netto = " & gAZ & StrFld(mWVERTRAG.WVnvp_netto) & gAZ & "" & _
        ", WVnvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVnvp_brutto) & gAZ & "" & _
        "  WHERE WVwvnr = " & mWVERTRAG.WVwvnr

        Command = New OleDbCommand(x, gCnn)
        If Not OleCommand(Command, "WVERTRAG") Then Return False
        'Gewerk update
        WKurs = mWVERTRAG.WVwkurs
        ' Only nt enters the vs totals here, because the vs pair is not rewritten. Example: a
        ' stored WVnt_netto of 200 and a new one of 300 at rate 1.0 give PrWert 100, and with "N"
        ' NtWert is the same 100.
        PrWert = Runden(MathRound(mWVERTRAG.WVnt_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_netto * WKursAlt, 2))
        VpWert = Runden(MathRound(mWVERTRAG.WVnt_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_brutto * WKursAlt, 2))
        PrWertEUR = Runden(MathRound(mWVERTRAG.WVpr_netto * WKurs, 2))
        NPrWert = Runden(MathRound(mWVERTRAG.WVpr_brutto * WKurs, 2))
        NVpWert = Runden(MathRound(mWVERTRAG.WVvp_netto * WKurs, 2))
        NvpWertEUR = Runden(MathRound(mWVERTRAG.WVvp_brutto * WKurs, 2))
        ' As in Update_WVERTRAG, the new status picks the re pair or the pr/vp values, while the
        ' Alt figures followed the stored status.
        If mWVERTRAG.WVstatus = "*" Then
            PrWertEUR = Runden(MathRound(mWVERTRAG.WVre_netto * WKurs, 2))
            NPrWert = Runden(MathRound(mWVERTRAG.WVre_brutto * WKurs, 2))
            NVpWert = Runden(MathRound(mWVERTRAG.WVre_netto * WKurs, 2))
            NvpWertEUR = Runden(MathRound(mWVERTRAG.WVre_brutto * WKurs, 2))
        End If
        ' Same Programmoptionen.PARKM1.x2 switch as the other methods, each case computed as new
        ' at WKurs minus stored at WKursAlt.
        Select Case Programmoptionen.PARKM1.x2
            Case "N"
                NtWert = Runden(MathRound(mWVERTRAG.WVnt_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnt_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnt_brutto * WKursAlt, 2))
            Case "J"
                NtWert = Runden(MathRound(mWVERTRAG.WVnvp_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnvp_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnvp_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnvp_brutto * WKursAlt, 2))
            Case "A"
                NtWert = Runden(MathRound(mWVERTRAG.WVnpr_netto * WKurs, 2) - MathRound(oWVERTRAG.WVnpr_netto * WKursAlt, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnpr_brutto * WKurs, 2) - MathRound(oWVERTRAG.WVnpr_brutto * WKursAlt, 2))

        End Select

        mGEWERKE = New GEWERKE
        ' The stored row's keys locate the GEWERKE row, whose vs, nt, pr and vp totals and _ust
        ' fields change exactly as in Update_WVERTRAG.
        mGEWERKE = mGEWERKE.Read_GEWERKE(oWVERTRAG.WVprojektnr, oWVERTRAG.WVbaulos, oWVERTRAG.WVgewgruppe, oWVERTRAG.WVgewerknr)
        mGEWERKE.GEWvs_netto = mGEWERKE.GEWvs_netto + PrWert
        mGEWERKE.GEWvs_brutto = mGEWERKE.GEWvs_brutto + VpWert
        mGEWERKE.GEWvs_ust = mGEWERKE.GEWvs_brutto - mGEWERKE.GEWvs_netto
        mGEWERKE.GEWnt_netto = mGEWERKE.GEWnt_netto + NtWert
        mGEWERKE.GEWnt_brutto = mGEWERKE.GEWnt_brutto + NtWertBR
        mGEWERKE.GEWnt_ust = mGEWERKE.GEWnt_brutto - mGEWERKE.GEWnt_netto
        mGEWERKE.GEWpr_netto = mGEWERKE.GEWpr_netto + PrWertEUR - PrWertEURAlt
        mGEWERKE.GEWpr_brutto = mGEWERKE.GEWpr_brutto + NPrWert - NPrWertAlt
        mGEWERKE.GEWpr_ust = mGEWERKE.GEWpr_brutto - mGEWERKE.GEWpr_netto
        mGEWERKE.GEWvp_netto = mGEWERKE.GEWvp_netto + NVpWert - NVpWertAlt
        mGEWERKE.GEWvp_brutto = mGEWERKE.GEWvp_brutto + NvpWertEUR - NvpWertEURAlt
        mGEWERKE.GEWvp_ust = mGEWERKE.GEWvp_brutto - mGEWERKE.GEWvp_netto
        ' A failed Update_GEWERKE yields False while the WVERTRAG row stays updated.
        If Not mGEWERKE.Update_GEWERKE(mGEWERKE) Then Exit Function
        Return True
Err_WVERTRAG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG")
        Return False
    End Function

    ''' <summary>
    ''' Stores the eight pr, vp, npr and nvp columns exactly as the object holds them, with no
    ''' recalculation, no rate conversion and no change to GEWERKE. Returns False only when
    ''' OleCommand reports failure or an error occurs.
    ''' </summary>
    Public Function Update_WVERTRAG_PR(ByVal mWVERTRAG As WVERTRAG) As Boolean
        Dim Command As OleDbCommand
        Dim x As String
        Dim oWVERTRAG As New WVERTRAG

        On Error GoTo Err_WVERTRAG

        ' Numeric values only, each concatenated between gAZ after StrFld; the row is chosen by
        ' WVwvnr.
        x = ("UPDATE WVERTRAG set WVpr_netto = " & gAZ & StrFld(mWVERTRAG.WVpr_netto) & gAZ & "" & _
        ", WVpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVpr_brutto) & gAZ & "" & _
        ", WVnpr_netto = " & gAZ & StrFld(mWVERTRAG.WVnpr_netto) & gAZ & "" & _
        ", WVnpr_brutto = " & gAZ & StrFld(mWVERTRAG.WVnpr_brutto) & gAZ & "" & _
        ", WVvp_netto = " & gAZ & StrFld(mWVERTRAG.WVvp_netto) & gAZ & "" & _
        ", WVvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVvp_brutto) & gAZ & "" & _
        ", WVnvp_netto = " & gAZ & StrFld(mWVERTRAG.WVnvp_netto) & gAZ & "" & _
        ", WVnvp_brutto = " & gAZ & StrFld(mWVERTRAG.WVnvp_brutto) & gAZ & "" & _
        "  WHERE WVwvnr = " & mWVERTRAG.WVwvnr)

        Command = New OleDbCommand(x, gCnn)
        If Not OleCommand(Command, "WVERTRAG") Then Return False

        Return True
Err_WVERTRAG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG")
        Return False
    End Function

    ''' <summary>
    ''' Writes only WVbauleiter for one row; no other column, stamp or related table changes here.
    ''' </summary>
    Public Function Update_WVERTRAG_bauleiter(ByVal mWVERTRAG As WVERTRAG) As Boolean
        Dim Command As OleDbCommand
        Dim x As String
        Dim oWVERTRAG As New WVERTRAG

        On Error GoTo Err_WVERTRAG

        x = ("UPDATE WVERTRAG set WVbauleiter = " & gAZ & StrFld(mWVERTRAG.WVbauleiter) & gAZ & "" & _
        "  WHERE WVwvnr = " & mWVERTRAG.WVwvnr)

        Command = New OleDbCommand(x, gCnn)
        If Not OleCommand(Command, "WVERTRAG") Then Return False

        Return True
Err_WVERTRAG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG")
        Return False
    End Function


    ''' <summary>
    ''' Inserts a new WVERTRAG row and adds its full contribution to the matching GEWERKE row. If
    ''' gPJAgen is not "N" and the user confirms, it then creates PROJEKT_AD entries through
    ''' PJA_erzeugen. Unlike Update_WVERTRAG, it fetches the rate before Prognose_berechnen, and it
    ''' sets both the creation and the change stamps to Now and gWinUser. The caller supplies
    ''' WVwvnr, and an existing key is reported with its own message.
    ''' </summary>
    Public Function Insert_WVERTRAG(ByVal mWVERTRAG As WVERTRAG) As Boolean
        Dim Command As OleDbCommand
        Dim x As String
        Dim PrWert As Double
        Dim PrWertBR As Double
        Dim VpWert As Double
        Dim VpWertBR As Double
        Dim NPrWert As Double
        Dim NVpWert As Double
        Dim NtWert As Double
        Dim NtWertBR As Double
        Dim mGEWERKE As GEWERKE

        On Error GoTo Err_WVERTRAG

        ' Same normalization as in Update_WVERTRAG: anything but "*" becomes a single space.
        If Not mWVERTRAG.WVloek = "*" Then mWVERTRAG.WVloek = " "
        Replace_Az(mWVERTRAG)
        ' The rate is set on the object before the INSERT, so the stored WVwkurs and the GEWERKE
        ' amounts below use the same value.
        mWVERTRAG.WVwkurs = GetWährungskurs(gPJwcd, mWVERTRAG.WVwcode, mWVERTRAG.WVvertragsdat)
        rPJ = rPJ.Read_PROJEKT(mWVERTRAG.WVprojektnr)
        ' Replaces whatever the caller set in the pr, vp, npr and nvp pairs: elements 1 to 8 in
        ' that order, each netto before brutto.
        Dim mWerte As Double() = Prognose_berechnen(mWVERTRAG, False)
        mWVERTRAG.WVpr_netto = mWerte(1)
        mWVERTRAG.WVpr_brutto = mWerte(2)
        mWVERTRAG.WVvp_netto = mWerte(3)
        mWVERTRAG.WVvp_brutto = mWerte(4)
        mWVERTRAG.WVnpr_netto = mWerte(5)
        mWVERTRAG.WVnpr_brutto = mWerte(6)
        mWVERTRAG.WVnvp_netto = mWerte(7)
        mWVERTRAG.WVnvp_brutto = mWerte(8)

        ' The command exists before the SQL so TextParam can append parameters. The column list
        ' and the VALUES list must keep the same order, and within VALUES the TextParam calls fix
        ' the parameter order.
        Command = New OleDbCommand(String.Empty, gCnn)
        x = ("INSERT INTO WVERTRAG (WVwvnr, WVprojektnr, WVbaulos, WVgewgruppe, WVgewerknr, WVadnr, WVvertragsnr" & _
        ", WVvertragsdat, WVangebotnr, WVangebotdat, WVvs_netto, WVustproz, WVvs_brutto, WVreermittlung" & _
        ", WVskontotage1, WVskonto1, WVskontotage2, WVskonto2, WVzahlziel, WVzahlzielTR, WVeavorlagenr" & _
        ", WVabnahmedatum, WVgarantie, WVnt_netto, WVnt_brutto, WVvorlagedok, WVgfnummer, WVgfnrpos" & _
        ", WVgfnummer2, WVgfnrpos2, WVstatus, WVpr_netto, WVpr_brutto, WVre_netto, WVre_brutto" & _
        ", WVza_netto, WVza_brutto, WVvp_netto, WVvp_brutto, WVnpr_netto, WVnpr_brutto, WVnvp_netto" & _
        ", WVnvp_brutto, WVbemerkung, WVarbeiten, WVarbeitenCode, WVmemo1, WVmemo2, WVmemo3, WVvergabe" & _
        ", WVtrfrist, WVsrfrist, WVarbbeginn, WVfertigstellung, WVbauleiter, WVlaufzeitBG" & _
        ", WVhaftrl, WVhaftrlbez, WVintern, WVdgnrchk, WVwcode, WVwkurs, WVeinbehalte" & _
        ", WVrevCharge, WVhaftrldat, WVloek, WVaeda, WVaeuser, WVerda, WVeruser)" & _
        " VALUES (" & gAZ & mWVERTRAG.WVwvnr & gAZ & ", " & gAZ & mWVERTRAG.WVprojektnr & gAZ & ", " & _
        TextParam(Command, mWVERTRAG.WVbaulos) & ", " & TextParam(Command, mWVERTRAG.WVgewgruppe) & ", " & TextParam(Command, mWVERTRAG.WVgewerknr) & ", " & _
        gAZ & mWVERTRAG.WVadnr & gAZ & ", " & TextParam(Command, mWVERTRAG.WVvertragsnr) & ", " & gAZ & mWVERTRAG.WVvertragsdat & gAZ & ", " & _
        TextParam(Command, mWVERTRAG.WVangebotnr) & ", " & gAZ & mWVERTRAG.WVangebotdat & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVvs_netto) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVustproz) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVvs_brutto) & gAZ & ", " & TextParam(Command, mWVERTRAG.WVreermittlung) & ", " & _
        gAZ & mWVERTRAG.WVskontotage1 & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVskonto1) & gAZ & ", " & gAZ & mWVERTRAG.WVskontotage2 & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVskonto2) & gAZ & ", " & gAZ & mWVERTRAG.WVzahlziel & gAZ & ", " & gAZ & mWVERTRAG.WVzahlzielTR & gAZ & ", " & _
        TextParam(Command, mWVERTRAG.WVeavorlagenr) & ", " & gAZ & mWVERTRAG.WVabnahmedatum & gAZ & ", " & gAZ & mWVERTRAG.WVgarantie & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVnt_netto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVnt_brutto) & gAZ & ", " & TextParam(Command, mWVERTRAG.WVvorlagedok) & ", " & _
        gAZ & mWVERTRAG.WVgfnummer & gAZ & ", " & gAZ & mWVERTRAG.WVgfnrpos & gAZ & ", " & gAZ & mWVERTRAG.WVgfnummer2 & gAZ & ", " & _
        gAZ & mWVERTRAG.WVgfnrpos2 & gAZ & ", " & TextParam(Command, mWVERTRAG.WVstatus) & ", " & gAZ & StrFld(mWVERTRAG.WVpr_netto) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVpr_brutto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVre_netto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVre_brutto) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVza_netto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVza_brutto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVvp_netto) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVvp_brutto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVnpr_netto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVnpr_brutto) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVnvp_netto) & gAZ & ", " & gAZ & StrFld(mWVERTRAG.WVnvp_brutto) & gAZ & ", " & TextParam(Command, mWVERTRAG.WVbemerkung) & ", " & _
        TextParam(Command, mWVERTRAG.WVarbeiten) & ", " & TextParam(Command, mWVERTRAG.WVarbeitenCode) & ", " & TextParam(Command, mWVERTRAG.WVmemo1) & ", " & _
        TextParam(Command, mWVERTRAG.WVmemo2) & ", " & TextParam(Command, mWVERTRAG.WVmemo3) & ", " & gAZ & mWVERTRAG.WVvergabe & gAZ & ", " & _
        gAZ & mWVERTRAG.WVtrfrist & gAZ & ", " & gAZ & mWVERTRAG.WVsrfrist & gAZ & ", " & TextParam(Command, mWVERTRAG.WVarbbeginn) & ", " & _
        TextParam(Command, mWVERTRAG.WVfertigstellung) & ", " & gAZ & mWVERTRAG.WVbauleiter & gAZ & ", " & gAZ & mWVERTRAG.WVlaufzeitBG & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVhaftrl) & gAZ & ", " & TextParam(Command, mWVERTRAG.WVhaftrlbez) & ", " & TextParam(Command, mWVERTRAG.WVintern) & ", " & _
        TextParam(Command, mWVERTRAG.WVdgnrchk) & ", " & TextParam(Command, mWVERTRAG.WVwcode) & ", " & gAZ & StrFld(mWVERTRAG.WVwkurs) & gAZ & ", " & _
        gAZ & StrFld(mWVERTRAG.WVeinbehalte) & gAZ & ", " & TextParam(Command, mWVERTRAG.WVrevCharge) & ", " & gAZ & mWVERTRAG.WVhaftrldat & gAZ & ", " & _
        TextParam(Command, mWVERTRAG.WVloek) & ", " & gAZ & Now() & gAZ & ", " & TextParam(Command, gWinUser) & ", " & gAZ & Now() & gAZ & ", " & TextParam(Command, gWinUser) & ")")

        ' Set after every parameter is in place, so the markers and the parameter list match.
        Command.CommandText = x
        If Not OleCommand(Command, "WVERTRAG") Then Return False

        ' Full contributions rather than differences, since there is no earlier row. Example: a vs
        ' of 1000 and nt of 0 at rate 1.0 add 1000 to GEWvs_netto; with gPJwcd "CHF", Runden then
        ' rounds to steps of 0.05.
        PrWert = Runden(MathRound((mWVERTRAG.WVvs_netto + mWVERTRAG.WVnt_netto) * mWVERTRAG.WVwkurs, 2))
        VpWert = Runden(MathRound((mWVERTRAG.WVvs_brutto + mWVERTRAG.WVnt_brutto) * mWVERTRAG.WVwkurs, 2))
        PrWertBR = Runden(MathRound(mWVERTRAG.WVpr_netto * mWVERTRAG.WVwkurs, 2))
        VpWertBR = Runden(MathRound(mWVERTRAG.WVpr_brutto * mWVERTRAG.WVwkurs, 2))
        NPrWert = Runden(MathRound(mWVERTRAG.WVvp_netto * mWVERTRAG.WVwkurs, 2))
        NVpWert = Runden(MathRound(mWVERTRAG.WVvp_brutto * mWVERTRAG.WVwkurs, 2))
        ' Status "*" adds the re pair instead of the pr and vp values, matching what
        ' Delete_WVERTRAG subtracts for such a row.
        If mWVERTRAG.WVstatus = "*" Then
            PrWertBR = Runden(MathRound(mWVERTRAG.WVre_netto * mWVERTRAG.WVwkurs, 2))
            VpWertBR = Runden(MathRound(mWVERTRAG.WVre_brutto * mWVERTRAG.WVwkurs, 2))
            NPrWert = Runden(MathRound(mWVERTRAG.WVre_netto * mWVERTRAG.WVwkurs, 2))
            NVpWert = Runden(MathRound(mWVERTRAG.WVre_brutto * mWVERTRAG.WVwkurs, 2))
        End If
        ' The nt source is chosen as in the other methods; any other value of
        ' Programmoptionen.PARKM1.x2 adds nothing to the nt totals.
        Select Case Programmoptionen.PARKM1.x2
            Case "N"
                NtWert = Runden(MathRound(mWVERTRAG.WVnt_netto * mWVERTRAG.WVwkurs, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnt_brutto * mWVERTRAG.WVwkurs, 2))
            Case "J"
                NtWert = Runden(MathRound(mWVERTRAG.WVnvp_netto * mWVERTRAG.WVwkurs, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnvp_brutto * mWVERTRAG.WVwkurs, 2))
            Case "A"
                NtWert = Runden(MathRound(mWVERTRAG.WVnpr_netto * mWVERTRAG.WVwkurs, 2))
                NtWertBR = Runden(MathRound(mWVERTRAG.WVnpr_brutto * mWVERTRAG.WVwkurs, 2))
        End Select



        mGEWERKE = New GEWERKE
        ' Looked up with the new row's keys after the INSERT, so a failure from here on leaves the
        ' WVERTRAG row saved without its GEWERKE contribution.
        mGEWERKE = mGEWERKE.Read_GEWERKE(mWVERTRAG.WVprojektnr, mWVERTRAG.WVbaulos, mWVERTRAG.WVgewgruppe, mWVERTRAG.WVgewerknr)
        mGEWERKE.GEWvs_netto = mGEWERKE.GEWvs_netto + PrWert
        mGEWERKE.GEWvs_brutto = mGEWERKE.GEWvs_brutto + VpWert
        mGEWERKE.GEWvs_ust = mGEWERKE.GEWvs_brutto - mGEWERKE.GEWvs_netto
        mGEWERKE.GEWnt_netto = mGEWERKE.GEWnt_netto + NtWert
        mGEWERKE.GEWnt_brutto = mGEWERKE.GEWnt_brutto + NtWertBR
        mGEWERKE.GEWnt_ust = mGEWERKE.GEWnt_brutto - mGEWERKE.GEWnt_netto
        mGEWERKE.GEWpr_netto = mGEWERKE.GEWpr_netto + PrWertBR
        mGEWERKE.GEWpr_brutto = mGEWERKE.GEWpr_brutto + VpWertBR
        mGEWERKE.GEWpr_ust = mGEWERKE.GEWpr_brutto - mGEWERKE.GEWpr_netto
        mGEWERKE.GEWvp_netto = mGEWERKE.GEWvp_netto + NPrWert
        mGEWERKE.GEWvp_brutto = mGEWERKE.GEWvp_brutto + NVpWert
        mGEWERKE.GEWvp_ust = mGEWERKE.GEWvp_brutto - mGEWERKE.GEWvp_netto
        ' Exit Function yields False while the inserted row stays in WVERTRAG.
        If Not mGEWERKE.Update_GEWERKE(mGEWERKE) Then Exit Function

        If gPJAgen <> "N" Then
            ' The user is asked on every insert; answering No skips PJA_erzeugen, and gPJAgenDone
            ' keeps its previous value.
            If MsgBox("Unternehmer mit Gewerk in Projektadressen übernehmen?", MsgBoxStyle.YesNo, "Liste Projektadressen") = MsgBoxResult.Yes Then
                gPJAgenDone = PJA_erzeugen(mWVERTRAG.WVprojektnr, mWVERTRAG.WVwvnr, mWVERTRAG.WVadnr, mWVERTRAG.WVbauleiter, mWVERTRAG.WVarbeitenCode, "NEW", mWVERTRAG.WVgewgruppe)
            End If
        End If

        Return True
Err_WVERTRAG:
        ' DupKeyError inspects the error text; a matching error, such as an existing WVwvnr, gets
        ' a fixed message, and any other error shows its number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a new WVERTRAG filled from the row with the given number, or Nothing when no row has
    ''' that number or an error occurs. Each column passes through CheckDBNull with the type tag of
    ''' its target property, and the extra SumVerr column fills _SumVerr.
    ''' </summary>
    Public Function Read_WVERTRAG(ByVal nWVwvnr As Long) As WVERTRAG
        Dim mWVERTRAG As New WVERTRAG
        On Error GoTo Err_WVERTRAG
        Dim Command As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim x As String

        ' The correlated subquery sums ERWnetto over the ER_VERR rows whose ERWwvnr2 equals this
        ' WVwvnr and whose ERWabgerechnet is '0'. When none match, SUM yields NULL, which passes
        ' through CheckDBNull like any other column.
        x = "SELECT WVERTRAG.*, (SELECT SUM(ERWnetto) from ER_VERR WHERE WVERTRAG.WVwvnr = ER_VERR.ERWwvnr2 And ERWabgerechnet = '0') as SumVerr " & _
        " FROM WVERTRAG WHERE WVwvnr = " & nWVwvnr
        Command = New OleDbCommand(x, gCnn)

        Reader = Command.ExecuteReader()
        ' Read moves to the first row, and HasRows then tells a found row from a missing one; only
        ' that first row is copied.
        Reader.Read()
        If Reader.HasRows Then
            mWVERTRAG.WVwvnr = CheckDBNull(Reader("WVwvnr"), enumObjectType.LngType)
            mWVERTRAG.WVprojektnr = CheckDBNull(Reader("WVprojektnr"), enumObjectType.LngType)
            mWVERTRAG.WVbaulos = CheckDBNull(Reader("WVbaulos"), enumObjectType.StrType)
            mWVERTRAG.WVgewgruppe = CheckDBNull(Reader("WVgewgruppe"), enumObjectType.StrType)
            mWVERTRAG.WVgewerknr = CheckDBNull(Reader("WVgewerknr"), enumObjectType.StrType)
            mWVERTRAG.WVadnr = CheckDBNull(Reader("WVadnr"), enumObjectType.LngType)
            mWVERTRAG.WVvertragsnr = CheckDBNull(Reader("WVvertragsnr"), enumObjectType.StrType)
            mWVERTRAG.WVvertragsdat = CheckDBNull(Reader("WVvertragsdat"), enumObjectType.DatType)
            mWVERTRAG.WVangebotnr = CheckDBNull(Reader("WVangebotnr"), enumObjectType.StrType)
            mWVERTRAG.WVangebotdat = CheckDBNull(Reader("WVangebotdat"), enumObjectType.DatType)
            mWVERTRAG.WVvs_netto = CheckDBNull(Reader("WVvs_netto"), enumObjectType.CurType)
            mWVERTRAG.WVustproz = CheckDBNull(Reader("WVustproz"), enumObjectType.CurType)
            mWVERTRAG.WVvs_brutto = CheckDBNull(Reader("WVvs_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVreermittlung = CheckDBNull(Reader("WVreermittlung"), enumObjectType.StrType)
            mWVERTRAG.WVskontotage1 = CheckDBNull(Reader("WVskontotage1"), enumObjectType.LngType)
            mWVERTRAG.WVskonto1 = CheckDBNull(Reader("WVskonto1"), enumObjectType.CurType)
            mWVERTRAG.WVskontotage2 = CheckDBNull(Reader("WVskontotage2"), enumObjectType.LngType)
            mWVERTRAG.WVskonto2 = CheckDBNull(Reader("WVskonto2"), enumObjectType.CurType)
            mWVERTRAG.WVzahlziel = CheckDBNull(Reader("WVzahlziel"), enumObjectType.LngType)
            mWVERTRAG.WVzahlzielTR = CheckDBNull(Reader("WVzahlzielTR"), enumObjectType.LngType)
            mWVERTRAG.WVeavorlagenr = CheckDBNull(Reader("WVeavorlagenr"), enumObjectType.StrType)
            mWVERTRAG.WVabnahmedatum = CheckDBNull(Reader("WVabnahmedatum"), enumObjectType.DatType)
            mWVERTRAG.WVgarantie = CheckDBNull(Reader("WVgarantie"), enumObjectType.DatType)
            mWVERTRAG.WVnt_netto = CheckDBNull(Reader("WVnt_netto"), enumObjectType.CurType)
            mWVERTRAG.WVnt_brutto = CheckDBNull(Reader("WVnt_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVvorlagedok = CheckDBNull(Reader("WVvorlagedok"), enumObjectType.StrType)
            mWVERTRAG.WVgfnummer = CheckDBNull(Reader("WVgfnummer"), enumObjectType.LngType)
            mWVERTRAG.WVgfnrpos = CheckDBNull(Reader("WVgfnrpos"), enumObjectType.LngType)
            mWVERTRAG.WVgfnummer2 = CheckDBNull(Reader("WVgfnummer2"), enumObjectType.LngType)
            mWVERTRAG.WVgfnrpos2 = CheckDBNull(Reader("WVgfnrpos2"), enumObjectType.LngType)
            mWVERTRAG.WVstatus = CheckDBNull(Reader("WVstatus"), enumObjectType.StrType)
            mWVERTRAG.WVpr_netto = CheckDBNull(Reader("WVpr_netto"), enumObjectType.CurType)
            mWVERTRAG.WVpr_brutto = CheckDBNull(Reader("WVpr_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVre_netto = CheckDBNull(Reader("WVre_netto"), enumObjectType.CurType)
            mWVERTRAG.WVre_brutto = CheckDBNull(Reader("WVre_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVza_netto = CheckDBNull(Reader("WVza_netto"), enumObjectType.CurType)
            mWVERTRAG.WVza_brutto = CheckDBNull(Reader("WVza_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVvp_netto = CheckDBNull(Reader("WVvp_netto"), enumObjectType.CurType)
            mWVERTRAG.WVvp_brutto = CheckDBNull(Reader("WVvp_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVnpr_netto = CheckDBNull(Reader("WVnpr_netto"), enumObjectType.CurType)
            mWVERTRAG.WVnpr_brutto = CheckDBNull(Reader("WVnpr_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVnvp_netto = CheckDBNull(Reader("WVnvp_netto"), enumObjectType.CurType)
            mWVERTRAG.WVnvp_brutto = CheckDBNull(Reader("WVnvp_brutto"), enumObjectType.CurType)
            mWVERTRAG.WVbemerkung = CheckDBNull(Reader("WVbemerkung"), enumObjectType.StrType)
            mWVERTRAG.WVarbeiten = CheckDBNull(Reader("WVarbeiten"), enumObjectType.StrType)
            mWVERTRAG.WVarbeitenCode = CheckDBNull(Reader("WVarbeitenCode"), enumObjectType.StrType)
            mWVERTRAG.WVmemo1 = CheckDBNull(Reader("WVmemo1"), enumObjectType.StrType)
            mWVERTRAG.WVmemo2 = CheckDBNull(Reader("WVmemo2"), enumObjectType.StrType)
            mWVERTRAG.WVmemo3 = CheckDBNull(Reader("WVmemo3"), enumObjectType.StrType)
            mWVERTRAG.WVvergabe = CheckDBNull(Reader("WVvergabe"), enumObjectType.DatType)
            mWVERTRAG.WVtrfrist = CheckDBNull(Reader("WVtrfrist"), enumObjectType.LngType)
            mWVERTRAG.WVsrfrist = CheckDBNull(Reader("WVsrfrist"), enumObjectType.LngType)
            mWVERTRAG.WVarbbeginn = CheckDBNull(Reader("WVarbbeginn"), enumObjectType.StrType)
            mWVERTRAG.WVfertigstellung = CheckDBNull(Reader("WVfertigstellung"), enumObjectType.StrType)
            mWVERTRAG.WVbauleiter = CheckDBNull(Reader("WVbauleiter"), enumObjectType.LngType)
            mWVERTRAG.WVlaufzeitBG = CheckDBNull(Reader("WVlaufzeitBG"), enumObjectType.LngType)
            mWVERTRAG.WVhaftrl = CheckDBNull(Reader("WVhaftrl"), enumObjectType.CurType)
            mWVERTRAG.WVhaftrlbez = CheckDBNull(Reader("WVhaftrlbez"), enumObjectType.StrType)
            mWVERTRAG.WVintern = CheckDBNull(Reader("WVintern"), enumObjectType.StrType)
            mWVERTRAG.WVdgnrchk = CheckDBNull(Reader("WVdgnrchk"), enumObjectType.StrType)
            mWVERTRAG.WVwcode = CheckDBNull(Reader("WVwcode"), enumObjectType.StrType)
            mWVERTRAG.WVwkurs = CheckDBNull(Reader("WVwkurs"), enumObjectType.CurType)
            mWVERTRAG.WVeinbehalte = CheckDBNull(Reader("WVeinbehalte"), enumObjectType.CurType)
            mWVERTRAG.WVhaftrldat = CheckDBNull(Reader("WVhaftrldat"), enumObjectType.DatType)
            mWVERTRAG.WVrevCharge = CheckDBNull(Reader("WVrevCharge"), enumObjectType.StrType)
            ' SumVerr comes from the subquery, not from a WVERTRAG column.
            mWVERTRAG._SumVerr = CheckDBNull(Reader("SumVerr"), enumObjectType.CurType)
            mWVERTRAG.WVloek = CheckDBNull(Reader("WVloek"), enumObjectType.StrType)
            mWVERTRAG.WVaeda = CheckDBNull(Reader("WVaeda"), enumObjectType.DatType)
            mWVERTRAG.WVaeuser = CheckDBNull(Reader("WVaeuser"), enumObjectType.StrType)
            mWVERTRAG.WVerda = CheckDBNull(Reader("WVerda"), enumObjectType.DatType)
            mWVERTRAG.WVeruser = CheckDBNull(Reader("WVeruser"), enumObjectType.StrType)
        Else
            ' Nothing is the signal that no row has this number.
            mWVERTRAG = Nothing
        End If
        ' Closed on both paths, so gCnn is free for the next command.
        Reader.Close()
        Return mWVERTRAG
Err_WVERTRAG:
        ' Closes a reader left open by a failed field read. The function then returns Nothing, the
        ' same result as for a missing row, so a caller cannot tell the two cases apart.
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WVERTRAG")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces every double quote (Chr 34) with a single quote (Chr 39) in the listed text fields
    ''' and returns the same object. The parameter has no declared type, so it is an Object and the
    ''' property access is late bound. The changes land on the caller's instance because the
    ''' reference is passed. WVvorlagedok, WVstatus, WVhaftrlbez, WVintern, WVdgnrchk, WVwcode and
    ''' WVrevCharge are left as they are.
    ''' </summary>
    Private Function Replace_Az(ByVal mWVERTRAG) As WVERTRAG
        mWVERTRAG.WVbaulos = Replace(mWVERTRAG.WVbaulos, Chr(34), Chr(39))
        mWVERTRAG.WVgewgruppe = Replace(mWVERTRAG.WVgewgruppe, Chr(34), Chr(39))
        mWVERTRAG.WVgewerknr = Replace(mWVERTRAG.WVgewerknr, Chr(34), Chr(39))
        mWVERTRAG.WVvertragsnr = Replace(mWVERTRAG.WVvertragsnr, Chr(34), Chr(39))
        mWVERTRAG.WVangebotnr = Replace(mWVERTRAG.WVangebotnr, Chr(34), Chr(39))
        mWVERTRAG.WVreermittlung = Replace(mWVERTRAG.WVreermittlung, Chr(34), Chr(39))
        mWVERTRAG.WVeavorlagenr = Replace(mWVERTRAG.WVeavorlagenr, Chr(34), Chr(39))
        mWVERTRAG.WVbemerkung = Replace(mWVERTRAG.WVbemerkung, Chr(34), Chr(39))
        mWVERTRAG.WVarbeiten = Replace(mWVERTRAG.WVarbeiten, Chr(34), Chr(39))
        mWVERTRAG.WVarbeitenCode = Replace(mWVERTRAG.WVarbeitenCode, Chr(34), Chr(39))
        mWVERTRAG.WVmemo1 = Replace(mWVERTRAG.WVmemo1, Chr(34), Chr(39))
        mWVERTRAG.WVmemo2 = Replace(mWVERTRAG.WVmemo2, Chr(34), Chr(39))
        mWVERTRAG.WVmemo3 = Replace(mWVERTRAG.WVmemo3, Chr(34), Chr(39))
        mWVERTRAG.WVarbbeginn = Replace(mWVERTRAG.WVarbbeginn, Chr(34), Chr(39))
        mWVERTRAG.WVfertigstellung = Replace(mWVERTRAG.WVfertigstellung, Chr(34), Chr(39))
        mWVERTRAG.WVloek = Replace(mWVERTRAG.WVloek, Chr(34), Chr(39))
        mWVERTRAG.WVaeuser = Replace(mWVERTRAG.WVaeuser, Chr(34), Chr(39))
        mWVERTRAG.WVeruser = Replace(mWVERTRAG.WVeruser, Chr(34), Chr(39))
        Return mWVERTRAG
    End Function
    ''' <summary>
    ''' Adds one positional parameter holding value, with Nothing sent as an empty string, and
    ''' returns the "?" marker to place in the SQL. Each call must happen in the same order as its
    ''' marker appears in the statement.
    ''' </summary>
    Private Shared Function TextParam(ByVal cmd As OleDbCommand, ByVal value As String) As String
        cmd.Parameters.AddWithValue("?", If(value, String.Empty))
        Return "?"
    End Function
    ''' <summary>
    ''' When gPJwcd is "CHF", rounds to a multiple of 0.05 by scaling with 20: 12.34 × 20 = 246.8,
    ''' MathRound to 0 places gives 247, and 247 / 20 = 12.35. For any other gPJwcd, the value
    ''' passes through unchanged and keeps only the two-place rounding done by the callers.
    ''' </summary>
    Private Function Runden(ByVal nWert As Double) As Double
        If gPJwcd = "CHF" Then Runden = MathRound(nWert * 20, 0) / 20 Else Runden = nWert
    End Function

    ''' <summary>
    ''' Reads only WVadnr for the given WVwvnr without building a whole object. It returns 0 both
    ''' when no row matches and after an error, so 0 does not show which case occurred.
    ''' </summary>
    Public Shared Function GetF_WVadnr(ByVal nWVwvnr As Long) As Long
        On Error GoTo Err_WVERTRAG
        Dim Command As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim x As String

        x = "Select WVadnr from WVERTRAG WHERE WVwvnr = " & nWVwvnr & ";"
        Command = New OleDbCommand(x, gCnn)
        Reader = Command.ExecuteReader()
        ' The body returns on the first row, so the loop runs at most once, and the reader is
        ' closed before that return.
        Do While Reader.Read()
            Dim nWVadnr As Long = CheckDBNull(Reader("WVadnr"), enumObjectType.LngType)
            Reader.Close()
            Return nWVadnr
        Loop
        Reader.Close()
        Return 0
Err_WVERTRAG:
        ' Closes a reader still open after a failed read, then reports the error and returns 0.
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetF_WVadnr")
        Return 0
    End Function

End Class
