' Maps rows of the ER_EINBEHALTE table onto one object per row and reads, inserts, updates and
' deletes them over the shared OleDb connection gCnn. A row is identified by four key parts.
' EREwvnr, EREposnr and EREeanr are written into the SQL text, while the string key part
' EREeavorlagenr and the other text columns go in as positional ? parameters. Writes run through
' GCON.syFunktionen.OleCommand, and reads fill a fresh object from the first matching row. Update
' depends on Read: it fetches the stored row first and writes only if CheckAEDA accepts the stored
' EREaeda together with the one the caller holds.
Imports GCON
Imports System.Data.OleDb

Public Class ER_EINBEHALTE

    ''' <summary>
    ''' Backing fields for the properties below, one per table column with the same name minus the m
    ''' prefix; the Read methods fill them from a row, and Insert and Update write them back out.
    ''' </summary>
    Private mEREwvnr As Long
    Private mEREposnr As Long
    Private mEREeavorlagenr As String
    Private mEREeanr As Long
    Private mEREprojektnr As Long
    Private mEREadnr As Long
    Private mEREbezeichnung As String
    Private mEREabzugsart As String
    Private mEREberbas As String
    Private mEREtage As Long
    Private mEREproz As Decimal
    Private mEREbetrag As Decimal
    Private mEREdatbezahlt As Date
    Private mEREust As Decimal
    Private mEREbrutto As Decimal
    Private mEREloek As String
    Private mEREstatus As String
    Private mEREaeda As Date
    Private mEREaeuser As String
    Private mEREerda As Date
    Private mEREeruser As String

    ''' <summary>
    ''' Deletes the row matching the four key parts of the given object. The parameter is untyped,
    ''' so member access is late-bound and any object exposing those properties is accepted. Returns
    ''' True only when OleCommand reports success; runtime errors show a message box and return
    ''' False.
    ''' </summary>
    Public Function Delete_ER_EINBEHALTE(ByVal mER_EINBEHALTE) As Boolean

        On Error GoTo PROC_ERR

        Dim mSQL As String = "DELETE FROM ER_EINBEHALTE" _
                            & " WHERE EREwvnr = " & mER_EINBEHALTE.EREwvnr _
                            & " AND EREposnr = " & mER_EINBEHALTE.EREposnr _
                            & " AND EREeavorlagenr = ?" _
                            & " AND EREeanr = " & mER_EINBEHALTE.EREeanr

        Dim oCmd As New OleDbCommand(mSQL, gCnn)
        ' Only the string key part is a parameter, filling the single ? above; If turns a Nothing
        ' result into an empty string.
        oCmd.Parameters.AddWithValue("?", If(CStr(mER_EINBEHALTE.EREeavorlagenr), ""))

        ' On a False result, Exit Function leaves the Boolean at its default False, and this
        ' method adds no message of its own.
        If Not GCON.syFunktionen.OleCommand(oCmd, "ER_EINBEHALTE") Then
            Exit Function
        End If

        Return True
PROC_ERR:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ER_EINBEHALTE")
        Return False

    End Function

    ''' <summary>
    ''' Rewrites every column of the row identified by the object's key, after checking the stored
    ''' change timestamp. The key columns are also SET to the same values the WHERE clause uses, so
    ''' the key itself is not changed here. Returns True only when OleCommand succeeds.
    ''' </summary>
    Public Function Update_ER_EINBEHALTE(ByVal mER_EINBEHALTE As ER_EINBEHALTE) As Boolean

        Dim mNeu As New ER_EINBEHALTE

        On Error GoTo PROC_ERR

        ' Read is an instance method that builds a new object, so mNeu only serves as the caller
        ' and is replaced by the stored row. If no row matches, Read returns Nothing and reading
        ' mNeu.mEREaeda raises an error that lands at PROC_ERR, so the update returns False.
        mNeu = mNeu.Read_ER_EINBEHALTE(mER_EINBEHALTE.EREwvnr, mER_EINBEHALTE.EREposnr, mER_EINBEHALTE.EREeavorlagenr, mER_EINBEHALTE.EREeanr)

        ' Compares the stored EREaeda with the caller's; if CheckAEDA refuses, nothing is written
        ' and the function returns False.
        If Not CheckAEDA(mNeu.mEREaeda, mER_EINBEHALTE.EREaeda) Then
            Exit Function
        End If

        ' Only "*" survives; anything else, including Nothing or an empty string, becomes a single
        ' blank. This changes the caller's object as well.
        If mER_EINBEHALTE.EREloek <> "*" Then mER_EINBEHALTE.EREloek = " "
        ' Called for its side effect: it changes the string properties of the passed object in
        ' place, and the returned reference is discarded.
        Replace_Az(mER_EINBEHALTE)
        ' Numbers, decimals and dates are embedded as text between gAZ. Decimals go through
        ' StrFld, and dates use the default string conversion of Date values. EREaeda is stamped
        ' with Now() instead of the object's value, and EREaeuser comes from gWinUser, while
        ' EREerda and EREeruser keep the object's values.
        Dim mSQL As String = "UPDATE ER_EINBEHALTE set EREwvnr = " & gAZ & mER_EINBEHALTE.EREwvnr & gAZ _
                           & ", EREposnr = " & gAZ & mER_EINBEHALTE.EREposnr & gAZ _
                           & ", EREeavorlagenr = ?" _
                           & ", EREeanr = " & gAZ & mER_EINBEHALTE.EREeanr & gAZ _
                           & ", EREprojektnr = " & gAZ & mER_EINBEHALTE.EREprojektnr & gAZ _
                           & ", EREadnr  = " & gAZ & mER_EINBEHALTE.EREadnr & gAZ _
                           & ", EREbezeichnung = ?" _
                           & ", EREabzugsart = ?" _
                           & ", EREberbas = ?" _
                           & ", EREtage = " & gAZ & mER_EINBEHALTE.EREtage & gAZ _
                           & ", EREproz = " & gAZ & StrFld(mER_EINBEHALTE.EREproz) & gAZ _
                           & ", EREbetrag = " & gAZ & StrFld(mER_EINBEHALTE.EREbetrag) & gAZ _
                           & ", EREdatbezahlt = " & gAZ & mER_EINBEHALTE.EREdatbezahlt & gAZ _
                           & ", EREstatus= ?" _
                           & ", EREust = " & gAZ & StrFld(mER_EINBEHALTE.EREust) & gAZ _
                           & ", EREbrutto = " & gAZ & StrFld(mER_EINBEHALTE.EREbrutto) & gAZ _
                           & ", EREloek = ?" _
                           & ", EREaeda = " & gAZ & Now() & gAZ _
                           & ", EREaeuser = ?" _
                           & ", EREerda = " & gAZ & mER_EINBEHALTE.EREerda & gAZ _
                           & ", EREeruser = ?" _
                           & "  WHERE EREwvnr = " & mER_EINBEHALTE.EREwvnr _
                           & " AND EREposnr = " & mER_EINBEHALTE.EREposnr _
                           & " AND EREeavorlagenr = ?" _
                           & " AND EREeanr = " & mER_EINBEHALTE.EREeanr

        ' OleDb binds ? placeholders by position, not by name. These nine AddWithValue calls must
        ' therefore stay in the order of the ? marks in the SQL: eight SET placeholders from
        ' EREeavorlagenr to EREeruser, then the WHERE key part. Adding or moving a column means
        ' moving its parameter line too.
        Dim oCmd As New OleDbCommand(mSQL, gCnn)
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREeavorlagenr, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREbezeichnung, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREabzugsart, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREberbas, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREstatus, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREloek, ""))
        oCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREeruser, ""))
        ' Ninth parameter, for the WHERE clause; it is the same value as the first because SET and
        ' WHERE both use the object's EREeavorlagenr.
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREeavorlagenr, ""))

        If Not GCON.syFunktionen.OleCommand(oCmd, "ER_EINBEHALTE") Then
            Exit Function
        End If

        Return True
PROC_ERR:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_EINBEHALTE")
        Return False

    End Function

    ''' <summary>
    ''' Adds a new row from the object. EREaeda and EREerda are both set to Now(), and EREaeuser and
    ''' EREeruser both to gWinUser, so the object's own timestamp and user properties are not used.
    ''' The two Now() calls are evaluated separately and can differ slightly. Returns True only when
    ''' OleCommand succeeds.
    ''' </summary>
    Public Function Insert_ER_EINBEHALTE(ByVal mER_EINBEHALTE As ER_EINBEHALTE) As Boolean

        On Error GoTo PROC_ERR

        ' Same normalisation as in Update: any value other than "*" becomes a single blank on the
        ' caller's object.
        If mER_EINBEHALTE.EREloek <> "*" Then mER_EINBEHALTE.EREloek = " "

        Replace_Az(mER_EINBEHALTE)
        Dim mSQL As String = "INSERT INTO ER_EINBEHALTE" _
                            & " (EREwvnr, EREposnr, EREeavorlagenr, EREeanr, EREprojektnr, EREadnr, EREbezeichnung, EREabzugsart, EREberbas, EREtage, EREproz, EREbetrag, EREdatbezahlt, EREstatus, EREust, EREbrutto, EREloek, EREaeda, EREaeuser, EREerda, EREeruser)" _
                            & " VALUES (" _
                            & gAZ & mER_EINBEHALTE.EREwvnr & gAZ & ", " _
                            & gAZ & mER_EINBEHALTE.EREposnr & gAZ & ", " _
                            & "?, " _
                            & gAZ & mER_EINBEHALTE.EREeanr & gAZ & ", " _
                            & gAZ & mER_EINBEHALTE.EREprojektnr & gAZ & ", " _
                            & gAZ & mER_EINBEHALTE.EREadnr & gAZ & ", " _
                            & "?, " _
                            & "?, " _
                            & "?, " _
                            & gAZ & mER_EINBEHALTE.EREtage & gAZ & ", " _
                            & gAZ & StrFld(mER_EINBEHALTE.EREproz) & gAZ & ", " _
                            & gAZ & StrFld(mER_EINBEHALTE.EREbetrag) & gAZ & ", " _
                            & gAZ & mER_EINBEHALTE.EREdatbezahlt & gAZ & ", " _
                            & "?, " _
                            & gAZ & StrFld(mER_EINBEHALTE.EREust) & gAZ & ", " _
                            & gAZ & StrFld(mER_EINBEHALTE.EREbrutto) & gAZ & ", " _
                            & "?, " _
                            & gAZ & Now() & gAZ & ", " _
                            & "?, " _
                            & gAZ & Now() & gAZ & ", " _
                            & "?)"

        ' Eight positional parameters, in the order of the ? marks in VALUES: EREeavorlagenr,
        ' EREbezeichnung, EREabzugsart, EREberbas, EREstatus, EREloek, then gWinUser twice for
        ' EREaeuser and EREeruser.
        Dim oCmd As New OleDbCommand(mSQL, gCnn)
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREeavorlagenr, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREbezeichnung, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREabzugsart, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREberbas, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREstatus, ""))
        oCmd.Parameters.AddWithValue("?", If(mER_EINBEHALTE.EREloek, ""))
        oCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        oCmd.Parameters.AddWithValue("?", If(gWinUser, ""))

        If Not GCON.syFunktionen.OleCommand(oCmd, "ER_EINBEHALTE") Then
            Exit Function
        End If

        Return True

PROC_ERR:
        ' A key collision is told apart from other failures by passing the error text to
        ' DupKeyError, which selects a specific message; both branches return False.
        If GCON.syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ER_EINBEHALTE")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ER_EINBEHALTE")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the row matching all four key parts as a new object, or Nothing when no row matches.
    ''' Errors also return Nothing after a message box, so a caller receiving Nothing cannot tell a
    ''' missing row from a failure.
    ''' </summary>
    Public Function Read_ER_EINBEHALTE(ByVal nEREwvnr As Long, ByVal nEREposnr As Long, ByVal nEREeavorlagenr As String, ByVal nEREeanr As Long) As ER_EINBEHALTE

        Dim mER_EINBEHALTE As New ER_EINBEHALTE

        On Error GoTo PROC_ERR

        Dim mSQL As String = "SELECT * FROM ER_EINBEHALTE WHERE EREwvnr = " & nEREwvnr _
                           & " AND EREposnr = " & nEREposnr _
                           & " AND EREeavorlagenr = ?" _
                           & " AND EREeanr = " & nEREeanr

        Dim oCmd As OleDbCommand = New OleDbCommand(mSQL, gCnn)
        oCmd.Parameters.AddWithValue("?", If(nEREeavorlagenr, ""))
        ' ExecuteReader needs an open connection, and no method here opens or closes gCnn, so it
        ' must already be open when this runs.
        Dim oDR As OleDbDataReader = oCmd.ExecuteReader
        ' Read is called once and HasRows decides the result; only the first row is used, and with
        ' the full key a single row is expected.
        oDR.Read()
        If oDR.HasRows Then
            ' Each column passes through CheckDBNull with its expected type before it is stored in
            ' the property of the same name.
            mER_EINBEHALTE.EREwvnr = CheckDBNull(oDR.Item("EREwvnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREposnr = CheckDBNull(oDR.Item("EREposnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREeavorlagenr = CheckDBNull(oDR.Item("EREeavorlagenr"), enumObjectType.gcString)
            mER_EINBEHALTE.EREeanr = CheckDBNull(oDR.Item("EREeanr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREprojektnr = CheckDBNull(oDR.Item("EREprojektnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREadnr = CheckDBNull(oDR.Item("EREadnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREbezeichnung = CheckDBNull(oDR.Item("EREbezeichnung"), enumObjectType.gcString)
            mER_EINBEHALTE.EREabzugsart = CheckDBNull(oDR.Item("EREabzugsart"), enumObjectType.gcString)
            mER_EINBEHALTE.EREberbas = CheckDBNull(oDR.Item("EREberbas"), enumObjectType.gcString)
            mER_EINBEHALTE.EREtage = CheckDBNull(oDR.Item("EREtage"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREproz = CheckDBNull(oDR.Item("EREproz"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbetrag = CheckDBNull(oDR.Item("EREbetrag"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREdatbezahlt = CheckDBNull(oDR.Item("EREdatbezahlt"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREstatus = CheckDBNull(oDR.Item("EREstatus"), enumObjectType.gcString)
            mER_EINBEHALTE.EREust = CheckDBNull(oDR.Item("EREust"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbrutto = CheckDBNull(oDR.Item("EREbrutto"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREloek = CheckDBNull(oDR.Item("EREloek"), enumObjectType.gcString)
            mER_EINBEHALTE.EREaeda = CheckDBNull(oDR.Item("EREaeda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREaeuser = CheckDBNull(oDR.Item("EREaeuser"), enumObjectType.gcString)
            mER_EINBEHALTE.EREerda = CheckDBNull(oDR.Item("EREerda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREeruser = CheckDBNull(oDR.Item("EREeruser"), enumObjectType.gcString)
        Else
            mER_EINBEHALTE = Nothing
        End If
        ' The reader is closed here on success and in PROC_ERR on failure, so it does not stay
        ' open on the shared connection.
        oDR.Close()
        Return mER_EINBEHALTE

PROC_ERR:
        ' oDR is still Nothing if the error happened before ExecuteReader returned, hence the
        ' check before Close.
        If oDR IsNot Nothing Then oDR.Close()
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_EINBEHALTE")
        Return Nothing

    End Function

    ''' <summary>
    ''' Looks up a row by EREwvnr and EREposnr with EREabzugsart equal to 'S', ignoring
    ''' EREeavorlagenr and EREeanr. There is no ORDER BY, so when several rows match, the database
    ''' decides which one comes first. Returns Nothing when none matches or on error.
    ''' </summary>
    Public Function Read_ER_EINBEHALTE_Skonto(ByVal nEREwvnr As Long, ByVal nEREposnr As Long) As ER_EINBEHALTE

        Dim mER_EINBEHALTE As New ER_EINBEHALTE

        On Error GoTo PROC_ERR

        ' No ? placeholders here, so no parameters are added; the 'S' literal and both numbers are
        ' part of the SQL text.
        Dim mSQL As String = "SELECT * FROM ER_EINBEHALTE WHERE EREwvnr = " & nEREwvnr _
                           & " AND EREposnr = " & nEREposnr _
                           & " AND EREabzugsart = 'S'"

        Dim oCmd As OleDbCommand = New OleDbCommand(mSQL, gCnn)
        Dim oDR As OleDbDataReader = oCmd.ExecuteReader
        oDR.Read()
        If oDR.HasRows Then
            mER_EINBEHALTE.EREwvnr = CheckDBNull(oDR.Item("EREwvnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREposnr = CheckDBNull(oDR.Item("EREposnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREeavorlagenr = CheckDBNull(oDR.Item("EREeavorlagenr"), enumObjectType.gcString)
            mER_EINBEHALTE.EREeanr = CheckDBNull(oDR.Item("EREeanr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREprojektnr = CheckDBNull(oDR.Item("EREprojektnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREadnr = CheckDBNull(oDR.Item("EREadnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREbezeichnung = CheckDBNull(oDR.Item("EREbezeichnung"), enumObjectType.gcString)
            mER_EINBEHALTE.EREabzugsart = CheckDBNull(oDR.Item("EREabzugsart"), enumObjectType.gcString)
            mER_EINBEHALTE.EREberbas = CheckDBNull(oDR.Item("EREberbas"), enumObjectType.gcString)
            mER_EINBEHALTE.EREtage = CheckDBNull(oDR.Item("EREtage"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREproz = CheckDBNull(oDR.Item("EREproz"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbetrag = CheckDBNull(oDR.Item("EREbetrag"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREdatbezahlt = CheckDBNull(oDR.Item("EREdatbezahlt"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREstatus = CheckDBNull(oDR.Item("EREstatus"), enumObjectType.gcString)
            mER_EINBEHALTE.EREust = CheckDBNull(oDR.Item("EREust"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbrutto = CheckDBNull(oDR.Item("EREbrutto"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREloek = CheckDBNull(oDR.Item("EREloek"), enumObjectType.gcString)
            mER_EINBEHALTE.EREaeda = CheckDBNull(oDR.Item("EREaeda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREaeuser = CheckDBNull(oDR.Item("EREaeuser"), enumObjectType.gcString)
            mER_EINBEHALTE.EREerda = CheckDBNull(oDR.Item("EREerda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREeruser = CheckDBNull(oDR.Item("EREeruser"), enumObjectType.gcString)
        Else
            mER_EINBEHALTE = Nothing
        End If
        oDR.Close()
        Return mER_EINBEHALTE

PROC_ERR:
        ' Same cleanup as in Read_ER_EINBEHALTE: the reader is closed only if ExecuteReader had
        ' already returned it.
        If oDR IsNot Nothing Then oDR.Close()
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_EINBEHALTE_Skonto")
        Return Nothing

    End Function

    ''' <summary>
    ''' Same lookup pattern, keyed by EREwvnr, EREposnr and the text EREbezeichnung, which is passed
    ''' as the single ? parameter. EREeavorlagenr and EREeanr are not used, and only the first
    ''' matching row is returned, or Nothing when none matches or on error.
    ''' </summary>
    Public Function Read_ER_EINBEHALTE_DR(ByVal nEREwvnr As Long, ByVal nEREposnr As Long, ByVal nEREbezeichnung As String) As ER_EINBEHALTE

        Dim mER_EINBEHALTE As New ER_EINBEHALTE

        On Error GoTo PROC_ERR

        Dim mSQL As String = "SELECT * FROM ER_EINBEHALTE WHERE EREwvnr = " & nEREwvnr _
                           & " AND EREposnr = " & nEREposnr _
                           & " AND EREbezeichnung = ?"

        Dim oCmd As OleDbCommand = New OleDbCommand(mSQL, gCnn)
        oCmd.Parameters.AddWithValue("?", If(nEREbezeichnung, ""))
        Dim oDR As OleDbDataReader = oCmd.ExecuteReader
        oDR.Read()
        If oDR.HasRows Then
            mER_EINBEHALTE.EREwvnr = CheckDBNull(oDR.Item("EREwvnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREposnr = CheckDBNull(oDR.Item("EREposnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREeavorlagenr = CheckDBNull(oDR.Item("EREeavorlagenr"), enumObjectType.gcString)
            mER_EINBEHALTE.EREeanr = CheckDBNull(oDR.Item("EREeanr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREprojektnr = CheckDBNull(oDR.Item("EREprojektnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREadnr = CheckDBNull(oDR.Item("EREadnr"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREbezeichnung = CheckDBNull(oDR.Item("EREbezeichnung"), enumObjectType.gcString)
            mER_EINBEHALTE.EREabzugsart = CheckDBNull(oDR.Item("EREabzugsart"), enumObjectType.gcString)
            mER_EINBEHALTE.EREberbas = CheckDBNull(oDR.Item("EREberbas"), enumObjectType.gcString)
            mER_EINBEHALTE.EREtage = CheckDBNull(oDR.Item("EREtage"), enumObjectType.gcLong)
            mER_EINBEHALTE.EREproz = CheckDBNull(oDR.Item("EREproz"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbetrag = CheckDBNull(oDR.Item("EREbetrag"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREdatbezahlt = CheckDBNull(oDR.Item("EREdatbezahlt"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREstatus = CheckDBNull(oDR.Item("EREstatus"), enumObjectType.gcString)
            mER_EINBEHALTE.EREust = CheckDBNull(oDR.Item("EREust"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREbrutto = CheckDBNull(oDR.Item("EREbrutto"), enumObjectType.gcDecimal)
            mER_EINBEHALTE.EREloek = CheckDBNull(oDR.Item("EREloek"), enumObjectType.gcString)
            mER_EINBEHALTE.EREaeda = CheckDBNull(oDR.Item("EREaeda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREaeuser = CheckDBNull(oDR.Item("EREaeuser"), enumObjectType.gcString)
            mER_EINBEHALTE.EREerda = CheckDBNull(oDR.Item("EREerda"), enumObjectType.gcDate)
            mER_EINBEHALTE.EREeruser = CheckDBNull(oDR.Item("EREeruser"), enumObjectType.gcString)
        Else
            mER_EINBEHALTE = Nothing
        End If
        oDR.Close()
        Return mER_EINBEHALTE

PROC_ERR:
        If oDR IsNot Nothing Then oDR.Close()
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_EINBEHALTE")
        Return Nothing

    End Function

    ''' <summary>
    ''' Works on the passed object in place and covers only the listed string properties; EREstatus
    ''' is not among them. For example, an EREbezeichnung of Ab"c becomes Ab'c. The parameter is
    ''' untyped, so member access is late-bound.
    ''' </summary>
    Private Function Replace_Az(ByVal mER_EINBEHALTE) As ER_EINBEHALTE

        ' Ersetzt im Objekt alle " durch '

        mER_EINBEHALTE.EREeavorlagenr = Replace(mER_EINBEHALTE.EREeavorlagenr, """", "'")
        mER_EINBEHALTE.EREbezeichnung = Replace(mER_EINBEHALTE.EREbezeichnung, """", "'")
        mER_EINBEHALTE.EREabzugsart = Replace(mER_EINBEHALTE.EREabzugsart, """", "'")
        mER_EINBEHALTE.EREberbas = Replace(mER_EINBEHALTE.EREberbas, """", "'")
        mER_EINBEHALTE.EREloek = Replace(mER_EINBEHALTE.EREloek, """", "'")
        mER_EINBEHALTE.EREaeuser = Replace(mER_EINBEHALTE.EREaeuser, """", "'")
        mER_EINBEHALTE.EREeruser = Replace(mER_EINBEHALTE.EREeruser, """", "'")
        Return mER_EINBEHALTE

    End Function

#Region "Properties ER_EINBEHALTE"

    ''' <summary>
    ''' Plain get/set pairs over the backing fields with no checks; the only normalisation happens
    ''' in Insert and Update, for EREloek and the quote replacement.
    ''' </summary>
    Public Property EREwvnr() As Long
        Get
            Return mEREwvnr
        End Get
        Set(ByVal Neu As Long)
            mEREwvnr = Neu
        End Set
    End Property
    Public Property EREposnr() As Long
        Get
            Return mEREposnr
        End Get
        Set(ByVal Neu As Long)
            mEREposnr = Neu
        End Set
    End Property
    Public Property EREeavorlagenr() As String
        Get
            Return mEREeavorlagenr
        End Get
        Set(ByVal Neu As String)
            mEREeavorlagenr = Neu
        End Set
    End Property
    Public Property EREeanr() As Long
        Get
            Return mEREeanr
        End Get
        Set(ByVal Neu As Long)
            mEREeanr = Neu
        End Set
    End Property
    Public Property EREprojektnr() As Long
        Get
            Return mEREprojektnr
        End Get
        Set(ByVal Neu As Long)
            mEREprojektnr = Neu
        End Set
    End Property
    Public Property EREadnr() As Long
        Get
            Return mEREadnr
        End Get
        Set(ByVal Neu As Long)
            mEREadnr = Neu
        End Set
    End Property
    Public Property EREbezeichnung() As String
        Get
            Return mEREbezeichnung
        End Get
        Set(ByVal Neu As String)
            mEREbezeichnung = Neu
        End Set
    End Property
    Public Property EREabzugsart() As String
        Get
            Return mEREabzugsart
        End Get
        Set(ByVal Neu As String)
            mEREabzugsart = Neu
        End Set
    End Property
    Public Property EREberbas() As String
        Get
            Return mEREberbas
        End Get
        Set(ByVal Neu As String)
            mEREberbas = Neu
        End Set
    End Property
    Public Property EREtage() As Long
        Get
            Return mEREtage
        End Get
        Set(ByVal Neu As Long)
            mEREtage = Neu
        End Set
    End Property
    Public Property EREproz() As Decimal
        Get
            Return mEREproz
        End Get
        Set(ByVal Neu As Decimal)
            mEREproz = Neu
        End Set
    End Property
    Public Property EREbetrag() As Decimal
        Get
            Return mEREbetrag
        End Get
        Set(ByVal Neu As Decimal)
            mEREbetrag = Neu
        End Set
    End Property
    Public Property EREdatbezahlt() As Date
        Get
            Return mEREdatbezahlt
        End Get
        Set(ByVal Neu As Date)
            mEREdatbezahlt = Neu
        End Set
    End Property
    Public Property EREstatus() As String
        Get
            Return mEREstatus
        End Get
        Set(ByVal Neu As String)
            mEREstatus = Neu
        End Set
    End Property
    Public Property EREust() As Decimal
        Get
            Return mEREust
        End Get
        Set(ByVal Neu As Decimal)
            mEREust = Neu
        End Set
    End Property
    Public Property EREbrutto() As Decimal
        Get
            Return mEREbrutto
        End Get
        Set(ByVal Neu As Decimal)
            mEREbrutto = Neu
        End Set
    End Property
    Public Property EREloek() As String
        Get
            Return mEREloek
        End Get
        Set(ByVal Neu As String)
            mEREloek = Neu
        End Set
    End Property
    Public Property EREaeda() As Date
        Get
            Return mEREaeda
        End Get
        Set(ByVal Neu As Date)
            mEREaeda = Neu
        End Set
    End Property
    Public Property EREaeuser() As String
        Get
            Return mEREaeuser
        End Get
        Set(ByVal Neu As String)
            mEREaeuser = Neu
        End Set
    End Property
    Public Property EREerda() As Date
        Get
            Return mEREerda
        End Get
        Set(ByVal Neu As Date)
            mEREerda = Neu
        End Set
    End Property
    Public Property EREeruser() As String
        Get
            Return mEREeruser
        End Get
        Set(ByVal Neu As String)
            mEREeruser = Neu
        End Set
    End Property


#End Region

End Class
