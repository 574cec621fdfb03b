' Maps one row of the BENUTZER_OPT table, keyed by USObenutzer, to an object of string properties
' and moves it to and from the database through the shared connection gCnn. Read_BENUTZER_OPT
' selects the row for a key and returns a new filled instance, with defaults for empty settings,
' or Nothing when no row matches. Insert_BENUTZER_OPT and Update_BENUTZER_OPT take such an
' instance and write all 31 columns through AddOptionParameters. The data methods work only on
' their argument or on a fresh instance, never on the fields of the object they are called on, so
' any instance can serve as the caller. Errors are shown to the user in a message box instead of
' being thrown.
Imports GCON

Public Class BENUTZER_OPT
    ''' <summary>
    ''' Backing fields, one per column of BENUTZER_OPT. Every one is a String, so numeric-looking
    ''' settings such as the defaults "06" or "000" are kept as text with their leading zeros.
    ''' </summary>
    Dim mUSObenutzer As String
    Dim mUSOcrm1 As String
    Dim mUSOcrm2 As String
    Dim mUSOcrm3 As String
    Dim mUSOcrm4 As String
    Dim mUSOcrm5 As String
    Dim mUSOvkm1 As String
    Dim mUSOout1 As String
    Dim mUSOout2 As String
    Dim mUSOout3 As String
    Dim mUSOout4 As String
    Dim mUSOtap1 As String
    Dim mUSOtap2 As String
    Dim mUSOtap3 As String
    Dim mUSOft01 As String
    Dim mUSOft02 As String
    Dim mUSOft03 As String
    Dim mUSOft04 As String
    Dim mUSOft05 As String
    Dim mUSOft06 As String
    Dim mUSOft07 As String
    Dim mUSOft08 As String
    Dim mUSOft09 As String
    Dim mUSOft10 As String
    Dim mUSOft11 As String
    Dim mUSOft12 As String
    Dim mUSOols1 As String
    Dim mUSOols2 As String
    Dim mUSOols3 As String
    Dim mUSOvkm2 As String

    ''' <summary>
    ''' These three fields and their properties appear in none of the SQL in this class, so values
    ''' set here are neither loaded by Read_BENUTZER_OPT nor saved by Insert or Update.
    ''' </summary>
    Dim m_USRcontactFolder As String
    Dim m_USRcontactSelect As String

    Dim m_USRemail As String

    ''' <summary>
    ''' Though declared apart from the other crm fields, USOcrm6 is read and written like them and
    ''' takes part in every column list.
    ''' </summary>
    Dim mUSOcrm6 As String


    ''' <summary>
    ''' Writes every column of the row whose key equals the argument's USObenutzer, then hands the
    ''' command to OleCommand and passes its False result on. The Boolean goes out through the
    ''' String return type, so callers receive "True" or "False". Any error raised in the method
    ''' jumps to the handler below, which shows the error's number and text and also returns
    ''' "False".
    ''' </summary>
    Public Function Update_BENUTZER_OPT(ByVal lstBENUTZER_OPT_OPT As BENUTZER_OPT) As String

        Dim strSQL As String
        Dim SQLCom As OleDb.OleDbCommand

        Dim DbRecBENUTZER_OPT As New BENUTZER_OPT

        On Error GoTo db_VKD_update_err

        ' The key column is also in the SET list, but it gets the same value as the WHERE
        ' parameter, so an Update never moves a row to a different key.
        strSQL = "UPDATE BENUTZER_OPT set USObenutzer = ?, USOcrm1 = ?, USOcrm2 = ?, USOcrm3 = ?, USOcrm4 = ?, USOcrm5 = ?, USOcrm6 = ?, USOvkm1 = ?, USOout1 = ?, USOout2 = ?, USOout3 = ?, USOout4 = ?, USOtap1 = ?, USOtap2 = ?, USOtap3 = ?, USOft01 = ?, USOft02 = ?, USOft03 = ?, USOft04 = ?, USOft05 = ?, USOft06 = ?, USOft07 = ?, USOft08 = ?, USOft09 = ?, USOft10 = ?, USOft11 = ?, USOft12 = ?, USOols1 = ?, USOols2 = ?, USOols3 = ?, USOvkm2 = ?  WHERE USObenutzer = ?"

        SQLCom = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OLE DB binds ? placeholders by position, not by the @ names. The 31 values from
        ' AddOptionParameters therefore fill the SET list in order, and the key added next must
        ' come last so it lands in the WHERE clause.
        AddOptionParameters(SQLCom, lstBENUTZER_OPT_OPT)
        ' Same Nothing-to-empty rule as the first parameter, so a record whose USObenutzer is
        ' Nothing is matched against an empty key. If no row has that key, no row is changed.
        SQLCom.Parameters.AddWithValue("@whereUSObenutzer", If(lstBENUTZER_OPT_OPT.USObenutzer, ""))
        If OleCommand(SQLCom, "BENUTZER_OPT") = False Then
            Return False
        Else
            Return True
        End If

        Exit Function

db_VKD_update_err:
        ' Err() still holds the error that caused the jump, so the message describes whichever
        ' step failed, whether building the command, adding parameters or running OleCommand.
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_OPT")
        Return False

    End Function


    ''' <summary>
    ''' Adds a new row with all 31 columns from the given record, using the same positional binding
    ''' as Update but with no key parameter. Like Update, it returns "True" or "False" as a string,
    ''' and it runs under On Error, so a raised error goes to the handler instead of the caller.
    ''' </summary>
    Public Function Insert_BENUTZER_OPT(ByVal lstBENUTZER_OPT_OPT As BENUTZER_OPT) As String

        On Error GoTo db_BENUTZER_OPT_insert_err

        Dim strSQL As String
        Dim SQLCom As OleDb.OleDbCommand

        ' The column order here must match the order in AddOptionParameters, and the 31
        ' placeholders must equal the 31 columns. Adding a column means changing this list, the
        ' placeholders, the parameter method and the SET list in Update together.
        strSQL = "INSERT INTO BENUTZER_OPT " _
            & "(USObenutzer, USOcrm1, USOcrm2, USOcrm3, USOcrm4, USOcrm5, USOcrm6, USOvkm1, USOout1, USOout2, USOout3, USOout4, USOtap1, USOtap2, USOtap3, USOft01, USOft02, USOft03, USOft04, USOft05, USOft06, USOft07, USOft08, USOft09, USOft10, USOft11, USOft12, USOols1, USOols2, USOols3, USOvkm2) " _
            & "VALUES " _
            & "(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        SQLCom = New OleDb.OleDbCommand(strSQL, gCnn)
        AddOptionParameters(SQLCom, lstBENUTZER_OPT_OPT)
        If OleCommand(SQLCom, "BENUTZER_OPT") = False Then
            Return False
        Else
            Return True
        End If

        Exit Function

db_BENUTZER_OPT_insert_err:
        ' DupKeyError decides from the error text alone whether the insert hit an existing key,
        ' for example a second row for the same USObenutzer. Both branches return "False"; only
        ' the message differs.
        If DupKeyError(Err().Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_OPT")
            Return False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_OPT")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Appends the 31 values in the exact order the INSERT column list and the UPDATE SET list
    ''' expect. The first fifteen are passed unchanged, except that Nothing becomes an empty string.
    ''' The other sixteen go through the VB Trim function, which also turns Nothing into an empty
    ''' string and additionally strips leading and trailing spaces. So " 12 " is stored as "12" in
    ''' USOft01, while the same text in USOcrm1 keeps its spaces.
    ''' </summary>
    Private Sub AddOptionParameters(ByVal cmd As OleDb.OleDbCommand, ByVal opt As BENUTZER_OPT)
        cmd.Parameters.AddWithValue("@USObenutzer", If(opt.USObenutzer, ""))
        cmd.Parameters.AddWithValue("@USOcrm1", If(opt.USOcrm1, ""))
        cmd.Parameters.AddWithValue("@USOcrm2", If(opt.USOcrm2, ""))
        cmd.Parameters.AddWithValue("@USOcrm3", If(opt.USOcrm3, ""))
        cmd.Parameters.AddWithValue("@USOcrm4", If(opt.USOcrm4, ""))
        cmd.Parameters.AddWithValue("@USOcrm5", If(opt.USOcrm5, ""))
        cmd.Parameters.AddWithValue("@USOcrm6", If(opt.USOcrm6, ""))
        cmd.Parameters.AddWithValue("@USOvkm1", If(opt.USOvkm1, ""))
        cmd.Parameters.AddWithValue("@USOout1", If(opt.USOout1, ""))
        cmd.Parameters.AddWithValue("@USOout2", If(opt.USOout2, ""))
        cmd.Parameters.AddWithValue("@USOout3", If(opt.USOout3, ""))
        cmd.Parameters.AddWithValue("@USOout4", If(opt.USOout4, ""))
        cmd.Parameters.AddWithValue("@USOtap1", If(opt.USOtap1, ""))
        cmd.Parameters.AddWithValue("@USOtap2", If(opt.USOtap2, ""))
        cmd.Parameters.AddWithValue("@USOtap3", If(opt.USOtap3, ""))
        cmd.Parameters.AddWithValue("@USOft01", Trim(opt.USOft01))
        cmd.Parameters.AddWithValue("@USOft02", Trim(opt.USOft02))
        cmd.Parameters.AddWithValue("@USOft03", Trim(opt.USOft03))
        cmd.Parameters.AddWithValue("@USOft04", Trim(opt.USOft04))
        cmd.Parameters.AddWithValue("@USOft05", Trim(opt.USOft05))
        cmd.Parameters.AddWithValue("@USOft06", Trim(opt.USOft06))
        cmd.Parameters.AddWithValue("@USOft07", Trim(opt.USOft07))
        cmd.Parameters.AddWithValue("@USOft08", Trim(opt.USOft08))
        cmd.Parameters.AddWithValue("@USOft09", Trim(opt.USOft09))
        cmd.Parameters.AddWithValue("@USOft10", Trim(opt.USOft10))
        cmd.Parameters.AddWithValue("@USOft11", Trim(opt.USOft11))
        cmd.Parameters.AddWithValue("@USOft12", Trim(opt.USOft12))
        cmd.Parameters.AddWithValue("@USOols1", Trim(opt.USOols1))
        cmd.Parameters.AddWithValue("@USOols2", Trim(opt.USOols2))
        cmd.Parameters.AddWithValue("@USOols3", Trim(opt.USOols3))
        cmd.Parameters.AddWithValue("@USOvkm2", Trim(opt.USOvkm2))
    End Sub

    ''' <summary>
    ''' Looks up the row for the given key, treating Nothing as an empty key. Returns a new instance
    ''' filled from the first row returned, or Nothing when no row matches or an error occurs. In
    ''' the error case a message box is shown first, so a Nothing result can mean either outcome.
    ''' </summary>
    Public Function Read_BENUTZER_OPT(ByVal nUSObenutzer As String) As BENUTZER_OPT

        Dim DbRecBENUTZER_OPT As New BENUTZER_OPT

        Dim strSQL As String
        Dim SQLCom As OleDb.OleDbCommand
        Dim SqlRead As OleDb.OleDbDataReader

        Try
            strSQL = "SELECT * FROM BENUTZER_OPT WHERE USObenutzer = ?"
            SQLCom = New OleDb.OleDbCommand(strSQL, gCnn)
            SQLCom.Parameters.AddWithValue("@USObenutzer", If(nUSObenutzer, ""))
            SqlRead = SQLCom.ExecuteReader
            ' Read is called before HasRows is tested. HasRows only reports whether the result has
            ' any row at all, and only this first row is copied, so further rows with the same key
            ' would be ignored.
            SqlRead.Read()

            If SqlRead.HasRows() = True Then
                ' Values are fetched by column name, so the physical column order of the table
                ' does not matter to this method, unlike the positional parameters used for
                ' writing.
                DbRecBENUTZER_OPT.USObenutzer = CheckDBNull(SqlRead("USObenutzer"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm1 = CheckDBNull(SqlRead("USOcrm1"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm2 = CheckDBNull(SqlRead("USOcrm2"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm3 = CheckDBNull(SqlRead("USOcrm3"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm4 = CheckDBNull(SqlRead("USOcrm4"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm5 = CheckDBNull(SqlRead("USOcrm5"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOcrm6 = CheckDBNull(SqlRead("USOcrm6"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOvkm1 = CheckDBNull(SqlRead("USOvkm1"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOout1 = CheckDBNull(SqlRead("USOout1"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOout2 = CheckDBNull(SqlRead("USOout2"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOout3 = CheckDBNull(SqlRead("USOout3"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOout4 = CheckDBNull(SqlRead("USOout4"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOtap1 = CheckDBNull(SqlRead("USOtap1"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOtap2 = CheckDBNull(SqlRead("USOtap2"), enumObjectType.StrType)

                ' USOtap3 alone is read inside its own Try, because the reader's name lookup
                ' throws when a column is absent. Catching that here leaves the property Nothing,
                ' so the default "N" below applies instead of the whole read failing.
                Try
                    DbRecBENUTZER_OPT.USOtap3 = CheckDBNull(SqlRead("USOtap3"), enumObjectType.StrType)
                Catch
                End Try

                DbRecBENUTZER_OPT.USOft01 = CheckDBNull(SqlRead("USOft01"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft02 = CheckDBNull(SqlRead("USOft02"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft03 = CheckDBNull(SqlRead("USOft03"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft04 = CheckDBNull(SqlRead("USOft04"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft05 = CheckDBNull(SqlRead("USOft05"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft06 = CheckDBNull(SqlRead("USOft06"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft07 = CheckDBNull(SqlRead("USOft07"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft08 = CheckDBNull(SqlRead("USOft08"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft09 = CheckDBNull(SqlRead("USOft09"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft10 = CheckDBNull(SqlRead("USOft10"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft11 = CheckDBNull(SqlRead("USOft11"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOft12 = CheckDBNull(SqlRead("USOft12"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOols1 = CheckDBNull(SqlRead("USOols1"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOols2 = CheckDBNull(SqlRead("USOols2"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOols3 = CheckDBNull(SqlRead("USOols3"), enumObjectType.StrType)
                DbRecBENUTZER_OPT.USOvkm2 = CheckDBNull(SqlRead("USOvkm2"), enumObjectType.StrType)

                ' Auffüllen nicht vorhandene Parameter

                If DbRecBENUTZER_OPT.USOcrm1 = Nothing Then DbRecBENUTZER_OPT.USOcrm1 = "J"
                ' In VB, a String compared with = Nothing is True both for Nothing and for an
                ' empty string, so empty stored values are replaced too. For example, a row with
                ' USOcrm1 = "" comes back as "J", and one with USOcrm2 = "" comes back as "06". A
                ' later Update then writes these defaults into the table. USObenutzer, USOcrm5,
                ' USOcrm6 and USOout4 get no default.
                If DbRecBENUTZER_OPT.USOcrm2 = Nothing Then DbRecBENUTZER_OPT.USOcrm2 = "06"
                If DbRecBENUTZER_OPT.USOcrm3 = Nothing Then DbRecBENUTZER_OPT.USOcrm3 = "J"
                If DbRecBENUTZER_OPT.USOcrm4 = Nothing Then DbRecBENUTZER_OPT.USOcrm4 = "J"
                If DbRecBENUTZER_OPT.USOvkm1 = Nothing Then DbRecBENUTZER_OPT.USOvkm1 = "3"
                If DbRecBENUTZER_OPT.USOout1 = Nothing Then DbRecBENUTZER_OPT.USOout1 = "J"
                If DbRecBENUTZER_OPT.USOout2 = Nothing Then DbRecBENUTZER_OPT.USOout2 = "J"
                If DbRecBENUTZER_OPT.USOout3 = Nothing Then DbRecBENUTZER_OPT.USOout3 = "N"
                If DbRecBENUTZER_OPT.USOtap1 = Nothing Then DbRecBENUTZER_OPT.USOtap1 = "N"
                If DbRecBENUTZER_OPT.USOtap2 = Nothing Then DbRecBENUTZER_OPT.USOtap2 = "N"
                If DbRecBENUTZER_OPT.USOtap3 = Nothing Then DbRecBENUTZER_OPT.USOtap3 = "N"

                ' The twelve ft settings fall back to the three-character text "000", which stays
                ' a string so the zeros survive.
                If DbRecBENUTZER_OPT.USOft01 = Nothing Then DbRecBENUTZER_OPT.USOft01 = "000"
                If DbRecBENUTZER_OPT.USOft02 = Nothing Then DbRecBENUTZER_OPT.USOft02 = "000"
                If DbRecBENUTZER_OPT.USOft03 = Nothing Then DbRecBENUTZER_OPT.USOft03 = "000"
                If DbRecBENUTZER_OPT.USOft04 = Nothing Then DbRecBENUTZER_OPT.USOft04 = "000"
                If DbRecBENUTZER_OPT.USOft05 = Nothing Then DbRecBENUTZER_OPT.USOft05 = "000"
                If DbRecBENUTZER_OPT.USOft06 = Nothing Then DbRecBENUTZER_OPT.USOft06 = "000"
                If DbRecBENUTZER_OPT.USOft07 = Nothing Then DbRecBENUTZER_OPT.USOft07 = "000"
                If DbRecBENUTZER_OPT.USOft08 = Nothing Then DbRecBENUTZER_OPT.USOft08 = "000"
                If DbRecBENUTZER_OPT.USOft09 = Nothing Then DbRecBENUTZER_OPT.USOft09 = "000"
                If DbRecBENUTZER_OPT.USOft10 = Nothing Then DbRecBENUTZER_OPT.USOft10 = "000"
                If DbRecBENUTZER_OPT.USOft11 = Nothing Then DbRecBENUTZER_OPT.USOft11 = "000"
                If DbRecBENUTZER_OPT.USOft12 = Nothing Then DbRecBENUTZER_OPT.USOft12 = "000"

                ' Default widths differ by field: ols3 falls back to the two characters "00" and
                ' vkm2 to the single "0", so text comparisons against these settings see exactly
                ' those forms.
                If DbRecBENUTZER_OPT.USOols1 = Nothing Then DbRecBENUTZER_OPT.USOols1 = "J"
                If DbRecBENUTZER_OPT.USOols2 = Nothing Then DbRecBENUTZER_OPT.USOols2 = "N"
                If DbRecBENUTZER_OPT.USOols3 = Nothing Then DbRecBENUTZER_OPT.USOols3 = "00"

                If DbRecBENUTZER_OPT.USOvkm2 = Nothing Then DbRecBENUTZER_OPT.USOvkm2 = "0"

            Else
                ' Nothing here tells the caller there is no row for this key yet.
                ' Update_BENUTZER_OPT with that key would change no row, so Insert_BENUTZER_OPT is
                ' the call that creates it.
                DbRecBENUTZER_OPT = Nothing
            End If

            ' Closing the reader before returning frees the shared connection gCnn, which stays
            ' busy while an OleDbDataReader on it is open and would block the next command.
            SqlRead.Close()
            Return DbRecBENUTZER_OPT

        Catch ex As Exception
            ' SqlRead is still Nothing if the failure came before ExecuteReader returned, for
            ' example while preparing the command, hence the check before closing.
            If SqlRead IsNot Nothing AndAlso Not SqlRead.IsClosed Then SqlRead.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_OPT")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' The record key. Read_BENUTZER_OPT matches on it, Update uses it both as a SET value and in
    ''' the WHERE clause, and it receives no default when read.
    ''' </summary>
    Public Property USObenutzer() As String
        Get
            Return mUSObenutzer
        End Get
        Set(ByVal value As String)
            mUSObenutzer = value
        End Set
    End Property


    Public Property USOcrm1() As String
        Get
            Return mUSOcrm1
        End Get
        Set(ByVal value As String)
            mUSOcrm1 = value
        End Set
    End Property

    Public Property USOcrm2() As String
        Get
            Return mUSOcrm2
        End Get
        Set(ByVal value As String)
            mUSOcrm2 = value
        End Set
    End Property

    Public Property USOcrm3() As String
        Get
            Return mUSOcrm3
        End Get
        Set(ByVal value As String)
            mUSOcrm3 = value
        End Set
    End Property

    Public Property USOcrm4() As String
        Get
            Return mUSOcrm4
        End Get
        Set(ByVal value As String)
            mUSOcrm4 = value
        End Set
    End Property
    Public Property USOcrm5() As String
        Get
            Return mUSOcrm5
        End Get
        Set(ByVal value As String)
            mUSOcrm5 = value
        End Set
    End Property

    Public Property USOvkm1() As String
        Get
            Return mUSOvkm1
        End Get
        Set(ByVal value As String)
            mUSOvkm1 = value
        End Set
    End Property

    Public Property USOout1() As String
        Get
            Return mUSOout1
        End Get
        Set(ByVal value As String)
            mUSOout1 = value
        End Set
    End Property

    Public Property USOout2() As String
        Get
            Return mUSOout2
        End Get
        Set(ByVal value As String)
            mUSOout2 = value
        End Set
    End Property

    Public Property USOout3() As String
        Get
            Return mUSOout3
        End Get
        Set(ByVal value As String)
            mUSOout3 = value
        End Set
    End Property
    Public Property USOout4() As String
        Get
            Return mUSOout4
        End Get
        Set(ByVal value As String)
            mUSOout4 = value
        End Set
    End Property

    Public Property USOtap1() As String
        Get
            Return mUSOtap1
        End Get
        Set(ByVal value As String)
            mUSOtap1 = value
        End Set
    End Property

    Public Property USOtap2() As String
        Get
            Return mUSOtap2
        End Get
        Set(ByVal value As String)
            mUSOtap2 = value
        End Set
    End Property

    ''' <summary>
    ''' The only setting whose column may be missing from the table without making Read_BENUTZER_OPT
    ''' fail; in that case it reads as "N".
    ''' </summary>
    Public Property USOtap3() As String
        Get
            Return mUSOtap3
        End Get
        Set(ByVal value As String)
            mUSOtap3 = value
        End Set
    End Property

    ''' <summary>
    ''' USOft01 to USOft12 are trimmed when saved and come back as "000" when they are read empty.
    ''' </summary>
    Public Property USOft01() As String
        Get
            Return mUSOft01
        End Get
        Set(ByVal value As String)
            mUSOft01 = value
        End Set
    End Property

    Public Property USOft02() As String
        Get
            Return mUSOft02
        End Get
        Set(ByVal value As String)
            mUSOft02 = value
        End Set
    End Property

    Public Property USOft03() As String
        Get
            Return mUSOft03
        End Get
        Set(ByVal value As String)
            mUSOft03 = value
        End Set
    End Property

    Public Property USOft04() As String
        Get
            Return mUSOft04
        End Get
        Set(ByVal value As String)
            mUSOft04 = value
        End Set
    End Property
    Public Property USOft05() As String
        Get
            Return mUSOft05
        End Get
        Set(ByVal value As String)
            mUSOft05 = value
        End Set
    End Property

    Public Property USOft06() As String
        Get
            Return mUSOft06
        End Get
        Set(ByVal value As String)
            mUSOft06 = value
        End Set
    End Property

    Public Property USOft07() As String
        Get
            Return mUSOft07
        End Get
        Set(ByVal value As String)
            mUSOft07 = value
        End Set
    End Property

    Public Property USOft08() As String
        Get
            Return mUSOft08
        End Get
        Set(ByVal value As String)
            mUSOft08 = value
        End Set
    End Property
    Public Property USOft09() As String
        Get
            Return mUSOft09
        End Get
        Set(ByVal value As String)
            mUSOft09 = value
        End Set
    End Property

    Public Property USOft10() As String
        Get
            Return mUSOft10
        End Get
        Set(ByVal value As String)
            mUSOft10 = value
        End Set
    End Property

    Public Property USOft11() As String
        Get
            Return mUSOft11
        End Get
        Set(ByVal value As String)
            mUSOft11 = value
        End Set
    End Property

    Public Property USOft12() As String
        Get
            Return mUSOft12
        End Get
        Set(ByVal value As String)
            mUSOft12 = value
        End Set
    End Property

    ''' <summary>
    ''' USOols1 to USOols3 are trimmed on save like the ft settings; when read empty they become
    ''' "J", "N" and "00" respectively.
    ''' </summary>
    Public Property USOols1() As String
        Get
            Return mUSOols1
        End Get
        Set(ByVal value As String)
            mUSOols1 = value
        End Set
    End Property

    Public Property USOols2() As String
        Get
            Return mUSOols2
        End Get
        Set(ByVal value As String)
            mUSOols2 = value
        End Set
    End Property

    Public Property USOols3() As String
        Get
            Return mUSOols3
        End Get
        Set(ByVal value As String)
            mUSOols3 = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed on save and defaulting to "0" on read, USOvkm2 is the last of the 31 values in every
    ''' column list.
    ''' </summary>
    Public Property USOvkm2() As String
        Get
            Return mUSOvkm2
        End Get
        Set(ByVal value As String)
            mUSOvkm2 = value
        End Set
    End Property

    ''' <summary>
    ''' Although its property is declared last, USOcrm6 is the seventh value in every column list
    ''' and parameter sequence, directly after USOcrm5.
    ''' </summary>
    Public Property USOcrm6() As String
        Get
            Return mUSOcrm6
        End Get
        Set(ByVal value As String)
            mUSOcrm6 = value
        End Set
    End Property

    ' Erweiterungen 13.07.2023
    '------------------------------
    Public Property _USRcontactFolder() As String
        Get
            ' An instance returned by Read_BENUTZER_OPT always has this as Nothing, since no
            ' column is copied into it.
            Return m_USRcontactFolder
        End Get
        Set(ByVal value As String)
            m_USRcontactFolder = value
        End Set
    End Property

    Public Property _USRcontactSelect() As String
        Get
            Return m_USRcontactSelect
        End Get
        Set(ByVal value As String)
            m_USRcontactSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Like the two properties above, this value lives only in the object for as long as the
    ''' instance exists.
    ''' </summary>
    Public Property _USRemail() As String
        Get
            Return m_USRemail
        End Get
        Set(ByVal value As String)
            m_USRemail = value
        End Set
    End Property

End Class
