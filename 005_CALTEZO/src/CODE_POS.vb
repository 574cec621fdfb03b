' Reads and writes rows of the CODE_POS table through the shared OleDb connection gCnn. Rows are
' keyed by CTPcodename plus CTPindex, and each instance holds one row's columns. Before binding,
' the writer methods set CTPloek to either "*" or a single space and turn double quotes into
' single quotes; they then bind every value as text, by position, in the order of the SQL column
' list. Update_CODE_POS first reads the stored row and lets CheckAEDA decide, from the stored and
' the caller's CTPaeda, whether to write. The two shared GetPut functions return the index of a
' row with matching text, or create one at the next free three-digit index; they use the quiet
' insert and a follow-up read to tell a taken index from another failure. Most failures show a
' message box and return False, Nothing or an empty string instead of throwing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class CODE_POS
    ''' <summary>
    ''' These backing fields mirror the CODE_POS columns one to one. Read_CODE_POS fills them, and
    ''' Update_CODE_POS reads mCTPaeda of a freshly read instance directly.
    ''' </summary>
    Private mCTPcodename As String
    Private mCTPindex As String
    Private mCTPcodeart As String
    Private mCTPsort As Long
    Private mCTPtxt1 As String
    Private mCTPtxt2 As String
    Private mCTPtxt3 As String
    Private mCTPtxt4 As String
    Private mCTPtxt5 As String
    Private mCTPtxt6 As String
    Private mCTPmemo1 As String
    Private mCTPnum1 As Decimal
    Private mCTPnum2 As Decimal
    Private mCTPdat1 As Date
    Private mCTPdat2 As Date
    Private mCTPbemerkung As String
    Private mCTPloek As String
    Private mCTPaeda As Date
    Private mCTPaeuser As String
    Private mCTPerda As Date
    Private mCTPeruser As String

    ''' <summary>
    ''' Deletes the one row keyed by the argument's CTPcodename and CTPindex. The argument is late
    ''' bound, so any object with those two properties works, and a Nothing value concatenated with
    ''' "" binds as an empty string. Returns True on success. A False from OleCommand or a runtime
    ''' error returns Nothing, which this Boolean function turns into False; the runtime error case
    ''' shows a message first.
    ''' </summary>
    Public Function Delete_CODE_POS(ByVal mCODE_POS As Object) As Boolean
        'Funktion zum Löschen eines Satzes in der Tabelle CODE_POS
        On Error GoTo L0

        Dim inSQL As String
        Dim inCmd As OleDb.OleDbCommand

        inSQL = "DELETE FROM CODE_POS WHERE CTPcodename = ? AND CTPINDEX = ?"

        'Command erzeugen und ausführen
        inCmd = New OleDb.OleDbCommand(inSQL, gCnn)
        ' OleDb binds ? markers by position, not by name, so these two must stay in WHERE order:
        ' code name first, then index.
        inCmd.Parameters.AddWithValue("@CTPcodename", "" & mCODE_POS.CTPcodename)
        inCmd.Parameters.AddWithValue("@CTPindex", "" & mCODE_POS.CTPindex)
        If Not OleCommand(inCmd, "CODE_POS") Then
            Return Nothing
        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_CODE_POS")
        Return Nothing

    End Function

    ''' <summary>
    ''' Overwrites every column of the row with the argument's key, after a CTPaeda check against
    ''' the stored row. Returns True on success and False when the check, OleCommand or any runtime
    ''' step fails. The argument is modified in place by the CTPloek rule and Replace_Az before
    ''' binding.
    ''' </summary>
    Public Function Update_CODE_POS(ByVal mCODE_POS As Object) As Boolean
        'Funktion zum Erfassen von einem Satzes in der Tabelle CODE_POS
        Dim inCmd As OleDb.OleDbCommand
        Dim inSQL As String
        Dim fCODE_POS As New CODE_POS

        On Error GoTo L0

        'Prüfen, ob Datensatz bearbeitet werden darf
        fCODE_POS = fCODE_POS.Read_CODE_POS(mCODE_POS.CTPcodename, mCODE_POS.CTPindex)
        ' fCODE_POS.mCTPaeda reads the stored row's private field, which code inside the class may
        ' do. If no row has this key, Read_CODE_POS returns Nothing, this access raises an error,
        ' and control ends at L0 with a message and False.
        If Not CheckAEDA(fCODE_POS.mCTPaeda, mCODE_POS.CTPaeda) Then
            Return Nothing
        End If

        'Update start

        If mCODE_POS.CTPloek <> "*" Then
            ' Any CTPloek other than "*", including Nothing or an empty string, becomes a single
            ' space, so writes from this class store only these two values.
            mCODE_POS.CTPloek = " "
        End If

        'Anführungszeichen in Hochkommata ändern, da es sonst Fehler gibt
        Replace_Az(mCODE_POS)

        ' The key columns appear in SET as well as WHERE and receive the same values, so this
        ' statement never moves a row to another key.
        inSQL = "UPDATE CODE_POS set " &
                    "CTPcodename = ?, " &
                    "CTPindex = ?, " &
                    "CTPcodeart = ?, " &
                    "CTPsort = ?, " &
                    "CTPtxt1 = ?, " &
                    "CTPtxt2 = ?, " &
                    "CTPtxt3 = ?, " &
                    "CTPtxt4 = ?, " &
                    "CTPtxt5 = ?, " &
                    "CTPtxt6 = ?, " &
                    "CTPmemo1 = ?, " &
                    "CTPnum1 = ?, " &
                    "CTPnum2 = ?, " &
                    "CTPdat1 = ?, " &
                    "CTPdat2 = ?, " &
                    "CTPbemerkung = ?, " &
                    "CTPloek = ?, " &
                    "CTPaeda = ?, " &
                    "CTPaeuser = ?, " &
                    "CTPerda = ?, " &
                    "CTPeruser = ? " &
                    " WHERE CTPcodename = ? AND CTPINDEX = ?"

        'Command erzeugen und ausführen
        inCmd = New OleDb.OleDbCommand(inSQL, gCnn)
        ' Values are bound in SET order, followed by the two WHERE values; the names are only
        ' labels. Each value goes through "" &, so numbers and dates reach the provider as text
        ' made by VB's string conversion, for example a CTPsort of 5 as "5".
        inCmd.Parameters.AddWithValue("@CTPcodename", "" & mCODE_POS.CTPcodename)
        inCmd.Parameters.AddWithValue("@CTPindex", "" & mCODE_POS.CTPindex)
        inCmd.Parameters.AddWithValue("@CTPcodeart", "" & mCODE_POS.CTPcodeart)
        inCmd.Parameters.AddWithValue("@CTPsort", "" & mCODE_POS.CTPsort)
        inCmd.Parameters.AddWithValue("@CTPtxt1", "" & mCODE_POS.CTPtxt1)
        inCmd.Parameters.AddWithValue("@CTPtxt2", "" & mCODE_POS.CTPtxt2)
        inCmd.Parameters.AddWithValue("@CTPtxt3", "" & mCODE_POS.CTPtxt3)
        inCmd.Parameters.AddWithValue("@CTPtxt4", "" & mCODE_POS.CTPtxt4)
        inCmd.Parameters.AddWithValue("@CTPtxt5", "" & mCODE_POS.CTPtxt5)
        inCmd.Parameters.AddWithValue("@CTPtxt6", "" & mCODE_POS.CTPtxt6)
        inCmd.Parameters.AddWithValue("@CTPmemo1", "" & mCODE_POS.CTPmemo1)
        inCmd.Parameters.AddWithValue("@CTPnum1", "" & StrFld(mCODE_POS.CTPnum1))
        inCmd.Parameters.AddWithValue("@CTPnum2", "" & StrFld(mCODE_POS.CTPnum2))
        inCmd.Parameters.AddWithValue("@CTPdat1", "" & mCODE_POS.CTPdat1)
        inCmd.Parameters.AddWithValue("@CTPdat2", "" & mCODE_POS.CTPdat2)
        inCmd.Parameters.AddWithValue("@CTPbemerkung", "" & mCODE_POS.CTPbemerkung)
        inCmd.Parameters.AddWithValue("@CTPloek", "" & mCODE_POS.CTPloek)
        ' CTPaeda and CTPaeuser are replaced by Now() and gWinUser, while CTPerda and CTPeruser
        ' keep whatever the caller's object carries.
        inCmd.Parameters.AddWithValue("@CTPaeda", "" & Now())
        inCmd.Parameters.AddWithValue("@CTPaeuser", "" & gWinUser)
        inCmd.Parameters.AddWithValue("@CTPerda", "" & mCODE_POS.CTPerda)
        inCmd.Parameters.AddWithValue("@CTPeruser", "" & mCODE_POS.CTPeruser)
        ' These two fill the WHERE markers; the W prefix only keeps the labels distinct from the
        ' SET labels above.
        inCmd.Parameters.AddWithValue("@WCTPcodename", "" & mCODE_POS.CTPcodename)
        inCmd.Parameters.AddWithValue("@WCTPindex", "" & mCODE_POS.CTPindex)
        If Not OleCommand(inCmd, "CODE_POS") Then
            Return Nothing
        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update CODE_POS")
        Return Nothing

    End Function

    ''' <summary>
    ''' Inserts the argument as a new row and returns True, or False after a failure. A duplicate
    ''' key gets its own message, other errors show their number and text, and a False from
    ''' OleCommand is passed on.
    ''' </summary>
    Public Function Insert_CODE_POS(ByVal mCODE_POS As Object) As Boolean
        'Funktion zum Erfassen von einem Satzes in der Tabelle CODE_POS

        Dim inCmd As OleDb.OleDbCommand
        Dim inSQL As String

        On Error GoTo L0

        If mCODE_POS.CTPloek <> "*" Then mCODE_POS.CTPloek = " "

        'Anführungszeichen in Hochkommata ändern, da es sonst Fehler gibt
        Replace_Az(mCODE_POS)

        inSQL = "INSERT INTO CODE_POS " &
                " (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPtxt2, CTPtxt3, CTPtxt4, CTPtxt5, CTPtxt6, CTPmemo1, " &
                "CTPnum1, CTPnum2, CTPdat1, CTPdat2, CTPbemerkung, CTPloek, CTPaeda, CTPaeuser, CTPerda, CTPeruser)" &
                " VALUES " &
                "(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        'Command erzeugen und ausführen
        inCmd = New OleDb.OleDbCommand(inSQL, gCnn)
        ' AddInsertParameters sets CTPaeda and CTPerda to the same current time and both user
        ' columns to gWinUser, so those four values on the object are not used.
        AddInsertParameters(inCmd, mCODE_POS)
        If Not OleCommand(inCmd, "CODE_POS") Then
            Return Nothing
        End If

        Return True

L0:
        ' A duplicate key is told apart from other errors only by DupKeyError inspecting the error
        ' text. Both branches then return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert CODE_POS")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert CODE_POS")
        End If

        Return Nothing
    End Function

    'Ohne Meldung eine FehlerfunktionInsert_CODE_POS_quiet
    Public Function Insert_CODE_POS_quiet(ByVal mCODE_POS As CODE_POS) As Boolean
        'Funktion zum Erfassen von einem Satzes in der Tabelle CODE_POS

        Dim inCmd As OleDb.OleDbCommand
        Dim inSQL As String

        ' Uses the same statement and parameters as Insert_CODE_POS but runs ExecuteNonQuery
        ' directly, so every failure lands at L0. A duplicate key returns False silently; any
        ' other error shows a message and also returns False. Callers must therefore check
        ' separately which case occurred, as the GetPut functions do with Read_CODE_POS.
        On Error GoTo L0


        If mCODE_POS.CTPloek <> "*" Then mCODE_POS.CTPloek = " "

        'Anführungszeichen in Hochkommata ändern, da es sonst Fehler gibt
        Replace_Az(mCODE_POS)

        inSQL = "INSERT INTO CODE_POS " &
                " (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPtxt2, CTPtxt3, CTPtxt4, CTPtxt5, CTPtxt6, CTPmemo1, " &
                "CTPnum1, CTPnum2, CTPdat1, CTPdat2, CTPbemerkung, CTPloek, CTPaeda, CTPaeuser, CTPerda, CTPeruser)" &
                " VALUES " &
                "(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        'Command erzeugen und ausführen
        inCmd = New OleDb.OleDbCommand(inSQL, gCnn)
        AddInsertParameters(inCmd, mCODE_POS)
        inCmd.ExecuteNonQuery()

        Return True

L0:
        If DupKeyError(Err.Description) Then
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert CODE_POS")
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a new object filled from the row with the given key, or Nothing when no row matches
    ''' or the query fails. The instance it is called on is left unchanged, which is why callers use
    ''' the returned value. Null arguments are bound as empty strings.
    ''' </summary>
    Public Function Read_CODE_POS(ByVal nCTPcodename As String,
                                  ByVal nCTPindex As String) As CODE_POS
        'Funktion zum Lesen von einem Satz aus der Tabelle CODE_POS

        Dim inSQL As String
        Dim inCmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim tmpCODE_POS As New CALTEZO.CODE_POS
        Try

            'SQL-String
            inSQL = "SELECT * FROM CODE_POS WHERE CTPcodename = ? AND CTPindex = ?"

            inCmd = New OleDb.OleDbCommand(inSQL, gCnn)
            inCmd.Parameters.AddWithValue("@CTPcodename", If(nCTPcodename, ""))
            inCmd.Parameters.AddWithValue("@CTPindex", If(nCTPindex, ""))
            dr = inCmd.ExecuteReader()
            ' Only the first row is read, which is the whole result when the key pair is unique.
            ' HasRows is checked after Read, so an empty result goes to the Else branch and yields
            ' Nothing.
            dr.Read()

            If dr.HasRows Then
                tmpCODE_POS.CTPcodename = CheckDBNull(dr.Item("CTPcodename"), enumObjectType.cstr)
                tmpCODE_POS.CTPindex = CheckDBNull(dr.Item("CTPindex"), enumObjectType.cstr)
                tmpCODE_POS.CTPcodeart = CheckDBNull(dr.Item("CTPcodeart"), enumObjectType.cstr)
                tmpCODE_POS.CTPsort = CheckDBNull(dr.Item("CTPsort"), enumObjectType.clng)
                tmpCODE_POS.CTPtxt1 = CheckDBNull(dr.Item("CTPtxt1"), enumObjectType.cstr)
                tmpCODE_POS.CTPtxt2 = CheckDBNull(dr.Item("CTPtxt2"), enumObjectType.cstr)
                tmpCODE_POS.CTPtxt3 = CheckDBNull(dr.Item("CTPtxt3"), enumObjectType.cstr)
                tmpCODE_POS.CTPtxt4 = CheckDBNull(dr.Item("CTPtxt4"), enumObjectType.cstr)
                tmpCODE_POS.CTPtxt5 = CheckDBNull(dr.Item("CTPtxt5"), enumObjectType.cstr)
                tmpCODE_POS.CTPtxt6 = CheckDBNull(dr.Item("CTPtxt6"), enumObjectType.cstr)
                tmpCODE_POS.CTPmemo1 = CheckDBNull(dr.Item("CTPmemo1"), enumObjectType.cstr)
                tmpCODE_POS.CTPnum1 = CheckDBNull(dr.Item("CTPnum1"), enumObjectType.CDec)
                tmpCODE_POS.CTPnum2 = CheckDBNull(dr.Item("CTPnum2"), enumObjectType.CDec)
                tmpCODE_POS.CTPdat1 = CheckDBNull(dr.Item("CTPdat1"), enumObjectType.CDat)
                tmpCODE_POS.CTPdat2 = CheckDBNull(dr.Item("CTPdat2"), enumObjectType.CDat)
                tmpCODE_POS.CTPbemerkung = CheckDBNull(dr.Item("CTPbemerkung"), enumObjectType.cstr)
                tmpCODE_POS.CTPloek = CheckDBNull(dr.Item("CTPloek"), enumObjectType.cstr)
                tmpCODE_POS.CTPaeda = CheckDBNull(dr.Item("CTPaeda"), enumObjectType.CDat)
                tmpCODE_POS.CTPaeuser = CheckDBNull(dr.Item("CTPaeuser"), enumObjectType.cstr)
                tmpCODE_POS.CTPerda = CheckDBNull(dr.Item("CTPerda"), enumObjectType.CDat)
                tmpCODE_POS.CTPeruser = CheckDBNull(dr.Item("CTPeruser"), enumObjectType.cstr)

            Else
                tmpCODE_POS = Nothing

            End If

            dr.Close()

            Read_CODE_POS = tmpCODE_POS

        Catch ex As Exception
            ' Any exception shows its text plus the key as (codename|index) and returns Nothing,
            ' the same result as a missing row, so callers cannot tell the two apart by the
            ' result.
            MsgBox(ex.ToString & vbCrLf & "(" & nCTPcodename & "|" & nCTPindex & ")", MsgBoxStyle.Critical, "Fehler in Read_CODE_POS")
            Read_CODE_POS = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Builds a record without querying CODE_POS here. The key comes from the arguments, and txt1
    ''' to txt6, num1 and memo1 come from A_BO lookups. codeart, sort, num2, the dates and the audit
    ''' fields keep their defaults. An empty or Nothing CTPtxt1 turns the whole result into Nothing.
    ''' </summary>
    Public Function Lade_CODE_POS(ByVal nCTPcodename As String,
                                  ByVal nCTPindex As String) As CODE_POS
        'Funktion zum Lesen von einem Satz aus der Tabelle CODE_POS

        Dim tmpCODE_POS As New CALTEZO.CODE_POS


        tmpCODE_POS.CTPcodename = nCTPcodename
        tmpCODE_POS.CTPindex = nCTPindex
        tmpCODE_POS.CTPtxt1 = A_BO.LadeCodebezeichnung(nCTPcodename, nCTPindex, "A")
        tmpCODE_POS.CTPtxt2 = A_BO.LadeCodebezeichnung_2(nCTPcodename, nCTPindex, "A")
        tmpCODE_POS.CTPtxt3 = A_BO.LadeCodebezeichnung_3(nCTPcodename, nCTPindex, "A")
        tmpCODE_POS.CTPtxt4 = A_BO.LadeCodebezeichnung_4(nCTPcodename, nCTPindex, "A")
        tmpCODE_POS.CTPtxt5 = A_BO.LadeCodebezeichnung_5(nCTPcodename, nCTPindex)
        tmpCODE_POS.CTPtxt6 = A_BO.LadeCodebezeichnung_6(nCTPcodename, nCTPindex)
        tmpCODE_POS.CTPnum1 = A_BO.LadeCodeNum1(nCTPcodename, nCTPindex)
        tmpCODE_POS.CTPmemo1 = A_BO.LadeCodeMemo(nCTPcodename, nCTPindex)
        If tmpCODE_POS.CTPtxt1 Is Nothing Or tmpCODE_POS.CTPtxt1 = "" Then tmpCODE_POS = Nothing
        Lade_CODE_POS = tmpCODE_POS

    End Function

    ''' <summary>
    ''' Binds the 21 INSERT values in the column-list order that both insert methods share;
    ''' reordering either list breaks the positional binding. nowText is computed once, so CTPaeda
    ''' and CTPerda get identical text even if the clock advances between the two additions.
    ''' </summary>
    Private Sub AddInsertParameters(ByVal inCmd As OleDb.OleDbCommand, ByVal mCODE_POS As Object)
        'Parameter für INSERT in der Reihenfolge der Spaltenliste
        Dim nowText As String = "" & Now()
        inCmd.Parameters.AddWithValue("@CTPcodename", "" & mCODE_POS.CTPcodename)
        inCmd.Parameters.AddWithValue("@CTPindex", "" & mCODE_POS.CTPindex)
        inCmd.Parameters.AddWithValue("@CTPcodeart", "" & mCODE_POS.CTPcodeart)
        inCmd.Parameters.AddWithValue("@CTPsort", "" & mCODE_POS.CTPsort)
        inCmd.Parameters.AddWithValue("@CTPtxt1", "" & mCODE_POS.CTPtxt1)
        inCmd.Parameters.AddWithValue("@CTPtxt2", "" & mCODE_POS.CTPtxt2)
        inCmd.Parameters.AddWithValue("@CTPtxt3", "" & mCODE_POS.CTPtxt3)
        inCmd.Parameters.AddWithValue("@CTPtxt4", "" & mCODE_POS.CTPtxt4)
        inCmd.Parameters.AddWithValue("@CTPtxt5", "" & mCODE_POS.CTPtxt5)
        inCmd.Parameters.AddWithValue("@CTPtxt6", "" & mCODE_POS.CTPtxt6)
        inCmd.Parameters.AddWithValue("@CTPmemo1", "" & mCODE_POS.CTPmemo1)
        inCmd.Parameters.AddWithValue("@CTPnum1", "" & StrFld(mCODE_POS.CTPnum1))
        inCmd.Parameters.AddWithValue("@CTPnum2", "" & StrFld(mCODE_POS.CTPnum2))
        inCmd.Parameters.AddWithValue("@CTPdat1", "" & mCODE_POS.CTPdat1)
        inCmd.Parameters.AddWithValue("@CTPdat2", "" & mCODE_POS.CTPdat2)
        inCmd.Parameters.AddWithValue("@CTPbemerkung", "" & mCODE_POS.CTPbemerkung)
        inCmd.Parameters.AddWithValue("@CTPloek", "" & mCODE_POS.CTPloek)
        inCmd.Parameters.AddWithValue("@CTPaeda", nowText)
        inCmd.Parameters.AddWithValue("@CTPaeuser", "" & gWinUser)
        inCmd.Parameters.AddWithValue("@CTPerda", nowText)
        inCmd.Parameters.AddWithValue("@CTPeruser", "" & gWinUser)
    End Sub

    ''' <summary>
    ''' Replaces every double quote with a single quote in all string fields, changing the passed
    ''' object itself because it is a reference; numbers and dates are left alone. Callers ignore
    ''' the return value and rely on the in-place change. For example, a CTPtxt1 of 12"-Rohr becomes
    ''' 12'-Rohr.
    ''' </summary>
    Private Function Replace_Az(ByVal mCODE_POS As Object) As CODE_POS
        'Funktion ersetzt das Anführungszeichen durch Hochkomma, da es sonst zu Fehlern beim Schreiben in die DB kommt.

        mCODE_POS.CTPcodename = Replace(mCODE_POS.CTPcodename, Chr(34), Chr(39))
        mCODE_POS.CTPindex = Replace(mCODE_POS.CTPindex, Chr(34), Chr(39))
        mCODE_POS.CTPcodeart = Replace(mCODE_POS.CTPcodeart, Chr(34), Chr(39))
        mCODE_POS.CTPtxt1 = Replace(mCODE_POS.CTPtxt1, Chr(34), Chr(39))
        mCODE_POS.CTPtxt2 = Replace(mCODE_POS.CTPtxt2, Chr(34), Chr(39))
        mCODE_POS.CTPtxt3 = Replace(mCODE_POS.CTPtxt3, Chr(34), Chr(39))
        mCODE_POS.CTPtxt4 = Replace(mCODE_POS.CTPtxt4, Chr(34), Chr(39))
        mCODE_POS.CTPtxt5 = Replace(mCODE_POS.CTPtxt5, Chr(34), Chr(39))
        mCODE_POS.CTPtxt6 = Replace(mCODE_POS.CTPtxt6, Chr(34), Chr(39))
        mCODE_POS.CTPmemo1 = Replace(mCODE_POS.CTPmemo1, Chr(34), Chr(39))
        mCODE_POS.CTPbemerkung = Replace(mCODE_POS.CTPbemerkung, Chr(34), Chr(39))
        mCODE_POS.CTPloek = Replace(mCODE_POS.CTPloek, Chr(34), Chr(39))
        mCODE_POS.CTPaeuser = Replace(mCODE_POS.CTPaeuser, Chr(34), Chr(39))
        mCODE_POS.CTPeruser = Replace(mCODE_POS.CTPeruser, Chr(34), Chr(39))

        Return mCODE_POS

    End Function

#Region "public properties"
    ''' <summary>
    ''' Plain pass-through properties. Their names are what the writer methods and Replace_Az call
    ''' on Object arguments through late binding, so renaming one breaks those calls at run time,
    ''' not at compile time.
    ''' </summary>
    Public Property CTPcodename() As String
        Get
            Return mCTPcodename
        End Get
        Set(ByVal Value As String)
            mCTPcodename = Value
        End Set
    End Property
    Public Property CTPindex() As String
        Get
            Return mCTPindex
        End Get
        Set(ByVal Value As String)
            mCTPindex = Value
        End Set
    End Property
    Public Property CTPcodeart() As String
        Get
            Return mCTPcodeart
        End Get
        Set(ByVal Value As String)
            mCTPcodeart = Value
        End Set
    End Property
    Public Property CTPsort() As Long
        Get
            Return mCTPsort
        End Get
        Set(ByVal Value As Long)
            mCTPsort = Value
        End Set
    End Property
    Public Property CTPtxt1() As String
        Get
            Return mCTPtxt1
        End Get
        Set(ByVal Value As String)
            mCTPtxt1 = Value
        End Set
    End Property
    Public Property CTPtxt2() As String
        Get
            Return mCTPtxt2
        End Get
        Set(ByVal Value As String)
            mCTPtxt2 = Value
        End Set
    End Property
    Public Property CTPtxt3() As String
        Get
            Return mCTPtxt3
        End Get
        Set(ByVal Value As String)
            mCTPtxt3 = Value
        End Set
    End Property
    Public Property CTPtxt4() As String
        Get
            Return mCTPtxt4
        End Get
        Set(ByVal Value As String)
            mCTPtxt4 = Value
        End Set
    End Property
    Public Property CTPtxt5() As String
        Get
            Return mCTPtxt5
        End Get
        Set(ByVal Value As String)
            mCTPtxt5 = Value
        End Set
    End Property
    Public Property CTPtxt6() As String
        Get
            Return mCTPtxt6
        End Get
        Set(ByVal Value As String)
            mCTPtxt6 = Value
        End Set
    End Property
    Public Property CTPmemo1() As String
        Get
            Return mCTPmemo1
        End Get
        Set(ByVal Value As String)
            mCTPmemo1 = Value
        End Set
    End Property
    Public Property CTPnum1() As Decimal
        Get
            Return mCTPnum1
        End Get
        Set(ByVal Value As Decimal)
            mCTPnum1 = Value
        End Set
    End Property
    Public Property CTPnum2() As Decimal
        Get
            Return mCTPnum2
        End Get
        Set(ByVal Value As Decimal)
            mCTPnum2 = Value
        End Set
    End Property
    Public Property CTPdat1() As Date
        Get
            Return mCTPdat1
        End Get
        Set(ByVal Value As Date)
            mCTPdat1 = Value
        End Set
    End Property
    Public Property CTPdat2() As Date
        Get
            Return mCTPdat2
        End Get
        Set(ByVal Value As Date)
            mCTPdat2 = Value
        End Set
    End Property
    Public Property CTPbemerkung() As String
        Get
            Return mCTPbemerkung
        End Get
        Set(ByVal Value As String)
            mCTPbemerkung = Value
        End Set
    End Property
    Public Property CTPloek() As String
        Get
            Return mCTPloek
        End Get
        Set(ByVal Value As String)
            mCTPloek = Value
        End Set
    End Property
    Public Property CTPaeda() As Date
        Get
            Return mCTPaeda
        End Get
        Set(ByVal Value As Date)
            mCTPaeda = Value
        End Set
    End Property
    Public Property CTPaeuser() As String
        Get
            Return mCTPaeuser
        End Get
        Set(ByVal Value As String)
            mCTPaeuser = Value
        End Set
    End Property
    Public Property CTPerda() As Date
        Get
            Return mCTPerda
        End Get
        Set(ByVal Value As Date)
            mCTPerda = Value
        End Set
    End Property
    Public Property CTPeruser() As String
        Get
            Return mCTPeruser
        End Get
        Set(ByVal Value As String)
            mCTPeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the CTPindex of the nCode row whose CTPtxt1 equals nTxt1, or creates such a row and
    ''' returns its new index; "" means no index was found or created. The search text has double
    ''' quotes turned into single ones, matching what Replace_Az stores, so a repeat call with the
    ''' same quoted text finds the row it created.
    ''' </summary>
    Public Shared Function GetPut_CODE_POS(ByVal nCode As String,
                                           ByVal nTxt1 As String) As String
        'Funktion zum Lesen von einem Satz aus der Tabelle CODE_POS'

        Dim SQLStr As String
        Dim Cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim rc As String
        Dim nidx As Long
        Dim tmpCODE_POS As CODE_POS

        rc = ""
        On Error GoTo L0
        'SQL-String
        SQLStr = "Select CTPindex from CODE_POS WHERE CTPtxt1 = ? AND CTPcodename = ?"
        Cmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        Cmd.Parameters.AddWithValue("@CTPtxt1", If(nTxt1, "").Replace(Chr(34), Chr(39)))
        Cmd.Parameters.AddWithValue("@CTPcodename", If(nCode, ""))
        dr = Cmd.ExecuteReader()
        ' If several rows match, the index of the last one read is returned.
        While dr.Read
            rc = dr("CTPindex")
        End While
        dr.Close()
        If rc = "" Then
            'Index ermitteln
            nidx = A_BO.CODE_POS_GetNextIndex(nCode)
            While True
                'Codeindex ermitteln
                If nidx > 999 Then
                    MsgBox("Es kann kein weiterer Code für " & nCode & " erzeugt werden", vbOKOnly, "Codetabelle")
                    Return ""
                End If
                tmpCODE_POS = New CODE_POS

                tmpCODE_POS.CTPcodename = nCode
                ' Format pads to three digits: 7 becomes "007" and 42 becomes "042".
                tmpCODE_POS.CTPindex = Format(nidx, "000")
                ' A new row gets CTPcodeart "B" and CTPsort 0; AddInsertParameters fills the audit
                ' columns, and the other columns keep their defaults.
                tmpCODE_POS.CTPcodeart = "B"
                tmpCODE_POS.CTPtxt1 = nTxt1
                tmpCODE_POS.CTPsort = 0
                ' A False from Insert_CODE_POS_quiet moves on to the next index when the index is
                ' taken. If the index is still free, the insert failed otherwise and "" is returned.
                If tmpCODE_POS.Insert_CODE_POS_quiet(tmpCODE_POS) Then Exit While
                If tmpCODE_POS.Read_CODE_POS(tmpCODE_POS.CTPcodename, tmpCODE_POS.CTPindex) Is Nothing Then Return ""
                nidx += 1
            End While
            ' This is the index of the row just inserted; for example, if "041" was taken and
            ' "042" succeeded, "042" is returned.
            rc = tmpCODE_POS.CTPindex
        End If
        Return rc
L0:
        ' Any runtime error, such as a failing lookup query, ends here with a message and "", the
        ' same result callers get at the 999 limit or after a failed insert.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetPut_CODE_POS")
        Return ""
    End Function

    ''' <summary>
    ''' Works like GetPut_CODE_POS but is fixed to the code name TITEL and matches on two parts: nTv
    ''' against CTPtxt2, and the trimmed nTn against CTPtxt3. nTv is not trimmed, so a value with
    ''' extra spaces does not match a stored value without them and leads to a separate row.
    ''' </summary>
    Public Shared Function GetPut_CODE_POS_titel(ByVal nTv As String, ByVal nTn As String) As String
        'Funktion zum Lesen von einem Satz aus der Tabelle CODE_POS'

        Dim SQLStr As String
        Dim Cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim rc As String
        Dim nidx As Long
        Dim tmpCODE_POS As CODE_POS

        rc = ""
        On Error GoTo L0
        'SQL-String
        SQLStr = "Select CTPindex from CODE_POS WHERE CTPtxt2 = ? AND CTPtxt3 = ? AND CTPcodename = 'TITEL'"
        Cmd = New OleDb.OleDbCommand(SQLStr, gCnn)
        Cmd.Parameters.AddWithValue("@CTPtxt2", If(nTv, "").Replace(Chr(34), Chr(39)))
        Cmd.Parameters.AddWithValue("@CTPtxt3", Trim(If(nTn, "")).Replace(Chr(34), Chr(39)))
        dr = Cmd.ExecuteReader()
        While dr.Read
            rc = dr("CTPindex")
        End While
        dr.Close()
        If rc = "" Then
            'Index ermitteln
            nidx = A_BO.CODE_POS_GetNextIndex("TITEL")
            While True
                'Codeindex ermitteln
                If nidx > 999 Then
                    MsgBox("Es kann kein weiterer Code für TITEL erzeugt werden", vbOKOnly, "Codetabelle")
                    Return ""
                End If
                tmpCODE_POS = New CODE_POS

                tmpCODE_POS.CTPcodename = "TITEL"
                tmpCODE_POS.CTPindex = Format(nidx, "000")
                tmpCODE_POS.CTPcodeart = "B"
                ' CTPtxt1 joins both parts: nTv "Prof." with nTn "Dr. " gives "Prof. Dr.", and an
                ' empty nTv with "Dr." gives "Dr.".
                tmpCODE_POS.CTPtxt1 = Trim(nTv & " " & nTn)
                tmpCODE_POS.CTPtxt2 = nTv
                tmpCODE_POS.CTPtxt3 = Trim(nTn)
                tmpCODE_POS.CTPsort = 0
                ' A taken index moves on to the next index and a failed insert returns "", as in
                ' GetPut_CODE_POS.
                If tmpCODE_POS.Insert_CODE_POS_quiet(tmpCODE_POS) Then Exit While
                If tmpCODE_POS.Read_CODE_POS(tmpCODE_POS.CTPcodename, tmpCODE_POS.CTPindex) Is Nothing Then Return ""
                nidx += 1
            End While
            rc = tmpCODE_POS.CTPindex
        End If
        Return rc
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetPut_CODE_POS")
        Return ""
    End Function

#End Region

End Class
