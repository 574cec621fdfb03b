' Maps one row of the WCODE table, keyed by a code and a date, to a plain object, and reads,
' inserts, updates and deletes that row through OleDb commands on the shared connection gCnn. Each
' write binds its string values as positional ? parameters but concatenates dates and decimals
' between gAZ delimiters, so the order of AddWithValue calls must match the order of the
' placeholders. The key date in WHERE clauses is written as a quoted short date when gDBsql is "S"
' and as an invariant #MM/dd/yyyy# literal otherwise. Update_WCODE first rereads the row through
' Read_WCODE and passes its stored WCDaeda to CheckAEDA before writing. Errors are shown in a
' message box and end in a False or Nothing result.
Imports System.Data.OleDb
Imports System.Globalization
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WCODE

    Private mWCDwcode As String
    Private mWCDdatum As Date
    Private mWCDwkurs As Decimal
    Private mWCDwkurs1 As Decimal
    ''' <summary>
    ''' Write stamps: an insert sets WCDaeda and WCDerda to Now and both user fields to gWinUser; an
    ''' update resets WCDaeda to Now and WCDaeuser to gWinUser but writes WCDerda and WCDeruser back
    ''' from the object as given.
    ''' </summary>
    Private mWCDaeda As Date
    Private mWCDaeuser As String
    Private mWCDerda As Date
    Private mWCDeruser As String

    ''' <summary>
    ''' Deletes the row matching the object's code and date and returns True only when
    ''' syFunktionen.OleCommand reports success; a Nothing code is sent as an empty string.
    ''' </summary>
    Public Function Delete_WCODE(ByVal mWCODE As WCODE) As Boolean
        On Error GoTo L0

        Dim dCmd As OleDbCommand
        Dim sSql As String
        ' With "S" the date is quoted in the current culture's short date form; otherwise it
        ' becomes a literal with month before day whatever the culture.
        If gDBsql = "S" Then
            sSql = "DELETE FROM WCODE WHERE WCDwcode = ? AND WCDdatum = '" & mWCODE.WCDdatum.ToShortDateString & "'"
        Else
            sSql = "DELETE FROM WCODE WHERE WCDwcode = ? AND WCDdatum = " & mWCODE.WCDdatum.ToString("#MM/dd/yyyy#", DateTimeFormatInfo.InvariantInfo)
        End If
        dCmd = New OleDbCommand(sSql, gCnn)
        dCmd.Parameters.AddWithValue("?", If(mWCODE.WCDwcode, ""))
        If syFunktionen.OleCommand(dCmd, "WCODE") = False Then
            Return False
        End If

        ' Returning here keeps the success path out of the L0 handler below.
        Return True
L0:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WCODE")
        Return False
    End Function

    Public Function Update_WCODE(ByVal mWCODE As WCODE) As Boolean

        Dim dCmd As OleDbCommand
        Dim sSql As String
        Dim wWCODE As New WCODE

        On Error GoTo L0
        ' Rereads the stored row so its WCDaeda can be checked against the caller's copy; if
        ' CheckAEDA returns False, the method returns before any SQL is sent.
        wWCODE = wWCODE.Read_WCODE(mWCODE.WCDwcode, mWCODE.WCDdatum)
        If CheckAEDA(wWCODE.mWCDaeda, mWCODE.WCDaeda) = False Then
            Return False
        End If

        ' WCODE is a class, so replacing the double quotes changes the caller's object itself.
        Replace_Az(mWCODE)
        Dim strWCDdatum As String

        If gDBsql = "S" Then
            strWCDdatum = "'" & mWCODE.WCDdatum.ToShortDateString & "'"
        Else
            strWCDdatum = mWCODE.WCDdatum.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' The four ? placeholders are, in order, the new code, WCDaeuser, WCDeruser and the key
        ' code in WHERE, matching the four AddWithValue calls below. The SET date uses the default
        ' Date-to-string conversion between gAZ, while the WHERE date uses strWCDdatum.
        sSql = "UPDATE WCODE set " &
                "WCDwcode = ?, " &
                "WCDdatum = " & gAZ & mWCODE.WCDdatum & gAZ & ", " &
                "WCDwkurs = " & gAZ & syFunktionen.StrFld(mWCODE.WCDwkurs) & gAZ & ", " &
                "WCDwkurs1 = " & gAZ & syFunktionen.StrFld(mWCODE.WCDwkurs1) & gAZ & ", " &
                "WCDaeda = " & gAZ & Now & gAZ & ", " &
                "WCDaeuser = ?, " &
                "WCDerda = " & gAZ & mWCODE.WCDerda & gAZ & ", " &
                "WCDeruser = ?  " &
                "WHERE WCDwcode = ? AND WCDdatum = " & strWCDdatum

        dCmd = New OleDbCommand(sSql, gCnn)
        dCmd.Parameters.AddWithValue("?", If(mWCODE.WCDwcode, ""))
        dCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        dCmd.Parameters.AddWithValue("?", If(mWCODE.WCDeruser, ""))
        ' The same code is bound a second time for the WHERE clause.
        dCmd.Parameters.AddWithValue("?", If(mWCODE.WCDwcode, ""))

        If syFunktionen.OleCommand(dCmd, "WCODE") = False Then Return False

        Return True

L0:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WCODE")
        Return False

    End Function

    ''' <summary>
    ''' mWCODE is untyped, so its members are resolved by late binding at run time.
    ''' </summary>
    Public Function Insert_WCODE(ByVal mWCODE) As Boolean

        On Error GoTo L0
        Replace_Az(mWCODE)
        Dim dCmd As OleDbCommand
        ' Three ? placeholders: the code, then gWinUser for WCDaeuser and again for WCDeruser;
        ' WCDaeda and WCDerda both get Now as text between gAZ.
        Dim sSql As String = "INSERT INTO WCODE (" &
                "WCDwcode, " &
                "WCDdatum, " &
                "WCDwkurs, " &
                "WCDwkurs1, " &
                "WCDaeda, " &
                "WCDaeuser, " &
                "WCDerda, " &
                "WCDeruser) " &
                "VALUES (?, " &
                            gAZ & mWCODE.WCDdatum & gAZ & ", " &
                            gAZ & syFunktionen.StrFld(mWCODE.WCDwkurs) & gAZ & ", " &
                            gAZ & syFunktionen.StrFld(mWCODE.WCDwkurs1) & gAZ & ", " &
                            gAZ & Now & gAZ & ", " &
                            "?, " &
                            gAZ & Now & gAZ & ", " &
                            "?)"

        dCmd = New OleDbCommand(sSql, gCnn)
        dCmd.Parameters.AddWithValue("?", If(mWCODE.WCDwcode, ""))
        dCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        dCmd.Parameters.AddWithValue("?", If(gWinUser, ""))

        If syFunktionen.OleCommand(dCmd, "WCODE") = False Then Return False

        Return True

L0:
        ' A duplicate key, recognised by DupKeyError from the error text, gets its own message;
        ' any other error shows its number and description.
        If syFunktionen.DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WCODE")
            Return False
        End If

        MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WCODE")
        Return False

    End Function

    ''' <summary>
    ''' Returns a filled WCODE for the matching code and date, Nothing when no row matches, and
    ''' Nothing after a message box when an error occurs.
    ''' </summary>
    Public Function Read_WCODE(ByVal nWCDwcode As String,
                                   ByVal nWCDdatum As Date) As WCODE

        Dim mWCODE As New WCODE
        Dim dCmd As OleDbCommand
        Dim dRead As OleDbDataReader
        Dim sSql As String
        Dim strWCDdatum As String

        On Error GoTo L0

        If gDBsql = "S" Then
            strWCDdatum = "'" & nWCDdatum.ToShortDateString & "'"
        Else
            strWCDdatum = nWCDdatum.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        sSql = "SELECT * FROM WCODE WHERE WCDwcode = ? AND WCDdatum = " & strWCDdatum

        dCmd = New OleDbCommand(sSql, gCnn)
        dCmd.Parameters.AddWithValue("?", If(nWCDwcode, ""))
        dRead = dCmd.ExecuteReader()
        ' Only the first returned row is copied; HasRows then tells whether the query matched
        ' anything.
        dRead.Read()

        If dRead.HasRows Then
            mWCODE.WCDwcode = CStr(CheckDBNull(dRead.Item("WCDwcode"), enumObjectType.StrType))
            ' The date key is fetched as StrType and converted with CDate, while the stamp columns
            ' use DatType.
            mWCODE.WCDdatum = CDate(CheckDBNull(dRead.Item("WCDdatum"), enumObjectType.StrType))
            mWCODE.WCDwkurs = CDec(CheckDBNull(dRead.Item("WCDwkurs"), enumObjectType.DecType))
            mWCODE.WCDwkurs1 = CDec(CheckDBNull(dRead.Item("WCDwkurs1"), enumObjectType.DecType))
            mWCODE.WCDaeda = CDate(CheckDBNull(dRead.Item("WCDaeda"), enumObjectType.DatType))
            mWCODE.WCDaeuser = CStr(CheckDBNull(dRead.Item("WCDaeuser"), enumObjectType.StrType))
            mWCODE.WCDerda = CDate(CheckDBNull(dRead.Item("WCDerda"), enumObjectType.DatType))
            mWCODE.WCDeruser = CStr(CheckDBNull(dRead.Item("WCDeruser"), enumObjectType.StrType))
        Else
            mWCODE = Nothing
        End If

        dRead.Close()

        Return mWCODE

L0:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WCODE")
        Return Nothing

    End Function

    ''' <summary>
    ''' Swaps every double quote in the two user fields for a single quote, changing and returning
    ''' the same object; callers ignore the return value.
    ''' </summary>
    Private Function Replace_Az(ByVal mWCODE) As WCODE
        mWCODE.WCDaeuser = Replace(mWCODE.WCDaeuser, Chr(34), "'")
        mWCODE.WCDeruser = Replace(mWCODE.WCDeruser, Chr(34), "'")
        Return mWCODE

    End Function

    ''' <summary>
    ''' WCDwcode together with WCDdatum identifies the row in Read_WCODE, Update_WCODE and
    ''' Delete_WCODE.
    ''' </summary>
    Public Property WCDwcode() As String
        Get
            Return mWCDwcode
        End Get
        Set(ByVal value As String)
            mWCDwcode = value
        End Set
    End Property

    Public Property WCDdatum() As Date
        Get
            Return mWCDdatum
        End Get
        Set(ByVal value As Date)
            mWCDdatum = value
        End Set
    End Property

    Public Property WCDwkurs() As Decimal
        Get
            Return mWCDwkurs
        End Get
        Set(ByVal value As Decimal)
            mWCDwkurs = value
        End Set
    End Property

    Public Property WCDwkurs1() As Decimal
        Get
            Return mWCDwkurs1
        End Get
        Set(ByVal value As Decimal)
            mWCDwkurs1 = value
        End Set
    End Property

    ''' <summary>
    ''' Should keep the value last read from the database, since Update_WCODE hands it to CheckAEDA
    ''' together with the stored value.
    ''' </summary>
    Public Property WCDaeda() As Date
        Get
            Return mWCDaeda
        End Get
        Set(ByVal value As Date)
            mWCDaeda = value
        End Set
    End Property

    Public Property WCDaeuser() As String
        Get
            Return mWCDaeuser
        End Get
        Set(ByVal value As String)
            mWCDaeuser = value
        End Set
    End Property

    Public Property WCDerda() As Date
        Get
            Return mWCDerda
        End Get
        Set(ByVal value As Date)
            mWCDerda = value
        End Set
    End Property

    Public Property WCDeruser() As String
        Get
            Return mWCDeruser
        End Get
        Set(ByVal value As String)
            mWCDeruser = value
        End Set
    End Property

End Class
