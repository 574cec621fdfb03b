' Holds one rental contract from the MVERTRAG table and moves it between the database and the
' application over the shared connection gCnn. Read_MVERTRAG loads a row together with values from
' four joined ADRESSE rows and the PROJEKT row. When the second index date has come due,
' Read_MVERTRAG hands the result to Mietvertrag_indexieren. Insert_MVERTRAG and Update_MVERTRAG
' first normalize the deletion flag, the due day and quote characters, then recompute the net and
' gross totals from the MVERTRAG_TOP rows before writing every column. Update_MVERTRAG also
' rereads the stored row and lets CheckAEDA compare change stamps, so callers should pass an
' object obtained from Read_MVERTRAG. The narrower updates write only index dates and totals, only
' the two gfn columns, or only the tops text, and each database method reports runtime errors in a
' message box and returns False or Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb

''' <summary>
''' Each instance is both a data record and the gateway to its table. The persistence methods take
''' the record to work on as a parameter instead of using Me, so a bare New MVERTRAG can serve as
''' the caller for Read_MVERTRAG, as Update_MVERTRAG does.
''' </summary>
Public Class MVERTRAG

    ''' <summary>
    ''' Contract number. It is the key in the WHERE clause of every statement here and the filter
    ''' for the MVERTRAG_TOP sums.
    ''' </summary>
    Private mMVKvertragsnr As Long
    Private mMVKprojektnr As Long
    Private mMVKtops As String
    Private mMVKadnr As Long
    Private mMVKadnr2 As Long
    Private mMVKadnr3 As Long
    Private mMVKadnr4 As Long
    Private mMVKvorlagenr As Long
    Private mMVKgfnummer As Long
    Private mMVKgfnrpos As Long
    Private mMVKsteuerbar As String
    Private mMVKdatum As Date
    Private mMVKbeginn As Date
    Private mMVKlaufzeit As Decimal
    Private mMVKende As Date
    Private mMVKuebergabe As Date
    Private mMVKkuendigung As Long
    Private mMVKkuendigung1 As Date
    Private mMVKkuendigung2 As Date
    Private mMVKindexanp0 As Date
    Private mMVKindexanp1 As Date
    Private mMVKindexanp2 As Date
    Private mMVKbkabgerechnet As Date
    Private mMVKvpi As String
    Private mMVKvpidatum As Date
    Private mMVKvpitoleranz As Decimal
    Private mMVKkaution As Decimal
    Private mMVKkautionArt As String
    Private mMVKkautionLfz As Date
    Private mMVKmietfaelligkeit As Long
    Private mMVKbemerkungen As String
    Private mMVKtopstatus As String
    Private mMVKkonto As String
    Private mMVKbankkonto As String
    Private mMVKbankIBAN As String
    Private mMVKbank As String
    Private mMVKbankbic As String
    Private mMVKanderkonto As String
    Private mMVKkautionBei As String
    Private mMVKhonorar As Decimal
    ''' <summary>
    ''' Deletion marker. Insert and Update store either "*" or a single space in it.
    ''' </summary>
    Private mMVKloek As String
    Private mMVKaeda As Date
    Private mMVKaeuser As String
    ''' <summary>
    ''' Creation stamp. Insert_MVERTRAG ignores the value held here and stores Now and gWinUser,
    ''' while Update_MVERTRAG writes this value back unchanged.
    ''' </summary>
    Private mMVKerda As Date
    Private mMVKeruser As String

    'locale Variablen -------------------------------------------
    Private m_ADsube As String
    ''' <summary>
    ''' Fields from here through m_PJbereich carry columns of the joined ADRESSE aliases and of
    ''' PROJEKT. Only Read_MVERTRAG fills them, and no SQL statement in this class writes them back.
    ''' </summary>
    Private m_ADsube2 As String
    Private m_ADsube3 As String
    Private m_ADsube4 As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJland As String
    Private m_PJbereich As String
    Private m_Docs As Long
    ''' <summary>
    ''' Set by Read_MVERTRAG when the second index date is due. It decides whether Read_MVERTRAG
    ''' passes the record through Mietvertrag_indexieren.
    ''' </summary>
    Private m_UPDATE As Boolean

    Private mMVKnetto As Decimal
    Private mMVKbrutto As Decimal
    Private mMVKnetto2 As Decimal
    Private mMVKbrutto2 As String
    Private mMVKvpiwert As Decimal
    Private mMVKbkrepf As Decimal
    Private mMVKrepf As Decimal
    Private mMVKmm1p As Decimal
    Private mMVKmm2p As Decimal
    Private mMVKmm3p As Decimal
    Private mMVKmm1b As Decimal
    Private mMVKmm2b As Decimal
    Private mMVKmm3b As Decimal
    Private mMVKmm1vd As Date
    Private mMVKmm2vd As Date
    Private mMVKmm3vd As Date
    Private mMVKmm1bd As Date
    Private mMVKmm2bd As Date
    Private mMVKmm3bd As Date
    Private mMVKmm1k As String
    Private mMVKmm2k As String
    Private mMVKmm3k As String
    Private mMVKzahlref As String
    Private mMVKvertkost As Decimal
    Private mMVKbenber As Integer
    Private mMVKintervall As String
    Private mMVKstrom As Decimal
    Private m_MwstProz As Decimal
    Private m_ADkontoDeb As String

    ''' <summary>
    ''' Removes the row whose MVKvertragsnr matches the passed record; all other properties of the
    ''' record are ignored. The statement touches only MVERTRAG, so rows in MVERTRAG_TOP stay in
    ''' place. Returns True only when OleCommand reports success.
    ''' </summary>
    Public Function Delete_MVERTRAG( _
    ByVal mMVERTRAG As MVERTRAG) _
    As Boolean
        ' Löschen eines MietVertrages durch BO Meldung
        ' ------------------------------------------------

        Dim myStr As String
        Dim MyCmd As OleDbCommand

        On Error GoTo Err_Delete_MVERTRAG

        ' The Long key is concatenated as plain digits, so 4711 gives "WHERE MVKvertragsnr =
        ' 4711".
        myStr = "DELETE FROM MVERTRAG " _
        & "WHERE MVKvertragsnr = " & mMVERTRAG.MVKvertragsnr

        MyCmd = New OleDbCommand(myStr, gCnn)

        ' A False from OleCommand is passed straight back. The handler below runs only for runtime
        ' errors raised in this method.
        If Not OleCommand(MyCmd, "MVERTRAG") Then Return False

        Delete_MVERTRAG = True
        Exit Function

Err_Delete_MVERTRAG:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG")
        Return False

    End Function
    ''' <summary>
    ''' Rewrites every column of the existing row from the passed record. The steps run in this
    ''' order: reread the stored row, let CheckAEDA compare change stamps, normalize the flag and
    ''' due day, turn double quotes into apostrophes, recompute the totals from the tops, then run
    ''' one UPDATE with twenty positional text parameters. Any early False leaves the row unchanged.
    ''' </summary>
    Public Function Update_MVERTRAG( _
    ByVal mMVERTRAG As MVERTRAG) As Boolean
        ' Update des MietVertrages
        ' ------------------------------------------------

        Dim myCmd As OleDbCommand
        Dim myStr As String
        Dim myMVERTRAG As MVERTRAG = New MVERTRAG
        Dim mySumVertrag As OleDbDataReader

        On Error GoTo Err_Update_MVERTRAG

        ' Die aktuellen Daten aus der Datenbank holen
        myMVERTRAG = myMVERTRAG.Read_MVERTRAG(mMVERTRAG.MVKvertragsnr)
        ' CheckAEDA receives the stored change stamp first and the caller's stamp second, and
        ' nothing is written when it answers False. Reading the private field of another instance
        ' compiles because both objects are MVERTRAG.
        If CheckAEDA(myMVERTRAG.mMVKaeda, mMVERTRAG.MVKaeda) = False _
        Then Return False

        ' Any flag other than "*" becomes a single space. This covers "x", an empty string, and
        ' also Nothing, because VB compares Nothing like an empty string.
        If mMVERTRAG.MVKloek <> "*" Then mMVERTRAG.MVKloek = " "
        ' A due day from 1 to 28 is kept, while 0 and anything above 28 become 1. For example, 31
        ' becomes 1 and 15 stays 15. Both tests are always evaluated because Or does not
        ' short-circuit.
        If mMVERTRAG.MVKmietfaelligkeit = 0 _
        Or mMVERTRAG.MVKmietfaelligkeit > 28 Then _
        mMVERTRAG.MVKmietfaelligkeit = 1
        ' Replace_Az changes the passed object in place, so its return value can be dropped. It
        ' must run before the AddTextParameter calls below read the text properties.
        Replace_Az(mMVERTRAG)

        ' Die Daten aus den Vertragstops berechnen

        myStr = "SELECT SUM(MVTnetto) as SumNetto, SUM(MVTbrutto) as SumBrutto" _
        & ", SUM(MVTnetto2) as SumNetto2, SUM(MVTbrutto2) as SumBrutto2" _
        & " FROM MVERTRAG_TOP" _
        & " where MVTvertragsnr = " & mMVERTRAG.MVKvertragsnr


        myCmd = New OleDbCommand(myStr, gCnn)
        ' Read must come before the column reads. HasRows is checked afterwards and is True for
        ' the single aggregate row.
        mySumVertrag = myCmd.ExecuteReader
        mySumVertrag.Read()
        If mySumVertrag.HasRows Then
            ' These sums replace any totals the caller set, so stored totals follow the current
            ' MVERTRAG_TOP rows. With two tops of net 500 and 300, MVKnetto becomes 800.
            mMVERTRAG.MVKnetto = CheckDBNull(mySumVertrag("SumNetto"), enumObjectType.IntType)
            mMVERTRAG.MVKbrutto = CheckDBNull(mySumVertrag("SumBrutto"), enumObjectType.IntType)
            mMVERTRAG.MVKnetto2 = CheckDBNull(mySumVertrag("SumNetto2"), enumObjectType.IntType)
            mMVERTRAG.MVKbrutto2 = CheckDBNull(mySumVertrag("SumBrutto2"), enumObjectType.IntType)
        End If
        ' The reader is closed before the next command runs on the same gCnn, because an
        ' OleDbConnection allows only one open data reader at a time.
        mySumVertrag.Close()

        ' Numbers and dates are embedded between gAZ delimiters, with decimals passed through
        ' StrFld first, while every free-text column is a ? marker. MVKaeda and MVKaeuser take Now
        ' and gWinUser, while MVKerda and MVKeruser are written back from the object.
        myStr = "UPDATE MVERTRAG set" _
        & " MVKvertragsnr = " & gAZ & mMVERTRAG.MVKvertragsnr & gAZ _
        & ", MVKadnr = " & gAZ & mMVERTRAG.MVKadnr & gAZ _
        & ", MVKadnr2 = " & gAZ & mMVERTRAG.MVKadnr2 & gAZ _
        & ", MVKadnr3 = " & gAZ & mMVERTRAG.MVKadnr3 & gAZ _
        & ", MVKadnr4 = " & gAZ & mMVERTRAG.MVKadnr4 & gAZ _
        & ", MVKvorlagenr = " & gAZ & mMVERTRAG.MVKvorlagenr & gAZ _
        & ", MVKprojektnr = " & gAZ & mMVERTRAG.MVKprojektnr & gAZ _
        & ", MVKtops = ?" _
        & ", MVKdatum = " & gAZ & mMVERTRAG.MVKdatum & gAZ _
        & ", MVKgfnummer = " & gAZ & mMVERTRAG.MVKgfnummer & gAZ _
        & ", MVKgfnrpos = " & gAZ & mMVERTRAG.MVKgfnrpos & gAZ _
        & ", MVKsteuerbar = ?" _
        & ", MVKbeginn = " & gAZ & mMVERTRAG.MVKbeginn & gAZ _
        & ", MVKlaufzeit = " & gAZ & StrFld(mMVERTRAG.MVKlaufzeit) & gAZ _
        & ", MVKkuendigung = " & gAZ & mMVERTRAG.MVKkuendigung & gAZ _
        & ", MVKkuendigung1 = " & gAZ & mMVERTRAG.MVKkuendigung1 & gAZ _
        & ", MVKkuendigung2 = " & gAZ & mMVERTRAG.MVKkuendigung2 & gAZ _
        & ", MVKindexanp0 = " & gAZ & mMVERTRAG.MVKindexanp0 & gAZ _
        & ", MVKindexanp1 = " & gAZ & mMVERTRAG.MVKindexanp1 & gAZ _
        & ", MVKindexanp2 = " & gAZ & mMVERTRAG.MVKindexanp2 & gAZ _
        & ", MVKbkabgerechnet = " & gAZ & mMVERTRAG.MVKbkabgerechnet & gAZ _
        & ", MVKuebergabe = " & gAZ & mMVERTRAG.MVKuebergabe & gAZ _
        & ", MVKende = " & gAZ & mMVERTRAG.MVKende & gAZ _
        & ", MVKvpi = ?" _
        & ", MVKvpidatum = " & gAZ & mMVERTRAG.MVKvpidatum & gAZ _
        & ", MVKvpitoleranz = " & gAZ & StrFld(mMVERTRAG.MVKvpitoleranz) & gAZ _
        & ", MVKkaution = " & gAZ & StrFld(mMVERTRAG.MVKkaution) & gAZ _
        & ", MVKkautionArt = ?" _
        & ", MVKkautionlfz = " & gAZ & mMVERTRAG.MVKkautionLfz & gAZ _
        & ", MVKmietfaelligkeit = " & gAZ & mMVERTRAG.MVKmietfaelligkeit & gAZ _
        & ", MVKbemerkungen = ?" _
        & ", MVKtopstatus = ?" _
        & ", MVKkonto = ?" _
        & ", MVKbankkonto = ?" _
        & ", MVKbankIBAN = ?" _
        & ", MVKbank = ?" _
        & ", MVKbankbic = ?" _
        & ", MVKnetto = " & gAZ & StrFld(mMVERTRAG.MVKnetto) & gAZ _
        & ", MVKbrutto = " & gAZ & StrFld(mMVERTRAG.MVKbrutto) & gAZ _
        & ", MVKnetto2 = " & gAZ & StrFld(mMVERTRAG.MVKnetto2) & gAZ _
        & ", MVKbrutto2 = " & gAZ & StrFld(mMVERTRAG.MVKbrutto2) & gAZ _
        & ", MVKvpiwert= " & gAZ & StrFld(mMVERTRAG.MVKvpiwert) & gAZ _
        & ", MVKbkrepf = " & gAZ & StrFld(mMVERTRAG.MVKbkrepf) & gAZ _
        & ", MVKrepf = " & gAZ & StrFld(mMVERTRAG.MVKrepf) & gAZ _
        & ", MVKmm1p = " & gAZ & StrFld(mMVERTRAG.MVKmm1p) & gAZ _
        & ", MVKmm2p = " & gAZ & StrFld(mMVERTRAG.MVKmm2p) & gAZ _
        & ", MVKmm3p = " & gAZ & StrFld(mMVERTRAG.MVKmm3p) & gAZ _
        & ", MVKmm1b = " & gAZ & StrFld(mMVERTRAG.MVKmm1b) & gAZ _
        & ", MVKmm2b = " & gAZ & StrFld(mMVERTRAG.MVKmm2b) & gAZ _
        & ", MVKmm3b = " & gAZ & StrFld(mMVERTRAG.MVKmm3b) & gAZ _
        & ", MVKmm1vd = " & gAZ & mMVERTRAG.MVKmm1vd & gAZ _
        & ", MVKmm2vd = " & gAZ & mMVERTRAG.MVKmm2vd & gAZ _
        & ", MVKmm3vd = " & gAZ & mMVERTRAG.MVKmm3vd & gAZ _
        & ", MVKmm1bd = " & gAZ & mMVERTRAG.MVKmm1bd & gAZ _
        & ", MVKmm2bd = " & gAZ & mMVERTRAG.MVKmm2bd & gAZ _
        & ", MVKmm3bd = " & gAZ & mMVERTRAG.MVKmm3bd & gAZ _
        & ", MVKmm1k = ?" _
        & ", MVKmm2k = ?" _
        & ", MVKmm3k = ?" _
        & ", MVKloek = ?" _
        & ", MVKanderkonto = ?" _
        & ", MVKkautionBei = ?" _
        & ", MVKhonorar = " & gAZ & StrFld(mMVERTRAG.MVKhonorar) & gAZ _
        & ", MVKzahlref = ?" _
        & ", MVKvertkost = " & gAZ & StrFld(mMVERTRAG.MVKvertkost) & gAZ _
        & ", MVKbenber = " & gAZ & CStr(mMVERTRAG.MVKbenber) & gAZ _
        & ", MVKintervall = ?" _
        & ", MVKstrom = " & gAZ & StrFld(mMVERTRAG.MVKstrom) & gAZ _
        & ", MVKaeda = " & gAZ & Now & gAZ _
        & ", MVKaeuser = " & gAZ & gWinUser & gAZ _
        & ", MVKerda = " & gAZ & mMVERTRAG.MVKerda & gAZ _
        & ", MVKeruser = ?" _
        & "  WHERE" _
        & " MVKvertragsnr = " & mMVERTRAG.MVKvertragsnr

        ' OLE DB binds ? markers by position, so each AddTextParameter call must appear in the
        ' same order as its ? in the SQL text. The order is: tops, steuerbar, vpi, kautionArt,
        ' bemerkungen, topstatus, the five account and bank fields, mm1k to mm3k, loek,
        ' anderkonto, kautionBei, zahlref, intervall, eruser. A new text column needs both a
        ' marker and a call in matching places.
        myCmd = New OleDbCommand(myStr, gCnn)
        AddTextParameter(myCmd, mMVERTRAG.MVKtops)
        AddTextParameter(myCmd, mMVERTRAG.MVKsteuerbar)
        AddTextParameter(myCmd, mMVERTRAG.MVKvpi)
        AddTextParameter(myCmd, mMVERTRAG.MVKkautionArt)
        AddTextParameter(myCmd, mMVERTRAG.MVKbemerkungen)
        AddTextParameter(myCmd, mMVERTRAG.MVKtopstatus)
        AddTextParameter(myCmd, mMVERTRAG.MVKkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankIBAN)
        AddTextParameter(myCmd, mMVERTRAG.MVKbank)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankbic)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm1k)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm2k)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm3k)
        AddTextParameter(myCmd, mMVERTRAG.MVKloek)
        AddTextParameter(myCmd, mMVERTRAG.MVKanderkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKkautionBei)
        AddTextParameter(myCmd, mMVERTRAG.MVKzahlref)
        AddTextParameter(myCmd, mMVERTRAG.MVKintervall)
        AddTextParameter(myCmd, mMVERTRAG.MVKeruser)
        If Not OleCommand(myCmd, "MVERTRAG") Then Return False

        Update_MVERTRAG = True
        Exit Function

Err_Update_MVERTRAG:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Update MVERTRAG")

        Return False

    End Function
    ''' <summary>
    ''' Writes only the two later index dates, the four totals and the change stamp, taking them as
    ''' they stand in the passed record. Unlike Update_MVERTRAG, it neither checks change stamps nor
    ''' recomputes totals from MVERTRAG_TOP, so the caller must supply correct totals.
    ''' </summary>
    Public Function Update_MVERTRAG_Werte( _
    ByVal mMVERTRAG As MVERTRAG) As Boolean
        ' Update des MietVertrages
        ' ------------------------------------------------

        Dim myCmd As OleDbCommand
        Dim myStr As String
        Dim myMVERTRAG As MVERTRAG = New MVERTRAG

        On Error GoTo Err_Update_MVERTRAG_WERTE

        ' No text parameters are needed here. All values are inlined between gAZ delimiters, and
        ' decimals go through StrFld.
        myStr = "UPDATE MVERTRAG set" _
        & " MVKindexanp1 = " & gAZ & mMVERTRAG.MVKindexanp1 & gAZ _
        & ", MVKindexanp2 = " & gAZ & mMVERTRAG.MVKindexanp2 & gAZ _
        & ", MVKnetto = " & gAZ & StrFld(mMVERTRAG.MVKnetto) & gAZ _
        & ", MVKbrutto = " & gAZ & StrFld(mMVERTRAG.MVKbrutto) & gAZ _
        & ", MVKnetto2 = " & gAZ & StrFld(mMVERTRAG.MVKnetto2) & gAZ _
        & ", MVKbrutto2 = " & gAZ & StrFld(mMVERTRAG.MVKbrutto2) & gAZ _
        & ", MVKaeda = " & gAZ & Now & gAZ _
        & ", MVKaeuser = " & gAZ & gWinUser & gAZ _
        & "  WHERE" _
        & " MVKvertragsnr = " & mMVERTRAG.MVKvertragsnr

        myCmd = New OleDbCommand(myStr, gCnn)
        If Not OleCommand(myCmd, "MVERTRAG") Then Return False

        Update_MVERTRAG_Werte = True
        Exit Function

Err_Update_MVERTRAG_WERTE:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_Werte")

        Return False

    End Function
    ''' <summary>
    ''' Writes only the two gfn columns of the contract. MVKaeda and MVKaeuser keep their stored
    ''' values, so this write does not change the stamp that Update_MVERTRAG compares.
    ''' </summary>
    Public Function Update_MVERTRAG_GF( _
    ByVal mMVERTRAG As MVERTRAG) As Boolean
        ' Update des MietVertrages
        ' er wid immer von Schnittstelle ZUGFeRD
        ' geamcht
        ' ------------------------------------------------

        Dim myCmd As OleDbCommand
        Dim myStr As String
        Dim myMVERTRAG As MVERTRAG = New MVERTRAG

        On Error GoTo Err_Update_MVERTRAG_WERTE

        myStr = "UPDATE MVERTRAG set" _
        & " MVKgfnummer = " & gAZ & mMVERTRAG.MVKgfnummer & gAZ _
        & ", MVKgfnrpos = " & gAZ & mMVERTRAG.MVKgfnrpos & gAZ _
        & " WHERE" _
        & " MVKvertragsnr = " & mMVERTRAG.MVKvertragsnr

        myCmd = New OleDbCommand(myStr, gCnn)
        If Not OleCommand(myCmd, "MVERTRAG") Then Return False

        Update_MVERTRAG_GF = True
        Exit Function

' This label has the same name as the one in Update_MVERTRAG_Werte. Line labels are scoped to
' their procedure, so the names do not clash.
Err_Update_MVERTRAG_WERTE:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_GF")

        Return False

    End Function
    ''' <summary>
    ''' Stores only the tops text, shortened when needed. The change stamp is left as it is.
    ''' </summary>
    Public Function Update_MVERTRAG_Tops( _
    ByVal mMVERTRAG As MVERTRAG) As Boolean
        ' Update des MietVertrages
        ' bei Ablauf des Vertrages wird versucht
        ' erstmalig in die Vervolststänidigung der 
        ' im Vertrag vorhanden Tops zu aktualisiern
        ' ------------------------------------------------

        Dim myCmd As OleDbCommand
        Dim myStr As String
        Dim myMVERTRAG As MVERTRAG = New MVERTRAG

        On Error GoTo Err_Update_MVERTRAG_TOPS

        ' Text longer than 200 characters is cut to its first 195 plus " ...", which gives 199
        ' characters. A 250-character text therefore becomes 199 characters, and one of exactly
        ' 200 stays unchanged. The caller's object is shortened as well. Len of Nothing is 0, so
        ' Nothing passes through, and AddTextParameter then stores an empty string.
        If Len(mMVERTRAG.MVKtops) > 200 Then _
        mMVERTRAG.MVKtops = mMVERTRAG.MVKtops.Substring(0, 195) & " ..."

        myStr = "UPDATE MVERTRAG set" _
        & " MVKtops = ?" _
        & " WHERE" _
        & " MVKvertragsnr = " & mMVERTRAG.MVKvertragsnr

        myCmd = New OleDbCommand(myStr, gCnn)
        AddTextParameter(myCmd, mMVERTRAG.MVKtops)
        If Not OleCommand(myCmd, "MVERTRAG") Then Return False

        Update_MVERTRAG_Tops = True
        Exit Function

Err_Update_MVERTRAG_TOPS:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_Tops")

        Return False

    End Function
    ''' <summary>
    ''' Adds a new row after the same normalization and total recomputation as Update_MVERTRAG, but
    ''' with no change-stamp check. Both the creation and the change stamps get Now and gWinUser,
    ''' whatever the record carries.
    ''' </summary>
    Public Function Insert_MVERTRAG( _
    ByVal mMVERTRAG As MVERTRAG) _
    As Boolean

        On Error GoTo Err_Insert_MVERTRAG

        ' Fehlerwerte eliminieren

        If mMVERTRAG.MVKloek <> "*" Then mMVERTRAG.MVKloek = " "
        ' Same due-day rule as in Update_MVERTRAG: 0 or values above 28 are stored as 1.
        If mMVERTRAG.MVKmietfaelligkeit = 0 _
        Or mMVERTRAG.MVKmietfaelligkeit > 28 Then _
        mMVERTRAG.MVKmietfaelligkeit = 1
        ' Quotes are replaced in place before the parameters read the text fields.
        Replace_Az(mMVERTRAG)


        ' Die Daten aus den Vertragstops berechnen

        Dim myCmd As OleDbCommand
        Dim mySumVertrag As OleDbDataReader
        Dim myStr As String

        ' Totals come from the tops that already carry this contract number. When none exist, the
        ' sums are NULL and CheckDBNull converts them.
        myStr = "SELECT SUM(MVTnetto) as SumNetto, SUM(MVTbrutto) as SumBrutto" _
        & ", SUM(MVTnetto2) as SumNetto2, SUM(MVTbrutto2) as SumBrutto2" _
        & " FROM MVERTRAG_TOP" _
        & " where MVTvertragsnr = " & mMVERTRAG.MVKvertragsnr


        myCmd = New OleDbCommand(myStr, gCnn)
        mySumVertrag = myCmd.ExecuteReader
        mySumVertrag.Read()
        If mySumVertrag.HasRows Then
            mMVERTRAG.MVKnetto = CheckDBNull(mySumVertrag("SumNetto"), enumObjectType.IntType)
            mMVERTRAG.MVKbrutto = CheckDBNull(mySumVertrag("SumBrutto"), enumObjectType.IntType)
            mMVERTRAG.MVKnetto2 = CheckDBNull(mySumVertrag("SumNetto2"), enumObjectType.IntType)
            mMVERTRAG.MVKbrutto2 = CheckDBNull(mySumVertrag("SumBrutto2"), enumObjectType.IntType)
        End If
        ' Closed before the INSERT command runs on the same connection.
        mySumVertrag.Close()

        ' jetzt die INSERT-Sequenz

        myStr = "INSERT INTO MVERTRAG (" _
        & "MVKvertragsnr" _
        & ", MVKadnr" _
        & ", MVKadnr2" _
        & ", MVKadnr3" _
        & ", MVKadnr4" _
        & ", MVKvorlagenr" _
        & ", MVKprojektnr" _
        & ", MVKtops" _
        & ", MVKdatum" _
        & ", MVKgfnummer" _
        & ", MVKgfnrpos" _
        & ", MVKsteuerbar" _
        & ", MVKbeginn" _
        & ", MVKlaufzeit" _
        & ", MVKende" _
        & ", MVKuebergabe" _
        & ", MVKkuendigung" _
        & ", MVKkuendigung1" _
        & ", MVKkuendigung2" _
        & ", MVKindexanp0" _
        & ", MVKindexanp1" _
        & ", MVKindexanp2" _
        & ", MVKbkabgerechnet" _
        & ", MVKvpi" _
        & ", MVKvpidatum" _
        & ", MVKvpitoleranz" _
        & ", MVKkaution" _
        & ", MVKkautionArt" _
        & ", MVKkautionlfz" _
        & ", MVKmietfaelligkeit" _
        & ", MVKbemerkungen" _
        & ", MVKtopstatus" _
        & ", MVKkonto" _
        & ", MVKbankkonto" _
        & ", MVKbankIBAN" _
        & ", MVKbank" _
        & ", MVKbankbic" _
        & ", MVKanderkonto" _
        & ", MVKkautionBei" _
        & ", MVKnetto" _
        & ", MVKbrutto" _
        & ", MVKnetto2" _
        & ", MVKbrutto2" _
        & ", MVKvpiwert" _
        & ", MVKbkrepf" _
        & ", MVKrepf" _
        & ", MVKhonorar" _
        & ", MVKmm1p" _
        & ", MVKmm1b" _
        & ", MVKmm1vd" _
        & ", MVKmm1bd" _
        & ", MVKmm1k" _
        & ", MVKmm2p" _
        & ", MVKmm2b" _
        & ", MVKmm2vd" _
        & ", MVKmm2bd" _
        & ", MVKmm2k" _
        & ", MVKmm3p" _
        & ", MVKmm3b" _
        & ", MVKmm3vd" _
        & ", MVKmm3bd" _
        & ", MVKmm3k" _
        & ", MVKzahlref" _
        & ", MVKvertkost" _
        & ", MVKbenber" _
        & ", MVKintervall" _
        & ", MVKstrom" _
        & ", MVKloek" _
        & ", MVKaeda" _
        & ", MVKaeuser" _
        & ", MVKerda" _
        & ", MVKeruser" _
        & ") VALUES (" _
        & gAZ & mMVERTRAG.MVKvertragsnr & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKadnr & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKadnr2 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKadnr3 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKadnr4 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKvorlagenr & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKprojektnr & gAZ _
        & ", ?" _
        & ", " & gAZ & mMVERTRAG.MVKdatum & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKgfnummer & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKgfnrpos & gAZ _
        & ", ?" _
        & ", " & gAZ & mMVERTRAG.MVKbeginn & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKlaufzeit) & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKende & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKuebergabe & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKkuendigung & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKkuendigung1 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKkuendigung2 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKindexanp0 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKindexanp1 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKindexanp2 & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKbkabgerechnet & gAZ _
        & ", ?" _
        & ", " & gAZ & mMVERTRAG.MVKvpidatum & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKvpitoleranz) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKkaution) & gAZ _
        & ", ?" _
        & ", " & gAZ & mMVERTRAG.MVKkautionLfz & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmietfaelligkeit & gAZ _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKnetto) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKbrutto) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKnetto2) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKbrutto2) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKvpiwert) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKbkrepf) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKrepf) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKhonorar) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm1p) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm1b) & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm1vd & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm1bd & gAZ _
        & ", ?" _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm2p) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm2b) & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm2vd & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm2bd & gAZ _
        & ", ?" _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm3p) & gAZ _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKmm3b) & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm3vd & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKmm3bd & gAZ _
        & ", ?" _
        & ", ?" _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKvertkost) & gAZ _
        & ", " & gAZ & mMVERTRAG.MVKbenber & gAZ _
        & ", ?" _
        & ", " & gAZ & StrFld(mMVERTRAG.MVKstrom) & gAZ _
        & ", ?" _
        & ", " & gAZ & Now & gAZ _
        & ", " & gAZ & gWinUser & gAZ _
        & ", " & gAZ & Now & gAZ _
        & ", " & gAZ & gWinUser & gAZ _
        & ")"

        ' Nineteen text parameters follow, in the order of the ? markers in VALUES: tops,
        ' steuerbar, vpi, kautionArt, bemerkungen, topstatus, konto, bankkonto, bankIBAN, bank,
        ' bankbic, anderkonto, kautionBei, mm1k, mm2k, mm3k, zahlref, intervall, loek. The eruser
        ' column is inlined as gWinUser, so unlike the UPDATE there is no parameter for it.
        myCmd = New OleDbCommand(myStr, gCnn)
        AddTextParameter(myCmd, mMVERTRAG.MVKtops)
        AddTextParameter(myCmd, mMVERTRAG.MVKsteuerbar)
        AddTextParameter(myCmd, mMVERTRAG.MVKvpi)
        AddTextParameter(myCmd, mMVERTRAG.MVKkautionArt)
        AddTextParameter(myCmd, mMVERTRAG.MVKbemerkungen)
        AddTextParameter(myCmd, mMVERTRAG.MVKtopstatus)
        AddTextParameter(myCmd, mMVERTRAG.MVKkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankIBAN)
        AddTextParameter(myCmd, mMVERTRAG.MVKbank)
        AddTextParameter(myCmd, mMVERTRAG.MVKbankbic)
        AddTextParameter(myCmd, mMVERTRAG.MVKanderkonto)
        AddTextParameter(myCmd, mMVERTRAG.MVKkautionBei)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm1k)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm2k)
        AddTextParameter(myCmd, mMVERTRAG.MVKmm3k)
        AddTextParameter(myCmd, mMVERTRAG.MVKzahlref)
        AddTextParameter(myCmd, mMVERTRAG.MVKintervall)
        AddTextParameter(myCmd, mMVERTRAG.MVKloek)
        If Not OleCommand(myCmd, "MVERTRAG") Then Return False

        Insert_MVERTRAG = True
        Exit Function

Err_Insert_MVERTRAG:
        ' DupKeyError inspects the error text. When it reports a duplicate key, such as a second
        ' insert with an existing contract number, a fixed message replaces the raw provider text.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", _
            MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG")
        Else
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, _
            MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG")
        End If
        Return False

    End Function
    ''' <summary>
    ''' Loads one contract by number into a new object, together with the short names of up to four
    ''' addresses, the debtor account of the first address and four project columns. It returns
    ''' Nothing when no row matches or an error occurs, so callers must test for Nothing. Me's own
    ''' fields are not used.
    ''' </summary>
    Public Function Read_MVERTRAG( _
    ByVal nMVKvertragsnr As Long) _
    As MVERTRAG
        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim myStr As String

        Dim myMVERTRAG As New MVERTRAG

        On Error GoTo Err_Read_MVERTRAG

        ' The LEFT JOINs keep the contract row even when a referenced project or address is
        ' missing, and the joined columns then arrive as NULL. ADRESSE is joined four times under
        ' separate aliases, one per address number, and the AD1 to AD4 column aliases keep the
        ' four sube values apart.
        myStr = "SELECT MVERTRAG.*" _
        & ",  ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache" _
        & ", ADRESSE.ADkontoDeb as AD1kontoDeb" _
        & ", ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube" _
        & ", ADRESSE4.ADsube as AD4sube" _
        & ",  PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich" _
        & " FROM (((((MVERTRAG " _
        & " LEFT JOIN PROJEKT on MVERTRAG.MVKprojektnr = PROJEKT.PJprojektnr) " _
        & " LEFT JOIN ADRESSE ON MVERTRAG.MVKadnr = ADRESSE.ADadnr) " _
        & " LEFT JOIN ADRESSE as ADRESSE2 ON MVERTRAG.MVKadnr2 = ADRESSE2.ADadnr) " _
        & " LEFT JOIN ADRESSE as ADRESSE3 ON MVERTRAG.MVKadnr3 = ADRESSE3.ADadnr) " _
        & " LEFT JOIN ADRESSE as ADRESSE4 ON MVERTRAG.MVKadnr4 = ADRESSE4.ADadnr) " _
        & " WHERE MVKvertragsnr = " & nMVKvertragsnr

        myCmd = New OleDbCommand(myStr, gCnn)
        myReader = myCmd.ExecuteReader()

        ' Read comes before HasRows. An unknown contract number yields no row, and the Else branch
        ' then returns Nothing.
        myReader.Read()
        If myReader.HasRows Then

            ' Each column goes through CheckDBNull with a type tag for its target property, so a
            ' NULL column is converted before assignment instead of reaching the property as
            ' DBNull.
            myMVERTRAG.MVKvertragsnr = CheckDBNull(myReader("MVKvertragsnr"), enumObjectType.LngType)
            myMVERTRAG.MVKadnr = CheckDBNull(myReader("MVKadnr"), enumObjectType.LngType)
            myMVERTRAG.MVKadnr2 = CheckDBNull(myReader("MVKadnr2"), enumObjectType.LngType)
            myMVERTRAG.MVKadnr3 = CheckDBNull(myReader("MVKadnr3"), enumObjectType.LngType)
            myMVERTRAG.MVKadnr4 = CheckDBNull(myReader("MVKadnr4"), enumObjectType.LngType)
            myMVERTRAG.MVKvorlagenr = CheckDBNull(myReader("MVKvorlagenr"), enumObjectType.LngType)
            myMVERTRAG.MVKprojektnr = CheckDBNull(myReader("MVKprojektnr"), enumObjectType.LngType)
            myMVERTRAG.MVKtops = CheckDBNull(myReader("MVKtops"), enumObjectType.StrType)
            myMVERTRAG.MVKdatum = CheckDBNull(myReader("MVKdatum"), enumObjectType.DatType)
            myMVERTRAG.MVKgfnummer = CheckDBNull(myReader("MVKgfnummer"), enumObjectType.LngType)
            myMVERTRAG.MVKgfnrpos = CheckDBNull(myReader("MVKgfnrpos"), enumObjectType.LngType)
            myMVERTRAG.MVKsteuerbar = CheckDBNull(myReader("MVKsteuerbar"), enumObjectType.StrType)
            myMVERTRAG.MVKbeginn = CheckDBNull(myReader("MVKbeginn"), enumObjectType.DatType)
            myMVERTRAG.MVKlaufzeit = CheckDBNull(myReader("MVKlaufzeit"), enumObjectType.DecType)
            myMVERTRAG.MVKende = CheckDBNull(myReader("MVKende"), enumObjectType.DatType)
            myMVERTRAG.MVKuebergabe = CheckDBNull(myReader("MVKuebergabe"), enumObjectType.DatType)
            myMVERTRAG.MVKkuendigung = CheckDBNull(myReader("MVKkuendigung"), enumObjectType.LngType)
            myMVERTRAG.MVKkuendigung1 = CheckDBNull(myReader("MVKkuendigung1"), enumObjectType.DatType)
            myMVERTRAG.MVKkuendigung2 = CheckDBNull(myReader("MVKkuendigung2"), enumObjectType.DatType)
            myMVERTRAG.MVKindexanp0 = CheckDBNull(myReader("MVKindexanp0"), enumObjectType.DatType)
            myMVERTRAG.MVKindexanp1 = CheckDBNull(myReader("MVKindexanp1"), enumObjectType.DatType)
            myMVERTRAG.MVKindexanp2 = CheckDBNull(myReader("MVKindexanp2"), enumObjectType.DatType)
            myMVERTRAG.MVKbkabgerechnet = CheckDBNull(myReader("MVKbkabgerechnet"), enumObjectType.DatType)
            myMVERTRAG.MVKvpi = CheckDBNull(myReader("MVKvpi"), enumObjectType.StrType)
            myMVERTRAG.MVKvpidatum = CheckDBNull(myReader("MVKvpidatum"), enumObjectType.DatType)
            myMVERTRAG.MVKvpitoleranz = CheckDBNull(myReader("MVKvpitoleranz"), enumObjectType.DecType)
            myMVERTRAG.MVKkaution = CheckDBNull(myReader("MVKkaution"), enumObjectType.DecType)
            myMVERTRAG.MVKkautionArt = CheckDBNull(myReader("MVKkautionArt"), enumObjectType.StrType)
            myMVERTRAG.MVKkautionLfz = CheckDBNull(myReader("MVKkautionLfz"), enumObjectType.DatType)
            myMVERTRAG.MVKmietfaelligkeit = CheckDBNull(myReader("MVKmietfaelligkeit"), enumObjectType.DatType)
            myMVERTRAG.MVKbemerkungen = CheckDBNull(myReader("MVKbemerkungen"), enumObjectType.StrType)
            myMVERTRAG.MVKtopstatus = CheckDBNull(myReader("MVKtopstatus"), enumObjectType.StrType)
            myMVERTRAG.MVKkonto = CheckDBNull(myReader("MVKkonto"), enumObjectType.StrType)
            myMVERTRAG.MVKbankkonto = CheckDBNull(myReader("MVKbankkonto"), enumObjectType.StrType)
            myMVERTRAG.MVKbankIBAN = CheckDBNull(myReader("MVKbankIBAN"), enumObjectType.StrType)
            myMVERTRAG.MVKbank = CheckDBNull(myReader("MVKbank"), enumObjectType.StrType)
            myMVERTRAG.MVKbankbic = CheckDBNull(myReader("MVKbankbic"), enumObjectType.StrType)
            myMVERTRAG.MVKanderkonto = CheckDBNull(myReader("MVKanderkonto"), enumObjectType.StrType)
            myMVERTRAG.MVKkautionBei = CheckDBNull(myReader("MVKkautionBei"), enumObjectType.StrType)
            myMVERTRAG.MVKnetto = CheckDBNull(myReader("MVKnetto"), enumObjectType.DecType)
            myMVERTRAG.MVKbrutto = CheckDBNull(myReader("MVKbrutto"), enumObjectType.DecType)
            myMVERTRAG.MVKnetto2 = CheckDBNull(myReader("MVKnetto2"), enumObjectType.DecType)
            myMVERTRAG.MVKbrutto2 = CheckDBNull(myReader("MVKbrutto2"), enumObjectType.DecType)
            myMVERTRAG.MVKvpiwert = CheckDBNull(myReader("MVKvpiwert"), enumObjectType.DecType)
            myMVERTRAG.MVKbkrepf = CheckDBNull(myReader("MVKbkrepf"), enumObjectType.DecType)
            myMVERTRAG.MVKhonorar = CheckDBNull(myReader("MVKhonorar"), enumObjectType.DecType)
            myMVERTRAG.MVKrepf = CheckDBNull(myReader("MVKrepf"), enumObjectType.DecType)
            myMVERTRAG.MVKmm1p = CheckDBNull(myReader("MVKmm1p"), enumObjectType.DecType)
            myMVERTRAG.MVKmm2p = CheckDBNull(myReader("MVKmm2p"), enumObjectType.DecType)
            myMVERTRAG.MVKmm3p = CheckDBNull(myReader("MVKmm3p"), enumObjectType.DecType)
            myMVERTRAG.MVKmm1b = CheckDBNull(myReader("MVKmm1b"), enumObjectType.DecType)
            myMVERTRAG.MVKmm2b = CheckDBNull(myReader("MVKmm2b"), enumObjectType.DecType)
            myMVERTRAG.MVKmm3b = CheckDBNull(myReader("MVKmm3b"), enumObjectType.DecType)
            myMVERTRAG.MVKmm1vd = CheckDBNull(myReader("MVKmm1vd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm2vd = CheckDBNull(myReader("MVKmm2vd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm3vd = CheckDBNull(myReader("MVKmm3vd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm1bd = CheckDBNull(myReader("MVKmm1bd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm2bd = CheckDBNull(myReader("MVKmm2bd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm3bd = CheckDBNull(myReader("MVKmm3bd"), enumObjectType.DatType)
            myMVERTRAG.MVKmm1k = CheckDBNull(myReader("MVKmm1k"), enumObjectType.StrType)
            myMVERTRAG.MVKmm2k = CheckDBNull(myReader("MVKmm2k"), enumObjectType.StrType)
            myMVERTRAG.MVKmm3k = CheckDBNull(myReader("MVKmm3k"), enumObjectType.StrType)
            myMVERTRAG.MVKzahlref = CheckDBNull(myReader("MVKzahlref"), enumObjectType.StrType)
            myMVERTRAG.MVKvertkost = CheckDBNull(myReader("MVKvertkost"), enumObjectType.DecType)
            myMVERTRAG.MVKbenber = CheckDBNull(myReader("MVKbenber"), enumObjectType.LngType)
            myMVERTRAG.MVKintervall = CheckDBNull(myReader("MVKintervall"), enumObjectType.StrType)
            myMVERTRAG.MVKstrom = CheckDBNull(myReader("MVKstrom"), enumObjectType.DecType)
            myMVERTRAG.MVKloek = CheckDBNull(myReader("MVKloek"), enumObjectType.StrType)
            myMVERTRAG.MVKaeda = CheckDBNull(myReader("MVKaeda"), enumObjectType.DatType)
            myMVERTRAG.MVKaeuser = CheckDBNull(myReader("MVKaeuser"), enumObjectType.StrType)
            myMVERTRAG.MVKerda = CheckDBNull(myReader("MVKerda"), enumObjectType.DatType)
            myMVERTRAG.MVKeruser = CheckDBNull(myReader("MVKeruser"), enumObjectType.StrType)
            ' The underscore properties are filled only here, from the joined tables. An object
            ' built any other way leaves them unset.
            myMVERTRAG._ADsube = CheckDBNull(myReader("AD1sube"), enumObjectType.StrType)
            myMVERTRAG._ADsube2 = CheckDBNull(myReader("AD2sube"), enumObjectType.StrType)
            myMVERTRAG._ADsube3 = CheckDBNull(myReader("AD3sube"), enumObjectType.StrType)
            myMVERTRAG._ADsube4 = CheckDBNull(myReader("AD4sube"), enumObjectType.StrType)
            myMVERTRAG._ADkontoDeb = CheckDBNull(myReader("AD1kontoDeb"), enumObjectType.StrType)
            myMVERTRAG._PJname = CheckDBNull(myReader("PJname"), enumObjectType.StrType)
            myMVERTRAG._PJkurzzeichen = CheckDBNull(myReader("PJkurzzeichen"), enumObjectType.StrType)
            myMVERTRAG._PJland = CheckDBNull(myReader("PJland"), enumObjectType.StrType)
            myMVERTRAG._PJbereich = CheckDBNull(myReader("PJbereich"), enumObjectType.StrType)

            ' Flags the record for indexing when today has reached the second index date and that
            ' date lies after the cutoff in the condition. The cutoff excludes the Date default
            ' and other very early values. An index date two weeks ago sets the flag, while one
            ' next month does not. Both sides are evaluated because And does not short-circuit.
            If Now.Date >= myMVERTRAG.MVKindexanp2 _
            And myMVERTRAG.MVKindexanp2 > #1/1/1901# Then _
            myMVERTRAG._UPDATE = True

        Else
            ' No matching row, so the caller receives Nothing.
            myMVERTRAG = Nothing
        End If

        ' Closing the reader before indexing frees gCnn for any command Mietvertrag_indexieren may
        ' run on it.
        myReader.Close()
        If Not myMVERTRAG Is Nothing Then
            ' The object returned by Mietvertrag_indexieren replaces the loaded one. Callers,
            ' including the stamp comparison in Update_MVERTRAG, therefore see the indexed values.
            If myMVERTRAG._UPDATE Then myMVERTRAG = Mietvertrag_indexieren(myMVERTRAG)
        End If
        Read_MVERTRAG = myMVERTRAG
        Exit Function

Err_Read_MVERTRAG:
        MsgBox(CStr(Err.Number) & " " & Err.Description, _
        MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG")

        Read_MVERTRAG = Nothing
        Exit Function

    End Function
    ''' <summary>
    ''' Replaces each double quote with a single apostrophe in fifteen text fields of the passed
    ''' object, so a remark containing a quoted word comes back with apostrophes. The object is
    ''' changed in place, and the returned reference is that same object. MVKsteuerbar, MVKvpi,
    ''' MVKkautionArt, MVKtopstatus, MVKzahlref and MVKintervall are not processed.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG As MVERTRAG) _
    As MVERTRAG

        'doppeltes Hochkommas eliminieren
        mMVERTRAG.MVKtops = Replace(mMVERTRAG.MVKtops, """", "'")
        mMVERTRAG.MVKbemerkungen = Replace(mMVERTRAG.MVKbemerkungen, """", "'")
        mMVERTRAG.MVKkonto = Replace(mMVERTRAG.MVKkonto, """", "'")
        mMVERTRAG.MVKbankkonto = Replace(mMVERTRAG.MVKbankkonto, """", "'")
        mMVERTRAG.MVKbankIBAN = Replace(mMVERTRAG.MVKbankIBAN, """", "'")
        mMVERTRAG.MVKbank = Replace(mMVERTRAG.MVKbank, """", "'")
        mMVERTRAG.MVKbankbic = Replace(mMVERTRAG.MVKbankbic, """", "'")
        mMVERTRAG.MVKanderkonto = Replace(mMVERTRAG.MVKanderkonto, """", "'")
        mMVERTRAG.MVKkautionBei = Replace(mMVERTRAG.MVKkautionBei, """", "'")
        mMVERTRAG.MVKmm1k = Replace(mMVERTRAG.MVKmm1k, """", "'")
        mMVERTRAG.MVKmm2k = Replace(mMVERTRAG.MVKmm2k, """", "'")
        mMVERTRAG.MVKmm3k = Replace(mMVERTRAG.MVKmm3k, """", "'")
        mMVERTRAG.MVKloek = Replace(mMVERTRAG.MVKloek, """", "'")
        mMVERTRAG.MVKaeuser = Replace(mMVERTRAG.MVKaeuser, """", "'")
        mMVERTRAG.MVKeruser = Replace(mMVERTRAG.MVKeruser, """", "'")
        Return mMVERTRAG

    End Function
    ''' <summary>
    ''' Appends a positional parameter, where the name "?" carries no meaning for OLE DB and only
    ''' the position counts. Nothing is sent as an empty string, so text columns written by Insert
    ''' and Update receive '' rather than NULL. VarWChar sends the text as Unicode.
    ''' </summary>
    Private Shared Sub AddTextParameter(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.Add("?", OleDbType.VarWChar).Value = If(value, String.Empty)
    End Sub

#Region " properties "

    ''' <summary>
    ''' Key of the row, used by every statement in this class to find or create it.
    ''' </summary>
    Property MVKvertragsnr() As Long
        Get
            Return mMVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVKvertragsnr = Value
        End Set
    End Property
    Property MVKadnr() As Long
        Get
            Return mMVKadnr
        End Get
        Set(ByVal Value As Long)
            mMVKadnr = Value
        End Set
    End Property
    Property MVKadnr2() As Long
        Get
            Return mMVKadnr2
        End Get
        Set(ByVal Value As Long)
            mMVKadnr2 = Value
        End Set
    End Property
    Property MVKadnr3() As Long
        Get
            Return mMVKadnr3
        End Get
        Set(ByVal Value As Long)
            mMVKadnr3 = Value
        End Set
    End Property
    Property MVKadnr4() As Long
        Get
            Return mMVKadnr4
        End Get
        Set(ByVal Value As Long)
            mMVKadnr4 = Value
        End Set
    End Property
    Property MVKvorlagenr() As Long
        Get
            Return mMVKvorlagenr
        End Get
        Set(ByVal Value As Long)
            mMVKvorlagenr = Value
        End Set
    End Property
    Property MVKprojektnr() As Long
        Get
            Return mMVKprojektnr
        End Get
        Set(ByVal Value As Long)
            mMVKprojektnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Free text about the tops. Update_MVERTRAG_Tops shortens it beyond 200 characters, while the
    ''' full writes store it after quote replacement only.
    ''' </summary>
    Property MVKtops() As String
        Get
            Return mMVKtops
        End Get
        Set(ByVal Value As String)
            mMVKtops = Value
        End Set
    End Property
    Property MVKdatum() As Date
        Get
            Return mMVKdatum
        End Get
        Set(ByVal Value As Date)
            mMVKdatum = Value
        End Set
    End Property
    Property MVKgfnummer As Long
        Get
            Return mMVKgfnummer
        End Get
        Set(value As Long)
            mMVKgfnummer = value
        End Set
    End Property
    Property MVKgfnrpos As Long
        Get
            Return mMVKgfnrpos
        End Get
        Set(value As Long)
            mMVKgfnrpos = value
        End Set
    End Property
    Property MVKsteuerbar As String
        Get
            Return mMVKsteuerbar
        End Get
        Set(value As String)
            mMVKsteuerbar = value
        End Set
    End Property
    Property MVKbeginn() As Date
        Get
            Return mMVKbeginn
        End Get
        Set(ByVal Value As Date)
            mMVKbeginn = Value
        End Set
    End Property
    Property MVKlaufzeit() As Decimal
        Get
            Return mMVKlaufzeit
        End Get
        Set(ByVal Value As Decimal)
            mMVKlaufzeit = Value
        End Set
    End Property
    Property MVKkuendigung() As Long
        Get
            Return mMVKkuendigung
        End Get
        Set(ByVal Value As Long)
            mMVKkuendigung = Value
        End Set
    End Property
    Property MVKkuendigung1() As Date
        Get
            Return mMVKkuendigung1
        End Get
        Set(ByVal Value As Date)
            mMVKkuendigung1 = Value
        End Set
    End Property
    Property MVKkuendigung2() As Date
        Get
            Return mMVKkuendigung2
        End Get
        Set(ByVal Value As Date)
            mMVKkuendigung2 = Value
        End Set
    End Property
    Property MVKindexanp1() As Date
        Get
            Return mMVKindexanp1
        End Get
        Set(ByVal Value As Date)
            mMVKindexanp1 = Value
        End Set
    End Property
    Property MVKindexanp0() As Date
        Get
            Return mMVKindexanp0
        End Get
        Set(ByVal Value As Date)
            mMVKindexanp0 = Value
        End Set
    End Property
    ''' <summary>
    ''' Once today reaches this date, Read_MVERTRAG sets _UPDATE and runs the record through
    ''' Mietvertrag_indexieren.
    ''' </summary>
    Property MVKindexanp2() As Date
        Get
            Return mMVKindexanp2
        End Get
        Set(ByVal Value As Date)
            mMVKindexanp2 = Value
        End Set
    End Property
    Property MVKbkabgerechnet() As Date
        Get
            Return mMVKbkabgerechnet
        End Get
        Set(ByVal Value As Date)
            mMVKbkabgerechnet = Value
        End Set
    End Property
    Property MVKuebergabe() As Date
        Get
            Return mMVKuebergabe
        End Get
        Set(ByVal Value As Date)
            mMVKuebergabe = Value
        End Set
    End Property
    Property MVKende() As Date
        Get
            Return mMVKende
        End Get
        Set(ByVal Value As Date)
            mMVKende = Value
        End Set
    End Property
    Property MVKvpi() As String
        Get
            Return mMVKvpi
        End Get
        Set(ByVal Value As String)
            mMVKvpi = Value
        End Set
    End Property
    Property MVKvpidatum() As Date
        Get
            Return mMVKvpidatum
        End Get
        Set(ByVal Value As Date)
            mMVKvpidatum = Value
        End Set
    End Property
    Property MVKvpitoleranz() As Decimal
        Get
            Return mMVKvpitoleranz
        End Get
        Set(ByVal Value As Decimal)
            mMVKvpitoleranz = Value
        End Set
    End Property
    Property MVKkaution() As Decimal
        Get
            Return mMVKkaution
        End Get
        Set(ByVal Value As Decimal)
            mMVKkaution = Value
        End Set
    End Property
    Property MVKkautionArt() As String
        Get
            Return mMVKkautionArt
        End Get
        Set(ByVal Value As String)
            mMVKkautionArt = Value
        End Set
    End Property
    Property MVKkautionLfz() As Date
        Get
            Return mMVKkautionLfz
        End Get
        Set(ByVal Value As Date)
            mMVKkautionLfz = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_MVERTRAG and Update_MVERTRAG rewrite 0 or anything above 28 to 1 before storing.
    ''' </summary>
    Property MVKmietfaelligkeit() As Long
        Get
            Return mMVKmietfaelligkeit
        End Get
        Set(ByVal Value As Long)
            mMVKmietfaelligkeit = Value
        End Set
    End Property
    Property MVKbemerkungen() As String
        Get
            Return mMVKbemerkungen
        End Get
        Set(ByVal Value As String)
            mMVKbemerkungen = Value
        End Set
    End Property
    Property MVKtopstatus As String
        Get
            Return mMVKtopstatus
        End Get
        Set(value As String)
            mMVKtopstatus = value
        End Set
    End Property
    Property MVKkonto As String
        Get
            Return mMVKkonto
        End Get
        Set(value As String)
            mMVKkonto = value
        End Set
    End Property
    Property MVKbankkonto() As String
        Get
            Return mMVKbankkonto
        End Get
        Set(ByVal Value As String)
            mMVKbankkonto = Value
        End Set
    End Property
    Property MVKbankIBAN() As String
        Get
            Return mMVKbankIBAN
        End Get
        Set(ByVal Value As String)
            mMVKbankIBAN = Value
        End Set
    End Property
    Property MVKbank() As String
        Get
            Return mMVKbank
        End Get
        Set(ByVal Value As String)
            mMVKbank = Value
        End Set
    End Property
    Property MVKbankbic() As String
        Get
            Return mMVKbankbic
        End Get
        Set(ByVal Value As String)
            mMVKbankbic = Value
        End Set
    End Property
    Property MVKanderkonto() As String
        Get
            Return mMVKanderkonto
        End Get
        Set(ByVal Value As String)
            mMVKanderkonto = Value
        End Set
    End Property
    Property MVKkautionBei() As String
        Get
            Return mMVKkautionBei
        End Get
        Set(ByVal Value As String)
            mMVKkautionBei = Value
        End Set
    End Property
    Property MVKhonorar() As Decimal
        Get
            Return mMVKhonorar
        End Get
        Set(ByVal Value As Decimal)
            mMVKhonorar = Value
        End Set
    End Property
    Property MVKloek() As String
        Get
            Return mMVKloek
        End Get
        Set(ByVal Value As String)
            mMVKloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Must hold the stamp from the last read when the object is passed to Update_MVERTRAG, because
    ''' CheckAEDA compares it with the stored stamp. Insert_MVERTRAG, Update_MVERTRAG and
    ''' Update_MVERTRAG_Werte store Now instead of this value.
    ''' </summary>
    Property MVKaeda() As Date
        Get
            Return mMVKaeda
        End Get
        Set(ByVal Value As Date)
            mMVKaeda = Value
        End Set
    End Property
    Property MVKaeuser() As String
        Get
            Return mMVKaeuser
        End Get
        Set(ByVal Value As String)
            mMVKaeuser = Value
        End Set
    End Property
    Property MVKerda() As Date
        Get
            Return mMVKerda
        End Get
        Set(ByVal Value As Date)
            mMVKerda = Value
        End Set
    End Property
    Property MVKeruser() As String
        Get
            Return mMVKeruser
        End Get
        Set(ByVal Value As String)
            mMVKeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_MVERTRAG and Update_MVERTRAG overwrite this and the other three totals with sums over
    ''' the contract's MVERTRAG_TOP rows. Update_MVERTRAG_Werte stores them exactly as set.
    ''' </summary>
    Property MVKnetto As Decimal
        Get
            Return mMVKnetto
        End Get
        Set(value As Decimal)
            mMVKnetto = value
        End Set
    End Property
    Property MVKbrutto As Decimal
        Get
            Return mMVKbrutto
        End Get
        Set(value As Decimal)
            mMVKbrutto = value
        End Set
    End Property
    Property MVKnetto2 As Decimal
        Get
            Return mMVKnetto2
        End Get
        Set(value As Decimal)
            mMVKnetto2 = value
        End Set
    End Property
    Property MVKbrutto2 As String
        Get
            Return mMVKbrutto2
        End Get
        Set(value As String)
            mMVKbrutto2 = value
        End Set
    End Property
    Property MVKvpiwert() As Decimal
        Get
            Return mMVKvpiwert
        End Get
        Set(ByVal Value As Decimal)
            mMVKvpiwert = Value
        End Set
    End Property
    Property MVKbkrepf() As Decimal
        Get
            Return mMVKbkrepf
        End Get
        Set(ByVal Value As Decimal)
            mMVKbkrepf = Value
        End Set
    End Property
    Property MVKrepf() As Decimal
        Get
            Return mMVKrepf
        End Get
        Set(ByVal Value As Decimal)
            mMVKrepf = Value
        End Set
    End Property
    Property MVKmm1p() As Decimal
        Get
            Return mMVKmm1p
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm1p = Value
        End Set
    End Property
    Property MVKmm2p() As Decimal
        Get
            Return mMVKmm2p
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm2p = Value
        End Set
    End Property
    Property MVKmm3p() As Decimal
        Get
            Return mMVKmm3p
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm3p = Value
        End Set
    End Property
    Property MVKmm1b() As Decimal
        Get
            Return mMVKmm1b
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm1b = Value
        End Set
    End Property
    Property MVKmm2b() As Decimal
        Get
            Return mMVKmm2b
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm2b = Value
        End Set
    End Property
    Property MVKmm3b() As Decimal
        Get
            Return mMVKmm3b
        End Get
        Set(ByVal Value As Decimal)
            mMVKmm3b = Value
        End Set
    End Property
    Property MVKmm1vd() As Date
        Get
            Return mMVKmm1vd
        End Get
        Set(ByVal Value As Date)
            mMVKmm1vd = Value
        End Set
    End Property
    Property MVKmm2vd() As Date
        Get
            Return mMVKmm2vd
        End Get
        Set(ByVal Value As Date)
            mMVKmm2vd = Value
        End Set
    End Property
    Property MVKmm3vd() As Date
        Get
            Return mMVKmm3vd
        End Get
        Set(ByVal Value As Date)
            mMVKmm3vd = Value
        End Set
    End Property
    Property MVKmm1bd() As Date
        Get
            Return mMVKmm1bd
        End Get
        Set(ByVal Value As Date)
            mMVKmm1bd = Value
        End Set
    End Property
    Property MVKmm2bd() As Date
        Get
            Return mMVKmm2bd
        End Get
        Set(ByVal Value As Date)
            mMVKmm2bd = Value
        End Set
    End Property
    Property MVKmm3bd() As Date
        Get
            Return mMVKmm3bd
        End Get
        Set(ByVal Value As Date)
            mMVKmm3bd = Value
        End Set
    End Property
    Property MVKmm1k() As String
        Get
            Return mMVKmm1k
        End Get
        Set(ByVal Value As String)
            mMVKmm1k = Value
        End Set
    End Property
    Property MVKmm2k() As String
        Get
            Return mMVKmm2k
        End Get
        Set(ByVal Value As String)
            mMVKmm2k = Value
        End Set
    End Property
    Property MVKmm3k() As String
        Get
            Return mMVKmm3k
        End Get
        Set(ByVal Value As String)
            mMVKmm3k = Value
        End Set
    End Property
    Property MVKzahlref As String
        Get
            Return mMVKzahlref
        End Get
        Set(value As String)
            mMVKzahlref = value
        End Set
    End Property
    Property MVKvertkost As Decimal
        Get
            Return mMVKvertkost
        End Get
        Set(value As Decimal)
            mMVKvertkost = value
        End Set
    End Property
    Property MVKbenber As Integer
        Get
            Return mMVKbenber
        End Get
        Set(value As Integer)
            mMVKbenber = value
        End Set
    End Property
    Property MVKintervall As String
        Get
            Return mMVKintervall
        End Get
        Set(value As String)
            mMVKintervall = value
        End Set
    End Property
    Property MVKstrom As Decimal
        Get
            Return mMVKstrom
        End Get
        Set(value As Decimal)
            mMVKstrom = value
        End Set
    End Property
    Property _MwstProz As Decimal
        Get
            Return m_MwstProz
        End Get
        Set(value As Decimal)
            m_MwstProz = value
        End Set
    End Property

    'locale Variablen -------------------------------------------
    Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property

    ''' <summary>
    ''' _ADsube2 to _ADsube4 come from the ADRESSE2 to ADRESSE4 aliases, which are joined on
    ''' MVKadnr2 to MVKadnr4.
    ''' </summary>
    Property _ADsube2() As String
        Get
            Return m_ADsube2
        End Get
        Set(ByVal Value As String)
            m_ADsube2 = Value
        End Set
    End Property
    Property _ADsube3() As String
        Get
            Return m_ADsube3
        End Get
        Set(ByVal Value As String)
            m_ADsube3 = Value
        End Set
    End Property
    Property _ADsube4() As String
        Get
            Return m_ADsube4
        End Get
        Set(ByVal Value As String)
            m_ADsube4 = Value
        End Set
    End Property
    ''' <summary>
    ''' Debtor account of the first address only, the one joined on MVKadnr.
    ''' </summary>
    Property _ADkontoDeb As String
        Get
            Return m_ADkontoDeb
        End Get
        Set(value As String)
            m_ADkontoDeb = value
        End Set
    End Property
    ''' <summary>
    ''' The project columns come from the PROJEKT row whose PJprojektnr equals MVKprojektnr. When no
    ''' such row exists they hold whatever CheckDBNull gives for NULL.
    ''' </summary>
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
    Property _PJland() As String
        Get
            Return m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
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
    ''' <summary>
    ''' Within this class only Read_MVERTRAG sets this property, and only to True, when the second
    ''' index date is due.
    ''' </summary>
    Property _UPDATE() As Boolean
        Get
            Return m_UPDATE
        End Get
        Set(ByVal Value As Boolean)
            m_UPDATE = Value
        End Set
    End Property

#End Region
End Class
