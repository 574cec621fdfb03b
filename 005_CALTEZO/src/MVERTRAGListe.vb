Imports GCON
Imports GCON.syFunktionen

Public Class MVERTRAGListe
    ''' <summary>
    ''' Holds the contracts from the last load, keyed by a 1-based Long row counter in read order
    ''' rather than by contract number, so ascending key order matches the order the query returned
    ''' them.
    ''' </summary>
    Private lstMVERTRAG As SortedList

    ''' <summary>
    ''' The list is created here, so the other members can be called before any load; they then see
    ''' an empty collection.
    ''' </summary>
    Public Sub New()
        lstMVERTRAG = New SortedList
    End Sub

    ''' <summary>
    ''' gSQLlimit is pasted straight after SELECT (for example a TOP clause) and gSQLwhere straight
    ''' after the FROM clause, so either may be empty and gSQLwhere can carry both filtering and
    ''' ordering. Each call replaces the previous contents rather than adding to them.
    ''' </summary>
    Public Sub Load_MVERTRAG_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim i As Long
        Dim o As MVERTRAG
        Dim cmd As OleDb.OleDbCommand
        Dim rst As OleDb.OleDbDataReader
        Dim mSQLstring As String

        ' Clearing happens before the error handler is armed, so a failed load still leaves no old
        ' rows; rows read before a failure stay in the list.
        lstMVERTRAG.Clear()

        On Error GoTo L0

        ' Docs is 1 when at least one DOK_MV row exists for the contract and NULL otherwise.
        ' MwstProz is the rate from one matching MVERTRAG_TOP row. ADRESSE is joined four times
        ' under separate aliases so each of the four address numbers gets its own sube column.
        ' Every join is LEFT, so a contract with no matching address, project or VPV row is still
        ' returned, with those columns NULL. VPV must match both the index key and its date.
        mSQLstring = "SELECT " & gSQLlimit & " MVERTRAG.*, " & _
                                 " (SELECT TOP 1 1 from DOK_MV WHERE MVERTRAG.MVKvertragsnr = DOK_MV.DMVvertragsnr) as Docs, " & _
                                 " (SELECT TOP 1 MVTmwstproz from MVERTRAG_TOP WHERE MVERTRAG.MVKvertragsnr = MVERTRAG_TOP.MVTvertragsnr) as MwstProz, " & _
                                 " ADRESSE.ADsube as AD1sube, ADRESSE.ADkontoDeb as AD1kontoDeb, ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube, ADRESSE4.ADsube as AD4sube, " & _
                                 " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich, " & _
                                 " VPV.VPVwert " & _
                                 " FROM ((((((MVERTRAG LEFT JOIN ADRESSE ON MVERTRAG.MVKadnr = ADRESSE.ADadnr) LEFT JOIN PROJEKT on MVERTRAG.MVKprojektnr = PROJEKT.PJprojektnr) LEFT JOIN ADRESSE AS ADRESSE2 on MVERTRAG.MVKadnr2 = ADRESSE2.ADadnr) LEFT JOIN ADRESSE AS ADRESSE3 on MVERTRAG.MVKadnr3 = ADRESSE3.ADadnr) LEFT JOIN ADRESSE AS ADRESSE4 on MVERTRAG.MVKadnr4 = ADRESSE4.ADadnr) LEFT JOIN VPV on MVERTRAG.MVKvpi = VPV.VPVguid and MVERTRAG.MVKvpidatum = VPV.VPVdatum) " & gSQLwhere

        ' The command runs on the shared connection syKonstanten.gCnn, which must already be open.
        cmd = New OleDb.OleDbCommand(mSQLstring, syKonstanten.gCnn)
        rst = cmd.ExecuteReader

        Do While rst.Read

            ' i starts at 0, so the first row gets key 1, the second key 2, and so on; keys
            ' therefore never collide in Add.
            i = i + 1
            o = New MVERTRAG
            ' Each column goes through CheckDBNull with the target type, so NULLs from the table
            ' or from unmatched LEFT JOINs become that type's substitute instead of DBNull.
            o.MVKvertragsnr = CheckDBNull(rst("MVKvertragsnr"), syKonstanten.enumObjectType.VTlong)
            o.MVKadnr = CheckDBNull(rst("MVKadnr"), syKonstanten.enumObjectType.VTlong)
            o.MVKadnr2 = CheckDBNull(rst("MVKadnr2"), syKonstanten.enumObjectType.VTlong)
            o.MVKadnr3 = CheckDBNull(rst("MVKadnr3"), syKonstanten.enumObjectType.VTlong)
            o.MVKadnr4 = CheckDBNull(rst("MVKadnr4"), syKonstanten.enumObjectType.VTlong)
            o.MVKvorlagenr = CheckDBNull(rst("MVKvorlagenr"), syKonstanten.enumObjectType.VTlong)
            o.MVKprojektnr = CheckDBNull(rst("MVKprojektnr"), syKonstanten.enumObjectType.VTlong)
            o.MVKtops = CheckDBNull(rst("MVKtops"), syKonstanten.enumObjectType.VTString)
            o.MVKdatum = CheckDBNull(rst("MVKdatum"), syKonstanten.enumObjectType.VTDate)
            o.MVKgfnummer = CheckDBNull(rst("MVKgfnummer"), syKonstanten.enumObjectType.VTlong)
            o.MVKgfnrpos = CheckDBNull(rst("MVKgfnrpos"), syKonstanten.enumObjectType.VTlong)
            o.MVKsteuerbar = CheckDBNull(rst("MVKsteuerbar"), syKonstanten.enumObjectType.VTString)
            o.MVKbeginn = CheckDBNull(rst("MVKbeginn"), syKonstanten.enumObjectType.VTDate)
            o.MVKlaufzeit = CheckDBNull(rst("MVKlaufzeit"), syKonstanten.enumObjectType.VTdbl)
            o.MVKende = CheckDBNull(rst("MVKende"), syKonstanten.enumObjectType.VTDate)
            o.MVKuebergabe = CheckDBNull(rst("MVKuebergabe"), syKonstanten.enumObjectType.VTDate)
            o.MVKkuendigung = CheckDBNull(rst("MVKkuendigung"), syKonstanten.enumObjectType.VTlong)
            o.MVKkuendigung1 = CheckDBNull(rst("MVKkuendigung1"), syKonstanten.enumObjectType.VTDate)
            o.MVKkuendigung2 = CheckDBNull(rst("MVKkuendigung2"), syKonstanten.enumObjectType.VTDate)
            o.MVKindexanp0 = CheckDBNull(rst("MVKindexanp0"), syKonstanten.enumObjectType.VTDate)
            o.MVKindexanp1 = CheckDBNull(rst("MVKindexanp1"), syKonstanten.enumObjectType.VTDate)
            o.MVKindexanp2 = CheckDBNull(rst("MVKindexanp2"), syKonstanten.enumObjectType.VTDate)

            o.MVKbkabgerechnet = CheckDBNull(rst("MVKbkabgerechnet"), syKonstanten.enumObjectType.VTDate)

            o.MVKvpi = CheckDBNull(rst("MVKvpi"), syKonstanten.enumObjectType.VTString)
            o.MVKvpidatum = CheckDBNull(rst("MVKvpidatum"), syKonstanten.enumObjectType.VTDate)
            o.MVKvpitoleranz = CheckDBNull(rst("MVKvpitoleranz"), syKonstanten.enumObjectType.VTdbl)
            o.MVKkaution = CheckDBNull(rst("MVKkaution"), syKonstanten.enumObjectType.VTdbl)
            o.MVKkautionArt = CheckDBNull(rst("MVKkautionArt"), syKonstanten.enumObjectType.VTString)
            o.MVKkautionLfz = CheckDBNull(rst("MVKkautionLfz"), syKonstanten.enumObjectType.VTDate)
            o.MVKmietfaelligkeit = CheckDBNull(rst("MVKmietfaelligkeit"), syKonstanten.enumObjectType.VTDate)
            o.MVKbemerkungen = CheckDBNull(rst("MVKbemerkungen"), syKonstanten.enumObjectType.VTString)
            o.MVKtopstatus = CheckDBNull(rst("MVKtopstatus"), syKonstanten.enumObjectType.VTString)
            o.MVKkonto = CheckDBNull(rst("MVKkonto"), syKonstanten.enumObjectType.VTString)
            o.MVKbankkonto = CheckDBNull(rst("MVKbankkonto"), syKonstanten.enumObjectType.VTString)
            o.MVKbankIBAN = CheckDBNull(rst("MVKbankIBAN"), syKonstanten.enumObjectType.VTString)
            o.MVKbank = CheckDBNull(rst("MVKbank"), syKonstanten.enumObjectType.VTString)
            o.MVKbankbic = CheckDBNull(rst("MVKbankbic"), syKonstanten.enumObjectType.VTString)
            o.MVKanderkonto = CheckDBNull(rst("MVKanderkonto"), syKonstanten.enumObjectType.VTString)
            o.MVKkautionBei = CheckDBNull(rst("MVKkautionBei"), syKonstanten.enumObjectType.VTString)
            o.MVKnetto = CheckDBNull(rst("MVKnetto"), syKonstanten.enumObjectType.VTdbl)
            o.MVKbrutto = CheckDBNull(rst("MVKbrutto"), syKonstanten.enumObjectType.VTdbl)
            o.MVKnetto2 = CheckDBNull(rst("MVKnetto2"), syKonstanten.enumObjectType.VTdbl)
            o.MVKbrutto2 = CheckDBNull(rst("MVKbrutto2"), syKonstanten.enumObjectType.VTdbl)

            ' This value is read from the joined VPV row, not from a MVERTRAG column, so it is
            ' only filled when both MVKvpi and MVKvpidatum match a VPV row.
            o.MVKvpiwert = CheckDBNull(rst("VPVwert"), syKonstanten.enumObjectType.VTdbl)

            o.MVKbkrepf = CheckDBNull(rst("MVKbkrepf"), syKonstanten.enumObjectType.VTdbl)
            o.MVKrepf = CheckDBNull(rst("MVKrepf"), syKonstanten.enumObjectType.VTdbl)
            o.MVKhonorar = CheckDBNull(rst("MVKhonorar"), syKonstanten.enumObjectType.VTdbl)

            o.MVKmm1p = CheckDBNull(rst("MVKmm1p"), syKonstanten.enumObjectType.VTdbl)
            o.MVKmm2p = CheckDBNull(rst("MVKmm2p"), syKonstanten.enumObjectType.VTdbl)
            o.MVKmm3p = CheckDBNull(rst("MVKmm3p"), syKonstanten.enumObjectType.VTdbl)

            o.MVKmm1b = CheckDBNull(rst("MVKmm1b"), syKonstanten.enumObjectType.VTdbl)
            o.MVKmm2b = CheckDBNull(rst("MVKmm2b"), syKonstanten.enumObjectType.VTdbl)
            o.MVKmm3b = CheckDBNull(rst("MVKmm3b"), syKonstanten.enumObjectType.VTdbl)

            o.MVKmm1vd = CheckDBNull(rst("MVKmm1vd"), syKonstanten.enumObjectType.VTDate)
            o.MVKmm2vd = CheckDBNull(rst("MVKmm2vd"), syKonstanten.enumObjectType.VTDate)
            o.MVKmm3vd = CheckDBNull(rst("MVKmm3vd"), syKonstanten.enumObjectType.VTDate)
            o.MVKmm1bd = CheckDBNull(rst("MVKmm1bd"), syKonstanten.enumObjectType.VTDate)
            o.MVKmm2bd = CheckDBNull(rst("MVKmm2bd"), syKonstanten.enumObjectType.VTDate)
            o.MVKmm3bd = CheckDBNull(rst("MVKmm3bd"), syKonstanten.enumObjectType.VTDate)

            o.MVKmm1k = CheckDBNull(rst("MVKmm1k"), syKonstanten.enumObjectType.VTString)
            o.MVKmm2k = CheckDBNull(rst("MVKmm2k"), syKonstanten.enumObjectType.VTString)
            o.MVKmm3k = CheckDBNull(rst("MVKmm3k"), syKonstanten.enumObjectType.VTString)

            o.MVKzahlref = CheckDBNull(rst("MVKzahlref"), syKonstanten.enumObjectType.VTString)
            o.MVKvertkost = CheckDBNull(rst("MVKvertkost"), syKonstanten.enumObjectType.VTdbl)
            o.MVKbenber = CheckDBNull(rst("MVKbenber"), syKonstanten.enumObjectType.VTlong)
            o.MVKintervall = CheckDBNull(rst("MVKintervall"), syKonstanten.enumObjectType.VTString)
            o.MVKstrom = CheckDBNull(rst("MVKstrom"), syKonstanten.enumObjectType.VTdbl)
            o.MVKloek = CheckDBNull(rst("MVKloek"), syKonstanten.enumObjectType.VTString)

            o.MVKaeda = CheckDBNull(rst("MVKaeda"), syKonstanten.enumObjectType.VTDate)
            o.MVKaeuser = CheckDBNull(rst("MVKaeuser"), syKonstanten.enumObjectType.VTString)
            o.MVKerda = CheckDBNull(rst("MVKerda"), syKonstanten.enumObjectType.VTDate)
            o.MVKeruser = CheckDBNull(rst("MVKeruser"), syKonstanten.enumObjectType.VTString)

            ' These names are the aliases assigned in the SELECT list, not columns of MVERTRAG
            ' itself.
            o._ADsube = CheckDBNull(rst("AD1sube"), syKonstanten.enumObjectType.VTString)
            o._ADsube2 = CheckDBNull(rst("AD2sube"), syKonstanten.enumObjectType.VTString)
            o._ADsube3 = CheckDBNull(rst("AD3sube"), syKonstanten.enumObjectType.VTString)
            o._ADsube4 = CheckDBNull(rst("AD4sube"), syKonstanten.enumObjectType.VTString)
            o._ADkontoDeb = CheckDBNull(rst("AD1kontoDeb"), syKonstanten.enumObjectType.VTString)
            o._PJname = CheckDBNull(rst("PJname"), syKonstanten.enumObjectType.VTString)
            o._PJkurzzeichen = CheckDBNull(rst("PJkurzzeichen"), syKonstanten.enumObjectType.VTString)
            o._PJland = CheckDBNull(rst("PJland"), syKonstanten.enumObjectType.VTString)
            o._PJbereich = CheckDBNull(rst("PJbereich"), syKonstanten.enumObjectType.VTString)

            o._Docs = CheckDBNull(rst("Docs"), syKonstanten.enumObjectType.VTlong)
            o._MwstProz = CheckDBNull(rst("MwstProz"), syKonstanten.enumObjectType.VTdbl)

            ' The flag is set once the third index date has been reached. For example, a date of
            ' yesterday sets it. A date of 1/1/1900 fails the second test and leaves it as it is.
            ' Dates after 1/1/1901 that lie in the future also leave it as it is.
            If (Now.Date >= o.MVKindexanp2 And o.MVKindexanp2 > #1/1/1901#) Then o._UPDATE = True

            lstMVERTRAG.Add(i, o)
        Loop
        ' The reader is closed before returning so that it does not stay open on the shared
        ' connection.
        rst.Close()
        Exit Sub

' Any error in the query or while mapping a row lands here. It is shown to the user instead of
' being raised to the caller, so the caller cannot tell a failed load from a short one except by
' Count_MVERTRAG.
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG")
        ' rst is still Nothing if ExecuteReader itself failed, hence the check before closing.
        If Not rst Is Nothing Then rst.Close()
    End Sub

    ''' <summary>
    ''' The argument is compared against the row-counter keys set by Load_MVERTRAG_Liste. A key that
    ''' is not present makes the non-generic SortedList return Nothing. Any exception during lookup
    ''' or cast also returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Function Get_MVERTRAG(mMVKvertragsnr As Long) As MVERTRAG
        Try
            Return CType(lstMVERTRAG.Item(mMVKvertragsnr), MVERTRAG)
        Catch
            Get_MVERTRAG = Nothing
        End Try
    End Function

    ''' <summary>
    ''' SetByIndex takes a zero-based position in sorted key order, not a key. Because keys run
    ''' 1..n, xI = 0 replaces the entry with key 1 and xI = n-1 the one with key n. An index outside
    ''' that range, or one too large for CInt, throws and is reported as False.
    ''' </summary>
    Public Function Set_MVERTRAG(xI As Long, mMVERTRAG As MVERTRAG) As Boolean
        Try
            lstMVERTRAG.SetByIndex(CInt(xI), mMVERTRAG)
            Set_MVERTRAG = True
        Catch
            Set_MVERTRAG = False
        End Try
    End Function

    ''' <summary>
    ''' Reports the number of rows from the most recent load, which is 0 after construction or after
    ''' a load that failed before reading any row.
    ''' </summary>
    Public Property Count_MVERTRAG As Long
        Get
            Return (lstMVERTRAG.Count)
        End Get
        Set(value As Long)
        End Set
    End Property

End Class
