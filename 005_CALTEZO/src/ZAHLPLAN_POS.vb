' Maps one row of the ZAHLPLAN_POS table, keyed by ZPPzpname and ZPPposnr, to an object and reads,
' inserts, updates and deletes such rows through OleDb commands on the shared connection gCnn.
' Each write method binds positional parameters and hands the command to OleCommand, returning its
' success as a Boolean. Insert and Update first normalise the ZPPloek mark and pass the object
' through Replace_Az. Update also calls Read_ZAHLPLAN_POS first to fetch the stored change stamp.
' Errors are caught with On Error, shown in a message box and turned into False or Nothing, so
' callers only see the return value.
Imports GCON
Imports System.Data.OleDb

Public Class ZAHLPLAN_POS

#Region "Property"
    Private mZPPzpname As String
    Private mZPPposnr As Long
    Private mZPPbezeichnung As String
    Private mZPPzahlungstermin As String
    Private mZPPanteil As Decimal
    ''' <summary>
    ''' Stored as Boolean, while the ZPPmwst property exposes it as Integer.
    ''' </summary>
    Private mZPPmwst As Boolean
    Private mZPPeinbehalt As Decimal
    ''' <summary>
    ''' Insert and Update keep "*" as it is and turn every other value into a single space.
    ''' </summary>
    Private mZPPloek As String
    ''' <summary>
    ''' Change stamp; Update compares the stored value with the caller's before it writes.
    ''' </summary>
    Private mZPPaeda As Date
    Private mZPPaeuser As String
    Private mZPPerda As Date
    Private mZPPeruser As String

    Public Property ZPPzpname() As String
        Get
            ZPPzpname = mZPPzpname
        End Get
        Set(ByVal value As String)
            mZPPzpname = value
        End Set
    End Property

    Public Property ZPPposnr() As Long
        Get
            ZPPposnr = mZPPposnr
        End Get
        Set(ByVal value As Long)
            mZPPposnr = value
        End Set
    End Property

    Public Property ZPPbezeichnung() As String
        Get
            ZPPbezeichnung = mZPPbezeichnung
        End Get
        Set(ByVal value As String)
            mZPPbezeichnung = value
        End Set
    End Property

    Public Property ZPPzahlungstermin() As String
        Get
            ZPPzahlungstermin = mZPPzahlungstermin
        End Get
        Set(ByVal value As String)
            mZPPzahlungstermin = value
        End Set
    End Property

    Public Property ZPPanteil() As Decimal
        Get
            ZPPanteil = mZPPanteil
        End Get
        Set(ByVal value As Decimal)
            mZPPanteil = value
        End Set
    End Property

    ''' <summary>
    ''' Converts between the Integer seen by callers and the stored Boolean. Setting 0 stores False
    ''' and any other value stores True. Reading gives 0 or -1 by VB rules, so setting 1 and reading
    ''' it back yields -1. Read, Insert and Update all go through this property, so the database
    ''' receives 0 or -1.
    ''' </summary>
    Public Property ZPPmwst() As Integer
        Get
            ZPPmwst = CInt(mZPPmwst)
        End Get
        Set(ByVal value As Integer)
            mZPPmwst = CBool(value)
        End Set
    End Property

    Public Property ZPPeinbehalt() As Decimal
        Get
            ZPPeinbehalt = mZPPeinbehalt
        End Get
        Set(ByVal value As Decimal)
            mZPPeinbehalt = value
        End Set
    End Property

    Public Property ZPPloek() As String
        Get
            ZPPloek = mZPPloek
        End Get
        Set(ByVal value As String)
            mZPPloek = value
        End Set
    End Property

    Public Property ZPPaeda() As Date
        Get
            ZPPaeda = mZPPaeda
        End Get
        Set(ByVal value As Date)
            mZPPaeda = value
        End Set
    End Property

    Public Property ZPPaeuser() As String
        Get
            ZPPaeuser = mZPPaeuser
        End Get
        Set(ByVal value As String)
            mZPPaeuser = value
        End Set
    End Property

    Public Property ZPPerda() As Date
        Get
            ZPPerda = mZPPerda
        End Get
        Set(ByVal value As Date)
            mZPPerda = value
        End Set
    End Property

    Public Property ZPPeruser() As String
        Get
            ZPPeruser = mZPPeruser
        End Get
        Set(ByVal value As String)
            mZPPeruser = value
        End Set
    End Property

    Private m_ZPKland As String
    Public Property _ZPKland() As String
        Get
            _ZPKland = m_ZPKland
        End Get
        Set(ByVal value As String)
            m_ZPKland = value
        End Set
    End Property


    Private m_ZPKgrundlage As String
    Public Property _ZPKgrundlage() As String
        Get
            _ZPKgrundlage = m_ZPKgrundlage
        End Get
        Set(ByVal value As String)
            m_ZPKgrundlage = value
        End Set
    End Property


#End Region

#Region "Class Methods"
    ''' <summary>
    ''' Deletes the row that matches the object's ZPPzpname and ZPPposnr. The parameter is Object,
    ''' so members are looked up at run time; an object without them raises an error that ends at
    ''' L0.
    ''' </summary>
    Function Delete_ZAHLPLAN_POS(mZAHLPLAN_POS As Object) As Boolean

        On Error GoTo L0
        Dim strCmd As String
        Dim Cmd As OleDbCommand

        strCmd = "DELETE FROM ZAHLPLAN_POS WHERE ZPPzpname = ? AND ZPPposnr = ?"
        Cmd = New OleDbCommand(strCmd, gCnn)
        ' OleDb binds "?" placeholders by position, not by name, so these two must stay in WHERE
        ' order.
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzpname))
        Cmd.Parameters.AddWithValue("?", CLng(mZAHLPLAN_POS.ZPPposnr))
        ' A False result from OleCommand is passed on here without a message of its own.
        If OleCommand(Cmd, "ZAHLPLAN_POS") = False Then Return False

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ZAHLPLAN_POS")
        Return False

    End Function

    ''' <summary>
    ''' Writes every column of an existing row. It refuses to write when the stored change stamp and
    ''' the caller's disagree according to CheckAEDA.
    ''' </summary>
    Function Update_ZAHLPLAN_POS(mZAHLPLAN_POS As Object) As Boolean

        Dim strCmd As String
        Dim newZAHLPLAN_POS As New ZAHLPLAN_POS
        Dim Cmd As OleDbCommand

        On Error GoTo L0
        ' Fetches the stored row for the same key. If there is none, Read returns Nothing, so the
        ' field access on the next line raises an error and the method ends at L0 with False.
        newZAHLPLAN_POS = newZAHLPLAN_POS.Read_ZAHLPLAN_POS(mZAHLPLAN_POS.ZPPzpname, mZAHLPLAN_POS.ZPPposnr)
        If CheckAEDA(newZAHLPLAN_POS.mZPPaeda, mZAHLPLAN_POS.ZPPaeda) = False Then Return False
        ' For example, "" or "x" are both stored as " ".
        If mZAHLPLAN_POS.ZPPloek <> "*" Then mZAHLPLAN_POS.ZPPloek = " "
        Replace_Az(mZAHLPLAN_POS)
        ' The key columns are set to the same values used in WHERE, so this method cannot change
        ' the key of a row.
        strCmd = "UPDATE ZAHLPLAN_POS set " &
                        "ZPPzpname = ?, " &
                        "ZPPposnr = ?, " &
                        "ZPPbezeichnung = ?, " &
                        "ZPPzahlungstermin = ?, " &
                        "ZPPanteil = ?, " &
                        "ZPPloek = ?, " &
                        "ZPPmwst = ?, " &
                        "ZPPeinbehalt = ?, " &
                        "ZPPaeda = ?, " &
                        "ZPPaeuser = ?, " &
                        "ZPPerda = ?, " &
                        "ZPPeruser = ? " &
                        " WHERE ZPPzpname = ? AND ZPPposnr = ?"
        Cmd = New OleDbCommand(strCmd, gCnn)
        ' Parameters follow the placeholder order exactly, with ZPPloek before ZPPmwst here,
        ' unlike Insert. Swapping two lines would write values into the wrong columns.
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzpname))
        Cmd.Parameters.AddWithValue("?", CLng(mZAHLPLAN_POS.ZPPposnr))
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPbezeichnung))
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzahlungstermin))
        Cmd.Parameters.AddWithValue("?", CDec(mZAHLPLAN_POS.ZPPanteil))
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPloek))
        Cmd.Parameters.AddWithValue("?", CInt(mZAHLPLAN_POS.ZPPmwst))
        Cmd.Parameters.AddWithValue("?", CDec(mZAHLPLAN_POS.ZPPeinbehalt))
        ' The change stamp and user are replaced with the current time and Windows user. The
        ' creation stamp and user are written back from the object, so they must hold the values
        ' Read loaded.
        Cmd.Parameters.Add("?", OleDbType.Date).Value = Now()
        Cmd.Parameters.AddWithValue("?", DbText(gWinUser))
        Cmd.Parameters.Add("?", OleDbType.Date).Value = CDate(mZAHLPLAN_POS.ZPPerda)
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPeruser))
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzpname))
        Cmd.Parameters.AddWithValue("?", CLng(mZAHLPLAN_POS.ZPPposnr))
        If OleCommand(Cmd, "ZAHLPLAN_POS") = False Then Return False

        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ZAHLPLAN_POS")
        Return False

    End Function

    ''' <summary>
    ''' Adds a new row and assigns a position number when none is set. A duplicate key is reported
    ''' with its own message.
    ''' </summary>
    Public Function Insert_ZAHLPLAN_POS(mZAHLPLAN_POS As ZAHLPLAN_POS) As Boolean

        On Error GoTo L0
        If mZAHLPLAN_POS.ZPPloek <> "*" Then mZAHLPLAN_POS.ZPPloek = " "
        ' A position number of 0 means none is assigned yet; the next one for this ZPPzpname comes
        ' from A_BO.ZAHLPLAN_POS_GetPosnr.
        If mZAHLPLAN_POS.ZPPposnr = 0 Then
            mZAHLPLAN_POS.ZPPposnr = A_BO.ZAHLPLAN_POS_GetPosnr(mZAHLPLAN_POS.ZPPzpname)
        End If
        ' Strips double quotes from the text fields only after the key and the ZPPloek mark are
        ' settled.
        Call Replace_Az(mZAHLPLAN_POS)

        Dim strCmd As String
        Dim Cmd As OleDbCommand

        strCmd = "INSERT INTO ZAHLPLAN_POS (" &
                        "ZPPzpname, " &
                        "ZPPposnr, " &
                        "ZPPbezeichnung, " &
                        "ZPPzahlungstermin, " &
                        "ZPPanteil, " &
                        "ZPPmwst, " &
                        "ZPPeinbehalt, " &
                        "ZPPloek, " &
                        "ZPPaeda, " &
                        "ZPPaeuser, " &
                        "ZPPerda, " &
                        "ZPPeruser" &
                        ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Cmd = New OleDbCommand(strCmd, gCnn)
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzpname))
        Cmd.Parameters.AddWithValue("?", mZAHLPLAN_POS.ZPPposnr)
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPbezeichnung))
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPzahlungstermin))
        Cmd.Parameters.AddWithValue("?", mZAHLPLAN_POS.ZPPanteil)
        Cmd.Parameters.AddWithValue("?", mZAHLPLAN_POS.ZPPmwst)
        Cmd.Parameters.AddWithValue("?", mZAHLPLAN_POS.ZPPeinbehalt)
        Cmd.Parameters.AddWithValue("?", DbText(mZAHLPLAN_POS.ZPPloek))
        ' A new row gets the same time and Windows user as both its creation stamp and its change
        ' stamp.
        Cmd.Parameters.Add("?", OleDbType.Date).Value = Now()
        Cmd.Parameters.AddWithValue("?", DbText(gWinUser))
        Cmd.Parameters.Add("?", OleDbType.Date).Value = Now()
        Cmd.Parameters.AddWithValue("?", DbText(gWinUser))
        If OleCommand(Cmd, "ZAHLPLAN_POS") = False Then Return False

        Return True
L0:
        ' Error 5 whose description starts with this exact text is treated as a duplicate key. Any
        ' other wording falls through to the general message below.
        If Err.Number = 5 And Left(Err.Description, 100) = "Die von Ihnen vorgenommenen Änderungen an der Tabelle konnten nicht vorgenommen werden, da der Index" Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZAHLPLAN_POS")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZAHLPLAN_POS")
        Return False

    End Function

    ''' <summary>
    ''' Loads one row by key into a new object. It returns Nothing when no row matches or when an
    ''' error occurs.
    ''' </summary>
    Public Function Read_ZAHLPLAN_POS(nZPPzpname As String, nZPPposnr As Integer) As ZAHLPLAN_POS

        Dim Cmd As OleDbCommand
        Dim Ret As OleDbDataReader
        Dim strCmd As String
        Dim mZAHLPLAN_POS As New ZAHLPLAN_POS

        On Error GoTo L0
        strCmd = "SELECT * FROM ZAHLPLAN_POS WHERE ZPPzpname = ? AND ZPPposnr = ?"
        Cmd = New OleDbCommand(strCmd, gCnn)
        Cmd.Parameters.AddWithValue("?", DbText(nZPPzpname))
        Cmd.Parameters.AddWithValue("?", nZPPposnr)
        Ret = Cmd.ExecuteReader
        ' Read is called before the check; HasRows reports whether the query matched any row at
        ' all.
        Ret.Read()
        If Ret.HasRows = True Then
            ' For null columns, CheckDBNull is given the type default as its second argument
            ' (gcstr, gclng and so on) before the value is converted.
            mZAHLPLAN_POS.ZPPzpname = CStr(CheckDBNull(Ret("ZPPzpname"), gcstr))
            mZAHLPLAN_POS.ZPPposnr = CLng(CheckDBNull(Ret("ZPPposnr"), gclng))
            mZAHLPLAN_POS.ZPPbezeichnung = CStr(CheckDBNull(Ret("ZPPbezeichnung"), gcstr))
            mZAHLPLAN_POS.ZPPzahlungstermin = CStr(CheckDBNull(Ret("ZPPzahlungstermin"), gcstr))
            mZAHLPLAN_POS.ZPPanteil = CDec(CheckDBNull(Ret("ZPPanteil"), gcdec))
            mZAHLPLAN_POS.ZPPmwst = CInt(CheckDBNull(Ret("ZPPmwst"), gcint))
            mZAHLPLAN_POS.ZPPeinbehalt = CDec(CheckDBNull(Ret("ZPPeinbehalt"), gcdec))
            mZAHLPLAN_POS.ZPPloek = CStr(CheckDBNull(Ret("ZPPloek"), gcstr))
            mZAHLPLAN_POS.ZPPaeda = CDate(CheckDBNull(Ret("ZPPaeda"), gcdat))
            mZAHLPLAN_POS.ZPPaeuser = CStr(CheckDBNull(Ret("ZPPaeuser"), gcstr))
            mZAHLPLAN_POS.ZPPerda = CDate(CheckDBNull(Ret("ZPPerda"), gcdat))
            mZAHLPLAN_POS.ZPPeruser = CStr(CheckDBNull(Ret("ZPPeruser"), gcstr))
        Else
            ' No matching row gives Nothing, the same value returned on error, so callers cannot
            ' tell the two cases apart.
            mZAHLPLAN_POS = Nothing
        End If
        Ret.Close()
        Return mZAHLPLAN_POS
L0:
        ' Ret can still be Nothing if the error came before ExecuteReader returned.
        If Not Ret Is Nothing AndAlso Not Ret.IsClosed Then Ret.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ZAHLPLAN_POS")
        Return Nothing

    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in all text fields, changing the passed
    ''' object in place. For example, a description 12" becomes 12'. It returns the same object, and
    ''' the callers here ignore that value.
    ''' </summary>
    Private Function Replace_Az(mZAHLPLAN_POS As Object) As ZAHLPLAN_POS
        mZAHLPLAN_POS.ZPPzpname = Replace(mZAHLPLAN_POS.ZPPzpname, """", "'")
        mZAHLPLAN_POS.ZPPbezeichnung = Replace(mZAHLPLAN_POS.ZPPbezeichnung, """", "'")
        mZAHLPLAN_POS.ZPPzahlungstermin = Replace(mZAHLPLAN_POS.ZPPzahlungstermin, """", "'")
        mZAHLPLAN_POS.ZPPloek = Replace(mZAHLPLAN_POS.ZPPloek, """", "'")
        mZAHLPLAN_POS.ZPPaeuser = Replace(mZAHLPLAN_POS.ZPPaeuser, """", "'")
        mZAHLPLAN_POS.ZPPeruser = Replace(mZAHLPLAN_POS.ZPPeruser, """", "'")
        Return mZAHLPLAN_POS
    End Function

    ''' <summary>
    ''' Turns Nothing into an empty string, so a text parameter is never bound as Nothing; other
    ''' values go through CStr.
    ''' </summary>
    Private Shared Function DbText(value As Object) As String
        If value Is Nothing Then Return ""
        Return CStr(value)
    End Function

#End Region

End Class
