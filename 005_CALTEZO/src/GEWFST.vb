' Maps one row of the GEWFST table to an object and reads, inserts, updates and deletes such rows
' over the shared OleDb connection gCnn. A row is identified by project number, baulos, gewgruppe,
' gewerknr and date, and every query matches on these five. The three strings are bound as
' positional ? parameters, while the number and date are written into the SQL text. The date
' literal's form depends on gDBsql. Update and Insert first pass the object through Replace_Az,
' which changes the caller's object. Errors caught by On Error are shown with MsgBox and become
' False, Nothing or 0 rather than being thrown.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class GEWFST

#Region "Properties"

    ''' <summary>
    ''' Together with GFSbaulos, GFSgewgruppe, GFSgewerknr and GFSdat, this forms the row key that
    ''' every WHERE clause in this class matches on.
    ''' </summary>
    Private mGFSprojektnr As Long
    Public Property GFSprojektnr() As Long
        Get
            Return mGFSprojektnr
        End Get
        Set(ByVal Value As Long)
            mGFSprojektnr = Value
        End Set
    End Property
    Private mGFSbaulos As String
    Public Property GFSbaulos() As String
        Get
            Return mGFSbaulos
        End Get
        Set(ByVal Value As String)
            mGFSbaulos = Value
        End Set
    End Property
    Private mGFSgewgruppe As String
    Public Property GFSgewgruppe() As String
        Get
            Return mGFSgewgruppe
        End Get
        Set(ByVal Value As String)
            mGFSgewgruppe = Value
        End Set
    End Property
    Private mGFSgewerknr As String
    Public Property GFSgewerknr() As String
        Get
            Return mGFSgewerknr
        End Get
        Set(ByVal Value As String)
            mGFSgewerknr = Value
        End Set
    End Property
    Private mGFSdat As Date
    Public Property GFSdat() As Date
        Get
            Return mGFSdat
        End Get
        Set(ByVal Value As Date)
            mGFSdat = Value
        End Set
    End Property
    ''' <summary>
    ''' The only non-key column; Read_GEWFST_Datum returns it, and Insert and Update write it
    ''' through StrFld.
    ''' </summary>
    Private mGFSfstproz As Decimal
    Public Property GFSfstproz() As Decimal
        Get
            Return mGFSfstproz
        End Get
        Set(ByVal Value As Decimal)
            mGFSfstproz = Value
        End Set
    End Property

#End Region
#Region "Funktionen"

    Public Function Delete_GEWFST(ByVal mGEWFST As GEWFST) As Boolean

        Dim insertText As String
        Dim insertCommand As OleDb.OleDbCommand

        ' With gDBsql = "S" the date becomes a quoted short date in the current culture; otherwise
        ' it is an invariant #MM/dd/yyyy# literal, so day 5 of month 3 gives #03/05/ plus the
        ' four-digit year and a closing #.
        Dim sql_Datum As String
        If gDBsql = "S" Then
            sql_Datum = "'" & mGEWFST.GFSdat.ToShortDateString & "'"
        Else
            sql_Datum = mGEWFST.GFSdat.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' The handler is armed only after the date literal is built, so an error while formatting
        ' above is not caught by it.
        On Error GoTo ErrorHandler

        'DB Löschen
        insertText = "DELETE FROM GEWFST WHERE GFSprojektnr = " & mGEWFST.GFSprojektnr & " AND GFSbaulos = ? AND GFSgewgruppe = ? AND GFSgewerknr = ? AND GFSdat = " & sql_Datum

        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must
        ' follow the baulos, gewgruppe, gewerknr order of the WHERE clause; a Nothing field is
        ' bound as an empty string.
        insertCommand = New OleDb.OleDbCommand(insertText, gCnn)
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSbaulos, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewgruppe, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewerknr, ""))
        If Not OleCommand(insertCommand, "GEWFST") Then
            Return False
        End If

        ' Returning here skips the handler below, which is reached only through On Error.
        Return True

ErrorHandler:
        ' Fehlerbehandlung
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GEWFST")
        Delete_GEWFST = False

    End Function

    Public Function Update_GEWFST(ByVal mGEWFST As GEWFST, ByVal nNewdat As Date) As Boolean

        Dim insertText As String
        Dim insertCommand As OleDb.OleDbCommand
        Dim mGEWFSTContent As New GEWFST
        On Error GoTo ErrorHandler

        ' The WHERE clause uses the record's current GFSdat while SET writes nNewdat, so a row can
        ' be moved to a new date in one statement.
        Dim sql_Datum As String
        If gDBsql = "S" Then
            sql_Datum = "'" & mGEWFST.GFSdat.ToShortDateString & "'"
        Else
            sql_Datum = mGEWFST.GFSdat.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' Replace_Az changes the passed object itself, so both the SET and the WHERE parameters
        ' carry the substituted text.
        Replace_Az(mGEWFST)

        insertText = "UPDATE GEWFST set " & _
        "GFSprojektnr = " & gAZ & mGEWFST.GFSprojektnr & gAZ & ", " & _
        "GFSbaulos = ?, " & _
        "GFSgewgruppe = ?, " & _
        "GFSgewerknr = ?, " & _
        "GFSdat = " & gAZ & nNewdat & gAZ & ", " & _
        "GFSfstproz = " & gAZ & StrFld(mGEWFST.GFSfstproz) & gAZ & _
        "  WHERE GFSprojektnr = " & mGEWFST.GFSprojektnr & " AND GFSbaulos = ? AND GFSgewgruppe = ? AND GFSgewerknr = ? AND GFSdat = " & sql_Datum


        ' Six positional values: the first three fill the SET placeholders and the second three
        ' fill the WHERE placeholders, in the same field order.
        insertCommand = New OleDb.OleDbCommand(insertText, gCnn)
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSbaulos, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewgruppe, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewerknr, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSbaulos, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewgruppe, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewerknr, ""))
        If Not OleCommand(insertCommand, "GEWFST") Then
            Update_GEWFST = False
            Exit Function
        End If

        Update_GEWFST = True

        Exit Function

ErrorHandler:
        ' Fehlerbehandlung
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWFST")
        Update_GEWFST = False

    End Function

    ''' <summary>
    ''' mGEWFST has no declared type, so its members are accessed late-bound here and in Replace_Az.
    ''' </summary>
    Public Function Insert_GEWFST(ByVal mGEWFST) As Boolean
        On Error GoTo ErrorHandler

        Replace_Az(mGEWFST)

        Dim insertText As String
        Dim insertCommand As OleDb.OleDbCommand


        insertText = "INSERT INTO " & _
        "GEWFST (GFSprojektnr, GFSbaulos, GFSgewgruppe, GFSgewerknr, GFSdat, GFSfstproz) " & _
        "VALUES (" & gAZ & mGEWFST.GFSprojektnr & gAZ & ", " & _
        "?, " & _
        "?, " & _
        "?, " & _
        gAZ & mGEWFST.GFSdat & gAZ & ", " & _
        gAZ & StrFld(mGEWFST.GFSfstproz) & gAZ & ")"


        insertCommand = New OleDb.OleDbCommand(insertText, gCnn)
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSbaulos, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewgruppe, ""))
        insertCommand.Parameters.AddWithValue("?", If(mGEWFST.GFSgewerknr, ""))
        If Not OleCommand(insertCommand, "GEWFST") Then
            Insert_GEWFST = False
            Exit Function
        End If

        Insert_GEWFST = True

        Exit Function

ErrorHandler:
        ' DupKeyError judges from the error text whether the insert hit an existing key, which
        ' gets its own message.
        If DupKeyError(Err.Description) Then     ' Doppelter Satz
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GEWFST")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GEWFST")
        End If

        Insert_GEWFST = False
    End Function

    Public Function Read_GEWFST(ByVal nGFSprojektnr As Long, ByVal nGFSbaulos As String, ByVal nGFSgewgruppe As String, ByVal nGFSgewerknr As String, ByVal nGFSdat As Date) As GEWFST
        Dim mGEWFST As New GEWFST
        Dim mSQLt As String
        Dim mCmd As OleDb.OleDbCommand
        Dim mDataReader As OleDb.OleDbDataReader
        On Error GoTo ErrorHandler

        Dim sql_Datum As String
        If gDBsql = "S" Then
            sql_Datum = "'" & nGFSdat.ToShortDateString & "'"
        Else
            sql_Datum = nGFSdat.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        mSQLt = "SELECT * FROM GEWFST WHERE GFSprojektnr = " & nGFSprojektnr & " AND GFSbaulos = ? AND GFSgewgruppe = ? AND GFSgewerknr = ? AND GFSdat = " & sql_Datum

        mCmd = New OleDb.OleDbCommand(mSQLt, gCnn)
        mCmd.Parameters.AddWithValue("?", If(nGFSbaulos, ""))
        mCmd.Parameters.AddWithValue("?", If(nGFSgewgruppe, ""))
        mCmd.Parameters.AddWithValue("?", If(nGFSgewerknr, ""))
        mDataReader = mCmd.ExecuteReader

        ' Only the first row is read; HasRows tells whether the key matched anything, and a miss
        ' returns Nothing.
        mDataReader.Read()
        If mDataReader.HasRows Then

            ' CheckDBNull converts each column according to the given type tag before it is
            ' assigned.
            mGEWFST.GFSprojektnr = CheckDBNull(mDataReader("GFSprojektnr"), enumObjectType.IntType)
            mGEWFST.GFSbaulos = CheckDBNull(mDataReader("GFSbaulos"), enumObjectType.StrType)
            mGEWFST.GFSgewgruppe = CheckDBNull(mDataReader("GFSgewgruppe"), enumObjectType.StrType)
            mGEWFST.GFSgewerknr = CheckDBNull(mDataReader("GFSgewerknr"), enumObjectType.StrType)
            mGEWFST.GFSdat = CheckDBNull(mDataReader("GFSdat"), enumObjectType.DatumType)
            mGEWFST.GFSfstproz = CheckDBNull(mDataReader("GFSfstproz"), enumObjectType.curType)

        Else
            mGEWFST = Nothing
        End If
        mDataReader.Close()

        Return mGEWFST

ErrorHandler:
        ' Fehlerbehandlung
        If mDataReader IsNot Nothing AndAlso Not mDataReader.IsClosed Then mDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GEWFST")
        Read_GEWFST = Nothing

    End Function
    Public Shared Function Read_GEWFST_Datum(ByVal nGFSprojektnr As Long, ByVal nGFSbaulos As String, ByVal nGFSgewgruppe As String, ByVal nGFSgewerknr As String, ByVal nGFSdat As Date) As Decimal
        On Error GoTo ErrorHandler
        Dim mSQLt As String
        Dim mCmd As OleDb.OleDbCommand
        Dim mDataReader As OleDb.OleDbDataReader
        Dim mExit As Boolean

        Dim sql_Datum As String
        If gDBsql = "S" Then
            sql_Datum = "'" & nGFSdat.ToShortDateString & "'"
        Else
            sql_Datum = nGFSdat.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' Rows dated on or before nGFSdat are sorted newest first, and the first one supplies the
        ' result, giving the GFSfstproz in force on that date. Example: if rows for day 1 hold 5
        ' and day 10 holds 7, a query for day 8 returns 5, and a query before day 1 matches
        ' nothing and returns 0.
        mSQLt = "SELECT * FROM GEWFST WHERE GFSprojektnr = " & nGFSprojektnr & " AND GFSbaulos = ? AND GFSgewgruppe = ? AND GFSgewerknr = ? AND GFSdat <= " & sql_Datum & " ORDER BY GFSdat DESC"

        mCmd = New OleDb.OleDbCommand(mSQLt, gCnn)
        mCmd.Parameters.AddWithValue("?", If(nGFSbaulos, ""))
        mCmd.Parameters.AddWithValue("?", If(nGFSgewgruppe, ""))
        mCmd.Parameters.AddWithValue("?", If(nGFSgewerknr, ""))
        mDataReader = mCmd.ExecuteReader

        mDataReader.Read()
        If mDataReader.HasRows Then

            Read_GEWFST_Datum = CheckDBNull(mDataReader("GFSfstproz"), enumObjectType.curType)

        Else
            Read_GEWFST_Datum = 0
        End If
        mDataReader.Close()

        Exit Function

ErrorHandler:
        ' Fehlerbehandlung
        If mDataReader IsNot Nothing AndAlso Not mDataReader.IsClosed Then mDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GEWFST_Datum")
        ' Nothing converts to 0 for a Decimal result, so the caller also receives 0 after an
        ' error.
        Read_GEWFST_Datum = Nothing

    End Function

    ''' <summary>
    ''' Replaces double quotes with single quotes in the three string key fields of the passed
    ''' object and returns that same object; the callers ignore the return value and rely on the
    ''' in-place change.
    ''' </summary>
    Private Function Replace_Az(ByVal mGEWFST) As GEWFST
        mGEWFST.GFSbaulos = Replace(mGEWFST.GFSbaulos, """", "'")
        mGEWFST.GFSgewgruppe = Replace(mGEWFST.GFSgewgruppe, """", "'")
        mGEWFST.GFSgewerknr = Replace(mGEWFST.GFSgewerknr, """", "'")

        Return mGEWFST
    End Function


#End Region


End Class
