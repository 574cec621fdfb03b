' Maps one row of the AD_INT table to an object of the same name, and reads, inserts, updates and
' deletes such rows through OleDb commands on the connection gCnn. Rows are keyed by the pair
' ADIadnr and ADIart. The number is concatenated into the SQL text, while ADIart and all text
' columns travel as positional parameters. Insert and Update first pass the object through
' Replace_Az, which rewrites double quotes in the free-text fields. They then bind values in the
' fixed order produced by Texte_AD_INT, so the column lists in the SQL and that array must stay
' aligned. The data methods work on the object passed in rather than on Me, and they report
' failures with a message box instead of throwing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class AD_INT
    ''' <summary>
    ''' Numeric key part; Read, Update and Delete put it straight into the WHERE clause as digits
    ''' rather than as a parameter.
    ''' </summary>
    Private mADIadnr As Long
    ''' <summary>
    ''' Second key part; an empty value makes Delete_AD_INT remove every row for the ADIadnr instead
    ''' of just one.
    ''' </summary>
    Private mADIart As String

    ''' <summary>
    ''' Thirty text cells named by row 1 to 6 and column 1 to 5; they are read and written as plain
    ''' strings, and Replace_Az leaves them untouched.
    ''' </summary>
    Private mADI11 As String
    Private mADI12 As String
    Private mADI13 As String
    Private mADI14 As String
    Private mADI15 As String
    Private mADI21 As String
    Private mADI22 As String
    Private mADI23 As String
    Private mADI24 As String
    Private mADI25 As String
    Private mADI31 As String
    Private mADI32 As String
    Private mADI33 As String
    Private mADI34 As String
    Private mADI35 As String
    Private mADI41 As String
    Private mADI42 As String
    Private mADI43 As String
    Private mADI44 As String
    Private mADI45 As String
    Private mADI51 As String
    Private mADI52 As String
    Private mADI53 As String
    Private mADI54 As String
    Private mADI55 As String
    Private mADI61 As String
    Private mADI62 As String
    Private mADI63 As String
    Private mADI64 As String
    Private mADI65 As String

    ''' <summary>
    ''' Ten further text fields plus ADIbem; these eleven are the only values Replace_Az rewrites
    ''' before saving, and Read_AD_INT turns an empty ADIf03 into "0".
    ''' </summary>
    Private mADIf01 As String
    Private mADIf02 As String
    Private mADIf03 As String
    Private mADIf04 As String
    Private mADIf05 As String
    Private mADIf06 As String
    Private mADIf07 As String
    Private mADIf08 As String
    Private mADIf09 As String
    Private mADIf10 As String
    Private mADIbem As String

    ''' <summary>
    ''' Deletes by ADIadnr and, when ADIart is non-empty, by ADIart too; with ADIadnr 42 and ADIart
    ''' "" every row numbered 42 is deleted. Returns OleCommand's result; on a runtime error it
    ''' shows the message, and Exit Function leaves the default False as the result.
    ''' </summary>
    Public Function Delete_AD_INT(mAD_INT As AD_INT) As Boolean

        On Error GoTo ErrorHandler
        Dim gcmdOLE As OleDb.OleDbCommand
        Dim strSQL As String
        If mAD_INT.ADIart <> "" Then
            strSQL = "DELETE FROM AD_INT WHERE ADIadnr = " & mAD_INT.ADIadnr & " AND ADIart = ?"
        Else
            strSQL = "DELETE FROM AD_INT WHERE ADIadnr = " & mAD_INT.ADIadnr
        End If
        ' OleCommand is handed the command and the table name, and its Boolean alone decides what
        ' this method returns.
        gcmdOLE = New OleDb.OleDbCommand(strSQL, gCnn)
        ' The parameter is added only in the branch whose SQL contains the ? placeholder, so
        ' placeholders and parameters match in both cases.
        If mAD_INT.ADIart <> "" Then gcmdOLE.Parameters.AddWithValue("?", mAD_INT.ADIart)

        If OleCommand(gcmdOLE, "AD_INT") = False Then
            Return False
        Else
            Return True
        End If
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_AD_INT")
        Exit Function
    End Function

    ''' <summary>
    ''' Rewrites every column of the row matching ADIadnr and ADIart, including the key columns
    ''' themselves, so the key values on the object both select the row and are written back
    ''' unchanged.
    ''' </summary>
    Public Function Update_AD_INT(mAD_INT As AD_INT) As Boolean
        Dim gcmdOLE As OleDb.OleDbCommand
        Dim strSQL As String
        Dim Akt_AD_INT As New AD_INT
        On Error GoTo ErrorHandler
        ' Mutates the passed object before its values are bound, so the caller also sees the quote
        ' replacements afterwards.
        Replace_Az(mAD_INT)

        ' OleDb ignores parameter names and binds by position: the 42 SET placeholders are filled
        ' from Texte_AD_INT, and the 43rd, in the WHERE clause, from the ADIart added after the
        ' loop.
        strSQL = "UPDATE AD_INT set " &
                "ADIadnr = " & gAZ & mAD_INT.ADIadnr & gAZ & ", " &
                "ADIart = ?, " &
                "ADI11 = ?, " &
                "ADI12 = ?, " &
                "ADI13 = ?, " &
                "ADI14 = ?, " &
                "ADI15 = ?, " &
                "ADI21 = ?, " &
                "ADI22 = ?, " &
                "ADI23 = ?, " &
                "ADI24 = ?, " &
                "ADI25 = ?, " &
                "ADI31 = ?, " &
                "ADI32 = ?, " &
                "ADI33 = ?, " &
                "ADI34 = ?, " &
                "ADI35 = ?, " &
                "ADI41 = ?, " &
                "ADI42 = ?, " &
                "ADI43 = ?, " &
                "ADI44 = ?, " &
                "ADI45 = ?, " &
                "ADI51 = ?, " &
                "ADI52 = ?, " &
                "ADI53 = ?, " &
                "ADI54 = ?, " &
                "ADI55 = ?, " &
                "ADI61 = ?, " &
                "ADI62 = ?, " &
                "ADI63 = ?, " &
                "ADI64 = ?, " &
                "ADI65 = ?, " &
                "ADIf01 = ?, " &
                "ADIf02 = ?, " &
                "ADIf03 = ?, " &
                "ADIf04 = ?, " &
                "ADIf05 = ?, " &
                "ADIf06 = ?, " &
                "ADIf07 = ?, " &
                "ADIf08 = ?, " &
                "ADIf09 = ?, " &
                "ADIf10 = ?, " &
                "ADIbem = ?  " &
                "WHERE ADIadnr = " & mAD_INT.ADIadnr & " AND ADIart = ?"

        gcmdOLE = New OleDb.OleDbCommand(strSQL, gCnn)
        For Each wert As String In Texte_AD_INT(mAD_INT)
            ' If() maps a Nothing property to an empty string, so each of the 42 placeholders gets
            ' a concrete string value.
            gcmdOLE.Parameters.AddWithValue("?", If(wert, ""))
        Next
        ' Added last because the WHERE placeholder is the final ? in the statement; moving it
        ' would shift every binding.
        gcmdOLE.Parameters.AddWithValue("?", If(mAD_INT.ADIart, ""))

        If OleCommand(gcmdOLE, "AD_INT") = False Then
            Return False
        Else
            Return True
        End If
' Any runtime error ends here with a message box and an explicit False, so callers only ever see
' the Boolean.
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update AD_INT")
        Return False
    End Function

    ''' <summary>
    ''' Adds a new row, with ADIadnr written into the SQL text and the other 42 columns bound from
    ''' Texte_AD_INT. After ADIadnr, the VALUES list holds 1 + 30 + 10 + 1 placeholders, matching
    ''' the array length. A new column needs changes here, in Texte_AD_INT, in Update_AD_INT and in
    ''' Read_AD_INT.
    ''' </summary>
    Public Function Insert_AD_INT(mAD_INT As AD_INT) As Boolean
        On Error GoTo ErrorHandler
        Replace_Az(mAD_INT)

        Dim gcmdOLE As OleDb.OleDbCommand
        Dim strSQL As String
        strSQL = "INSERT INTO AD_INT (ADIadnr, ADIart, ADI11, ADI12, ADI13, ADI14, ADI15, ADI21, ADI22, ADI23, ADI24, ADI25, ADI31, ADI32, ADI33, ADI34, ADI35, ADI41, ADI42, ADI43, ADI44, ADI45, ADI51, ADI52, ADI53, ADI54, ADI55, ADI61, ADI62, ADI63, ADI64, ADI65, ADIf01, ADIf02, ADIf03, ADIf04, ADIf05, ADIf06, ADIf07, ADIf08, ADIf09, ADIf10, ADIbem) VALUES (" &
                gAZ & mAD_INT.ADIadnr & gAZ & ", " &
                "?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
                "?)"
        gcmdOLE = New OleDb.OleDbCommand(strSQL, gCnn)
        For Each wert As String In Texte_AD_INT(mAD_INT)
            gcmdOLE.Parameters.AddWithValue("?", If(wert, ""))
        Next
        If OleCommand(gcmdOLE, "AD_INT") = False Then
            Return False
        Else
            Return True
        End If
ErrorHandler:
        ' DupKeyError inspects the error text. When it reports an existing key, the user gets the
        ' duplicate-key message; otherwise the raw error number and text are shown. Both paths
        ' return False.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert AD_INT")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert AD_INT")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the row for the given key and returns a new AD_INT. It returns Nothing when no row
    ''' matches, or after the message box when an error occurs.
    ''' </summary>
    Public Function Read_AD_INT(nADIadnr As Long, nADIart As String) As AD_INT
        On Error GoTo ErrorHandler
        Dim gcmdOLE As OleDb.OleDbCommand
        Dim grdrOLE As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim My_AD_INT As New AD_INT()
        ' ADIadnr is a Long and is concatenated as digits, so only ADIart needs a parameter.
        strSQL = "SELECT * FROM AD_INT WHERE ADIadnr = " & nADIadnr & " AND ADIart = ?"
        gcmdOLE = New OleDb.OleDbCommand(strSQL, gCnn)
        ' A Nothing ADIart is sent as an empty string, so the lookup then finds a row stored with
        ' an empty ADIart.
        gcmdOLE.Parameters.AddWithValue("?", If(nADIart, ""))
        grdrOLE = gcmdOLE.ExecuteReader()
        ' Only the first row is read. HasRows then tells whether the query found anything, so a
        ' missing key yields Nothing instead of values read from an empty reader.
        grdrOLE.Read()
        If grdrOLE.HasRows = True Then
            ' Each column goes through CheckDBNull with the matching type tag, and CLng or CStr is
            ' applied to that result rather than to the raw reader value.
            My_AD_INT.ADIadnr = CLng(CheckDBNull(grdrOLE.Item("ADIadnr"), enumObjectType.NummerType))
            My_AD_INT.ADIart = CStr(CheckDBNull(grdrOLE.Item("ADIart"), enumObjectType.StrTyp))
            My_AD_INT.ADI11 = CStr(CheckDBNull(grdrOLE.Item("ADI11"), enumObjectType.StrTyp))
            My_AD_INT.ADI12 = CStr(CheckDBNull(grdrOLE.Item("ADI12"), enumObjectType.StrTyp))
            My_AD_INT.ADI13 = CStr(CheckDBNull(grdrOLE.Item("ADI13"), enumObjectType.StrTyp))
            My_AD_INT.ADI14 = CStr(CheckDBNull(grdrOLE.Item("ADI14"), enumObjectType.StrTyp))
            My_AD_INT.ADI15 = CStr(CheckDBNull(grdrOLE.Item("ADI15"), enumObjectType.StrTyp))
            My_AD_INT.ADI21 = CStr(CheckDBNull(grdrOLE.Item("ADI21"), enumObjectType.StrTyp))
            My_AD_INT.ADI22 = CStr(CheckDBNull(grdrOLE.Item("ADI22"), enumObjectType.StrTyp))
            My_AD_INT.ADI23 = CStr(CheckDBNull(grdrOLE.Item("ADI23"), enumObjectType.StrTyp))
            My_AD_INT.ADI24 = CStr(CheckDBNull(grdrOLE.Item("ADI24"), enumObjectType.StrTyp))
            My_AD_INT.ADI25 = CStr(CheckDBNull(grdrOLE.Item("ADI25"), enumObjectType.StrTyp))
            My_AD_INT.ADI31 = CStr(CheckDBNull(grdrOLE.Item("ADI31"), enumObjectType.StrTyp))
            My_AD_INT.ADI32 = CStr(CheckDBNull(grdrOLE.Item("ADI32"), enumObjectType.StrTyp))
            My_AD_INT.ADI33 = CStr(CheckDBNull(grdrOLE.Item("ADI33"), enumObjectType.StrTyp))
            My_AD_INT.ADI34 = CStr(CheckDBNull(grdrOLE.Item("ADI34"), enumObjectType.StrTyp))
            My_AD_INT.ADI35 = CStr(CheckDBNull(grdrOLE.Item("ADI35"), enumObjectType.StrTyp))
            My_AD_INT.ADI41 = CStr(CheckDBNull(grdrOLE.Item("ADI41"), enumObjectType.StrTyp))
            My_AD_INT.ADI42 = CStr(CheckDBNull(grdrOLE.Item("ADI42"), enumObjectType.StrTyp))
            My_AD_INT.ADI43 = CStr(CheckDBNull(grdrOLE.Item("ADI43"), enumObjectType.StrTyp))
            My_AD_INT.ADI44 = CStr(CheckDBNull(grdrOLE.Item("ADI44"), enumObjectType.StrTyp))
            My_AD_INT.ADI45 = CStr(CheckDBNull(grdrOLE.Item("ADI45"), enumObjectType.StrTyp))
            My_AD_INT.ADI51 = CStr(CheckDBNull(grdrOLE.Item("ADI51"), enumObjectType.StrTyp))
            My_AD_INT.ADI52 = CStr(CheckDBNull(grdrOLE.Item("ADI52"), enumObjectType.StrTyp))
            My_AD_INT.ADI53 = CStr(CheckDBNull(grdrOLE.Item("ADI53"), enumObjectType.StrTyp))
            My_AD_INT.ADI54 = CStr(CheckDBNull(grdrOLE.Item("ADI54"), enumObjectType.StrTyp))
            My_AD_INT.ADI55 = CStr(CheckDBNull(grdrOLE.Item("ADI55"), enumObjectType.StrTyp))
            My_AD_INT.ADI61 = CStr(CheckDBNull(grdrOLE.Item("ADI61"), enumObjectType.StrTyp))
            My_AD_INT.ADI62 = CStr(CheckDBNull(grdrOLE.Item("ADI62"), enumObjectType.StrTyp))
            My_AD_INT.ADI63 = CStr(CheckDBNull(grdrOLE.Item("ADI63"), enumObjectType.StrTyp))
            My_AD_INT.ADI64 = CStr(CheckDBNull(grdrOLE.Item("ADI64"), enumObjectType.StrTyp))
            My_AD_INT.ADI65 = CStr(CheckDBNull(grdrOLE.Item("ADI65"), enumObjectType.StrTyp))
            My_AD_INT.ADIf01 = CStr(CheckDBNull(grdrOLE.Item("ADIf01"), enumObjectType.StrTyp))
            My_AD_INT.ADIf02 = CStr(CheckDBNull(grdrOLE.Item("ADIf02"), enumObjectType.StrTyp))
            My_AD_INT.ADIf03 = CStr(CheckDBNull(grdrOLE.Item("ADIf03"), enumObjectType.StrTyp))
            My_AD_INT.ADIf04 = CStr(CheckDBNull(grdrOLE.Item("ADIf04"), enumObjectType.StrTyp))
            My_AD_INT.ADIf05 = CStr(CheckDBNull(grdrOLE.Item("ADIf05"), enumObjectType.StrTyp))
            My_AD_INT.ADIf06 = CStr(CheckDBNull(grdrOLE.Item("ADIf06"), enumObjectType.StrTyp))
            My_AD_INT.ADIf07 = CStr(CheckDBNull(grdrOLE.Item("ADIf07"), enumObjectType.StrTyp))
            My_AD_INT.ADIf08 = CStr(CheckDBNull(grdrOLE.Item("ADIf08"), enumObjectType.StrTyp))
            My_AD_INT.ADIf09 = CStr(CheckDBNull(grdrOLE.Item("ADIf09"), enumObjectType.StrTyp))
            My_AD_INT.ADIf10 = CStr(CheckDBNull(grdrOLE.Item("ADIf10"), enumObjectType.StrTyp))
            My_AD_INT.ADIbem = CStr(CheckDBNull(grdrOLE.Item("ADIbem"), enumObjectType.StrTyp))
            ' Normalises an empty ADIf03 to "0" after the load, so callers reading this field get
            ' "0" rather than an empty string.
            If My_AD_INT.ADIf03 = "" Then My_AD_INT.ADIf03 = "0"
        Else
            My_AD_INT = Nothing
        End If
        ' Closed before returning, because an open reader would keep the shared connection busy
        ' for the next command.
        grdrOLE.Close()
        Return My_AD_INT
ErrorHandler:
        ' grdrOLE may still be Nothing if the error came before ExecuteReader, hence the check
        ' before closing.
        If grdrOLE IsNot Nothing AndAlso Not grdrOLE.IsClosed Then grdrOLE.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_AD_INT")
        ' Exit Function returns the default Nothing for the AD_INT result, the same value a
        ' missing row produces.
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the 42 values in the exact column order used by both Insert and Update: ADIart, ADI11
    ''' to ADI65 row by row, ADIf01 to ADIf10, then ADIbem. ADIadnr is not in the array because both
    ''' statements place it in the SQL text.
    ''' </summary>
    Private Function Texte_AD_INT(mAD_INT As AD_INT) As String()
        Return New String() {mAD_INT.ADIart,
                mAD_INT.ADI11, mAD_INT.ADI12, mAD_INT.ADI13, mAD_INT.ADI14, mAD_INT.ADI15,
                mAD_INT.ADI21, mAD_INT.ADI22, mAD_INT.ADI23, mAD_INT.ADI24, mAD_INT.ADI25,
                mAD_INT.ADI31, mAD_INT.ADI32, mAD_INT.ADI33, mAD_INT.ADI34, mAD_INT.ADI35,
                mAD_INT.ADI41, mAD_INT.ADI42, mAD_INT.ADI43, mAD_INT.ADI44, mAD_INT.ADI45,
                mAD_INT.ADI51, mAD_INT.ADI52, mAD_INT.ADI53, mAD_INT.ADI54, mAD_INT.ADI55,
                mAD_INT.ADI61, mAD_INT.ADI62, mAD_INT.ADI63, mAD_INT.ADI64, mAD_INT.ADI65,
                mAD_INT.ADIf01, mAD_INT.ADIf02, mAD_INT.ADIf03, mAD_INT.ADIf04, mAD_INT.ADIf05,
                mAD_INT.ADIf06, mAD_INT.ADIf07, mAD_INT.ADIf08, mAD_INT.ADIf09, mAD_INT.ADIf10,
                mAD_INT.ADIbem}
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in ADIf01 to ADIf10 and ADIbem; for example,
    ''' a remark of 12" pipe becomes 12' pipe. The parameter has no declared type, so it is Object
    ''' and the property access is late-bound. Because the argument is a class instance, the changes
    ''' land on the caller's object, and the returned value is that same object.
    ''' </summary>
    Private Function Replace_Az(ByVal mAD_INT) As AD_INT
        mAD_INT.ADIf01 = Replace(mAD_INT.ADIf01, Chr(34), Chr(39))
        mAD_INT.ADIf02 = Replace(mAD_INT.ADIf02, Chr(34), Chr(39))
        mAD_INT.ADIf03 = Replace(mAD_INT.ADIf03, Chr(34), Chr(39))
        mAD_INT.ADIf04 = Replace(mAD_INT.ADIf04, Chr(34), Chr(39))
        mAD_INT.ADIf05 = Replace(mAD_INT.ADIf05, Chr(34), Chr(39))
        mAD_INT.ADIf06 = Replace(mAD_INT.ADIf06, Chr(34), Chr(39))
        mAD_INT.ADIf07 = Replace(mAD_INT.ADIf07, Chr(34), Chr(39))
        mAD_INT.ADIf08 = Replace(mAD_INT.ADIf08, Chr(34), Chr(39))
        mAD_INT.ADIf09 = Replace(mAD_INT.ADIf09, Chr(34), Chr(39))
        mAD_INT.ADIf10 = Replace(mAD_INT.ADIf10, Chr(34), Chr(39))
        mAD_INT.ADIbem = Replace(mAD_INT.ADIbem, Chr(34), Chr(39))
        Return mAD_INT
    End Function

#Region "Properties"
    ''' <summary>
    ''' The properties are plain pass-throughs to the fields with no validation; each Get body
    ''' assigns to the property name, which sets the return value.
    ''' </summary>
    Property ADIadnr As Long
        Get
            ADIadnr = mADIadnr
        End Get
        Set(wert As Long)
            mADIadnr = wert
        End Set
    End Property

    Property ADIart As String
        Get
            ADIart = mADIart
        End Get
        Set(wert As String)
            mADIart = wert
        End Set
    End Property

    Property ADI11 As String
        Get
            ADI11 = mADI11
        End Get
        Set(wert As String)
            mADI11 = wert
        End Set
    End Property

    Property ADI12 As String
        Get
            ADI12 = mADI12
        End Get
        Set(wert As String)
            mADI12 = wert
        End Set
    End Property

    Property ADI13 As String
        Get
            ADI13 = mADI13
        End Get
        Set(wert As String)
            mADI13 = wert
        End Set
    End Property

    Property ADI14 As String
        Get
            ADI14 = mADI14
        End Get
        Set(wert As String)
            mADI14 = wert
        End Set
    End Property

    Property ADI15 As String
        Get
            ADI15 = mADI15
        End Get
        Set(wert As String)
            mADI15 = wert
        End Set
    End Property

    Property ADI21 As String
        Get
            ADI21 = mADI21
        End Get
        Set(wert As String)
            mADI21 = wert
        End Set
    End Property

    Property ADI22 As String
        Get
            ADI22 = mADI22
        End Get
        Set(wert As String)
            mADI22 = wert
        End Set
    End Property

    Property ADI23 As String
        Get
            ADI23 = mADI23
        End Get
        Set(wert As String)
            mADI23 = wert
        End Set
    End Property

    Property ADI24 As String
        Get
            ADI24 = mADI24
        End Get
        Set(wert As String)
            mADI24 = wert
        End Set
    End Property

    Property ADI25 As String
        Get
            ADI25 = mADI25
        End Get
        Set(wert As String)
            mADI25 = wert
        End Set
    End Property

    Property ADI31 As String
        Get
            ADI31 = mADI31
        End Get
        Set(wert As String)
            mADI31 = wert
        End Set
    End Property

    Property ADI32 As String
        Get
            ADI32 = mADI32
        End Get
        Set(wert As String)
            mADI32 = wert
        End Set
    End Property

    Property ADI33 As String
        Get
            ADI33 = mADI33
        End Get
        Set(wert As String)
            mADI33 = wert
        End Set
    End Property

    Property ADI34 As String
        Get
            ADI34 = mADI34
        End Get
        Set(wert As String)
            mADI34 = wert
        End Set
    End Property

    Property ADI35 As String
        Get
            ADI35 = mADI35
        End Get
        Set(wert As String)
            mADI35 = wert
        End Set
    End Property

    Property ADI41 As String
        Get
            ADI41 = mADI41
        End Get
        Set(wert As String)
            mADI41 = wert
        End Set
    End Property

    Property ADI42 As String
        Get
            ADI42 = mADI42
        End Get
        Set(wert As String)
            mADI42 = wert
        End Set
    End Property

    Property ADI43 As String
        Get
            ADI43 = mADI43
        End Get
        Set(wert As String)
            mADI43 = wert
        End Set
    End Property

    Property ADI44 As String
        Get
            ADI44 = mADI44
        End Get
        Set(wert As String)
            mADI44 = wert
        End Set
    End Property

    Property ADI45 As String
        Get
            ADI45 = mADI45
        End Get
        Set(wert As String)
            mADI45 = wert
        End Set
    End Property

    Property ADI51 As String
        Get
            ADI51 = mADI51
        End Get
        Set(wert As String)
            mADI51 = wert
        End Set
    End Property

    Property ADI52 As String
        Get
            ADI52 = mADI52
        End Get
        Set(wert As String)
            mADI52 = wert
        End Set
    End Property

    Property ADI53 As String
        Get
            ADI53 = mADI53
        End Get
        Set(wert As String)
            mADI53 = wert
        End Set
    End Property

    Property ADI54 As String
        Get
            ADI54 = mADI54
        End Get
        Set(wert As String)
            mADI54 = wert
        End Set
    End Property

    Property ADI55 As String
        Get
            ADI55 = mADI55
        End Get
        Set(wert As String)
            mADI55 = wert
        End Set
    End Property

    Property ADI61 As String
        Get
            ADI61 = mADI61
        End Get
        Set(wert As String)
            mADI61 = wert
        End Set
    End Property

    Property ADI62 As String
        Get
            ADI62 = mADI62
        End Get
        Set(wert As String)
            mADI62 = wert
        End Set
    End Property

    Property ADI63 As String
        Get
            ADI63 = mADI63
        End Get
        Set(wert As String)
            mADI63 = wert
        End Set
    End Property

    Property ADI64 As String
        Get
            ADI64 = mADI64
        End Get
        Set(wert As String)
            mADI64 = wert
        End Set
    End Property

    Property ADI65 As String
        Get
            ADI65 = mADI65
        End Get
        Set(wert As String)
            mADI65 = wert
        End Set
    End Property


    Property ADIf01 As String
        Get
            ADIf01 = mADIf01
        End Get
        Set(wert As String)
            mADIf01 = wert
        End Set
    End Property

    Property ADIf02 As String
        Get
            ADIf02 = mADIf02
        End Get
        Set(wert As String)
            mADIf02 = wert
        End Set
    End Property

    Property ADIf03 As String
        Get
            ADIf03 = mADIf03
        End Get
        Set(wert As String)
            mADIf03 = wert
        End Set
    End Property

    Property ADIf04 As String
        Get
            ADIf04 = mADIf04
        End Get
        Set(wert As String)
            mADIf04 = wert
        End Set
    End Property

    Property ADIf05 As String
        Get
            ADIf05 = mADIf05
        End Get
        Set(wert As String)
            mADIf05 = wert
        End Set
    End Property

    Property ADIf06 As String
        Get
            ADIf06 = mADIf06
        End Get
        Set(wert As String)
            mADIf06 = wert
        End Set
    End Property

    Property ADIf07 As String
        Get
            ADIf07 = mADIf07
        End Get
        Set(wert As String)
            mADIf07 = wert
        End Set
    End Property

    Property ADIf08 As String
        Get
            ADIf08 = mADIf08
        End Get
        Set(wert As String)
            mADIf08 = wert
        End Set
    End Property

    Property ADIf09 As String
        Get
            ADIf09 = mADIf09
        End Get
        Set(wert As String)
            mADIf09 = wert
        End Set
    End Property

    Property ADIf10 As String
        Get
            ADIf10 = mADIf10
        End Get
        Set(wert As String)
            mADIf10 = wert
        End Set
    End Property

    Property ADIbem As String
        Get
            ADIbem = mADIbem
        End Get
        Set(wert As String)
            mADIbem = wert
        End Set
    End Property

#End Region
End Class
