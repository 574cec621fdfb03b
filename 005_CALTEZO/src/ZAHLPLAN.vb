' Maps one row of the ZAHLPLAN table, keyed by ZPKzpname, onto an object and reads, checks,
' inserts, updates and deletes such rows through OleDb commands on the shared connection gCnn.
' Before writing, Insert and Update normalize ZPKloek and call Replace_Az, then bind values by
' position and pass the command to OleCommand. Update first fetches the stored row with
' Read_ZAHLPLAN and lets CheckAEDA compare its change date with the one the object carries, so the
' object should still hold the ZPKaeda it was read with. Runtime errors go to On Error handlers
' that show a message box and return False or Nothing instead of raising.
#Region "Imports"

Imports System.Data.OleDb
Imports GCON

#End Region


Public Class ZAHLPLAN

#Region "Declarations"


    ''' <summary>
    ''' Backing fields for the properties, one per table column. Insert fills the four stamp columns
    ''' from Now and gWinUser. Update replaces only ZPKaeda and ZPKaeuser and keeps ZPKerda and
    ''' ZPKeruser from the object.
    ''' </summary>
    Dim mZPKzpname As String
    Dim mZPKbezeichnung As String
    Dim mZPKland As String
    Dim mZPKgrundlage As String
    Dim mZPKvorlagedokument As String
    Dim mZPKbemerkung As String
    Dim mZPKsort As Long
    ''' <summary>
    ''' Insert and Update keep "*" and turn any other value, including Nothing or an empty string,
    ''' into a single space.
    ''' </summary>
    Dim mZPKloek As String
    Dim mZPKaeda As Date
    Dim mZPKaeuser As String
    Dim mZPKerda As Date
    Dim mZPKeruser As String

#End Region

#Region "DB_Methods"

    ''' <summary>
    ''' The untyped parameter is a late-bound Object, so any object with a ZPKzpname member is
    ''' accepted. The row with that key is removed, and OleCommand's result decides the return
    ''' value.
    ''' </summary>
    Public Function Delete_ZAHLPLAN(mZAHLPLAN) As Boolean

        On Error GoTo Error_Handler
        Dim mSQL As String

        mSQL = "DELETE FROM ZAHLPLAN WHERE ZPKzpname = ?"

        Dim mComm As New OleDbCommand(mSQL, gCnn)
        ' Concatenating with an empty string turns a Nothing value into an empty string, so every
        ' parameter gets a String.
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & mZAHLPLAN.ZPKzpname)

        If OleCommand(mComm, "ZAHLPLAN") = False Then Return False

        Return True

Error_Handler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ZAHLPLAN")
        Return False


    End Function

    Public Function Update_ZAHLPLAN(mZAHLPLAN As ZAHLPLAN) As Boolean

        Dim mOldZAHLPLAN As New ZAHLPLAN

        On Error GoTo Error_Handler
        ' When no row has this key, Read_ZAHLPLAN returns Nothing. Reading mZPKaeda from Nothing
        ' then raises an error that lands in Error_Handler, so updating a missing row ends with a
        ' message box and False.
        mOldZAHLPLAN = mOldZAHLPLAN.Read_ZAHLPLAN(mZAHLPLAN.ZPKzpname)
        ' A False result from CheckAEDA aborts before anything is written.
        If CheckAEDA(mOldZAHLPLAN.mZPKaeda, mZAHLPLAN.ZPKaeda) = False Then Return False


        If mZAHLPLAN.ZPKloek <> "*" Then mZAHLPLAN.ZPKloek = " "
        ' Replace_Az works on the passed object itself, so the caller's object also ends up with
        ' single quotes in place of double quotes.
        Replace_Az(mZAHLPLAN)

        Dim mSQL As String

        ' The key appears in both SET and WHERE, and both placeholders are filled from the same
        ' ZPKzpname, so this statement never gives a row a new key.
        mSQL = "UPDATE ZAHLPLAN set " _
            & "ZPKzpname = ?, " _
            & "ZPKland = ?, " _
            & "ZPKbezeichnung = ?, " _
            & "ZPKgrundlage = ?, " _
            & "ZPKvorlagedokument = ?, " _
            & "ZPKbemerkung = ?, " _
            & "ZPKsort = ?, " _
            & "ZPKloek = ?, " _
            & "ZPKaeda = ?, " _
            & "ZPKaeuser = ?, " _
            & "ZPKerda = ?, " _
            & "ZPKeruser = ? " _
            & " WHERE ZPKzpname = ?"

        Dim mComm As New OleDbCommand(mSQL, gCnn)
        ' OleDb binds ? placeholders by position and ignores parameter names. These thirteen calls
        ' must therefore follow the statement's column order, with the last one filling the WHERE
        ' key.
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & mZAHLPLAN.ZPKzpname)
        mComm.Parameters.AddWithValue("@ZPKland", "" & mZAHLPLAN.ZPKland)
        mComm.Parameters.AddWithValue("@ZPKbezeichnung", "" & mZAHLPLAN.ZPKbezeichnung)
        mComm.Parameters.AddWithValue("@ZPKgrundlage", "" & mZAHLPLAN.ZPKgrundlage)
        mComm.Parameters.AddWithValue("@ZPKvorlagedokument", "" & mZAHLPLAN.ZPKvorlagedokument)
        mComm.Parameters.AddWithValue("@ZPKbemerkung", "" & mZAHLPLAN.ZPKbemerkung)
        mComm.Parameters.AddWithValue("@ZPKsort", CStr(mZAHLPLAN.ZPKsort))
        mComm.Parameters.AddWithValue("@ZPKloek", "" & mZAHLPLAN.ZPKloek)
        ' The change stamp is always the current time and Windows user, passed as text, whatever
        ' the object holds.
        mComm.Parameters.AddWithValue("@ZPKaeda", CStr(Now))
        mComm.Parameters.AddWithValue("@ZPKaeuser", "" & gWinUser)
        mComm.Parameters.AddWithValue("@ZPKerda", CStr(mZAHLPLAN.ZPKerda))
        mComm.Parameters.AddWithValue("@ZPKeruser", "" & mZAHLPLAN.ZPKeruser)
        mComm.Parameters.AddWithValue("@ZPKzpnameAlt", "" & mZAHLPLAN.ZPKzpname)

        If OleCommand(mComm, "ZAHLPLAN") = False Then Return False

        Return True

Error_Handler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ZAHLPLAN")
        Return False


    End Function

    ''' <summary>
    ''' Also takes an untyped object. Both creation and change stamps are set to the current time
    ''' and user, ignoring any values the object carries.
    ''' </summary>
    Public Function Insert_ZAHLPLAN(mZAHLPLAN) As Boolean

        On Error GoTo Error_Handler

        If mZAHLPLAN.ZPKloek <> "*" Then mZAHLPLAN.ZPKloek = " "
        Replace_Az(mZAHLPLAN)

        Dim mSQL As String

        mSQL = "INSERT INTO ZAHLPLAN (ZPKzpname, ZPKland, ZPKbezeichnung, ZPKgrundlage, ZPKvorlagedokument, ZPKbemerkung, ZPKsort, ZPKloek, ZPKaeda, ZPKaeuser, ZPKerda, ZPKeruser) VALUES (" _
                & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"


        Dim mComm As New OleDbCommand(mSQL, gCnn)
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & mZAHLPLAN.ZPKzpname)
        mComm.Parameters.AddWithValue("@ZPKland", "" & mZAHLPLAN.ZPKland)
        mComm.Parameters.AddWithValue("@ZPKbezeichnung", "" & mZAHLPLAN.ZPKbezeichnung)
        mComm.Parameters.AddWithValue("@ZPKgrundlage", "" & mZAHLPLAN.ZPKgrundlage)
        mComm.Parameters.AddWithValue("@ZPKvorlagedokument", "" & mZAHLPLAN.ZPKvorlagedokument)
        mComm.Parameters.AddWithValue("@ZPKbemerkung", "" & mZAHLPLAN.ZPKbemerkung)
        mComm.Parameters.AddWithValue("@ZPKsort", "" & mZAHLPLAN.ZPKsort)
        mComm.Parameters.AddWithValue("@ZPKloek", "" & mZAHLPLAN.ZPKloek)
        mComm.Parameters.AddWithValue("@ZPKaeda", CStr(Now))
        mComm.Parameters.AddWithValue("@ZPKaeuser", "" & gWinUser)
        mComm.Parameters.AddWithValue("@ZPKerda", CStr(Now))
        mComm.Parameters.AddWithValue("@ZPKeruser", "" & gWinUser)

        If OleCommand(mComm, "ZAHLPLAN") = False Then Return False

        Return True

Error_Handler:

        ' A duplicate ZPKzpname surfaces as a runtime error. DupKeyError inspects its description
        ' so that case gets its own message, while any other error gets the generic one.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZAHLPLAN")
            Return False
        End If

        MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZAHLPLAN")
        Return False

    End Function

    ''' <summary>
    ''' Returns a new object filled from the first row with this key, or Nothing when no row matches
    ''' or an error occurs. The instance it is called on is left unchanged.
    ''' </summary>
    Public Function Read_ZAHLPLAN(ByVal nZPKzpname As String) As ZAHLPLAN

        Dim mZAHLPLAN As New ZAHLPLAN

        On Error GoTo Error_Handler

        Dim mSQL As String

        mSQL = "SELECT * FROM ZAHLPLAN WHERE ZPKzpname = ?"

        Dim mComm As New OleDbCommand(mSQL, gCnn)
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & nZPKzpname)
        Dim mReader As OleDbDataReader

        mReader = mComm.ExecuteReader
        ' HasRows reports whether the result has any row, so an empty result skips the assignments
        ' and the method returns Nothing.
        mReader.Read()
        If mReader.HasRows Then
            mZAHLPLAN.ZPKzpname = CStr(CheckDBNull(mReader("ZPKzpname"), enumObjectType.StrType))
            mZAHLPLAN.ZPKbezeichnung = CStr(CheckDBNull(mReader("ZPKbezeichnung"), enumObjectType.StrType))
            mZAHLPLAN.ZPKland = CStr(CheckDBNull(mReader("ZPKland"), enumObjectType.StrType))
            mZAHLPLAN.ZPKgrundlage = CStr(CheckDBNull(mReader("ZPKgrundlage"), enumObjectType.StrType))
            mZAHLPLAN.ZPKvorlagedokument = CStr(CheckDBNull(mReader("ZPKvorlagedokument"), enumObjectType.StrType))
            mZAHLPLAN.ZPKbemerkung = CStr(CheckDBNull(mReader("ZPKbemerkung"), enumObjectType.StrType))
            mZAHLPLAN.ZPKsort = CLng(CheckDBNull(mReader("ZPKsort"), enumObjectType.LngType))
            mZAHLPLAN.ZPKloek = CStr(CheckDBNull(mReader("ZPKloek"), enumObjectType.StrType))
            mZAHLPLAN.ZPKaeda = CDate(CheckDBNull(mReader("ZPKaeda"), enumObjectType.DtmType))
            mZAHLPLAN.ZPKaeuser = CStr(CheckDBNull(mReader("ZPKaeuser"), enumObjectType.StrType))
            mZAHLPLAN.ZPKerda = CDate(CheckDBNull(mReader("ZPKerda"), enumObjectType.DtmType))
            mZAHLPLAN.ZPKeruser = CStr(CheckDBNull(mReader("ZPKeruser"), enumObjectType.StrType))
        Else
            mZAHLPLAN = Nothing
        End If

        mReader.Close()
        Return mZAHLPLAN

Error_Handler:
        ' If ExecuteReader failed, the reader was never assigned, hence the Nothing check before
        ' closing.
        If Not mReader Is Nothing AndAlso Not mReader.IsClosed Then mReader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ZAHLPLAN")
        Return Nothing

    End Function

    ''' <summary>
    ''' A database error also yields False after its message box, so callers cannot tell an error
    ''' from a missing key.
    ''' </summary>
    Public Shared Function Check_ZAHLPLAN(ByVal nZPKzpname As String) As Boolean

        Dim mZAHLPLAN As New ZAHLPLAN

        On Error GoTo Error_Handler

        Dim mSQL As String

        mSQL = "SELECT * FROM ZAHLPLAN WHERE ZPKzpname = ?"

        Dim mComm As New OleDbCommand(mSQL, gCnn)
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & nZPKzpname)
        Dim mReader As OleDbDataReader

        mReader = mComm.ExecuteReader
        mReader.Read()
        If mReader.HasRows Then
            ' The reader is closed on both paths so none stays open on the shared connection.
            mReader.Close()
            Return True
        End If

        mReader.Close()
        Return False

Error_Handler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Check_ZAHLPLAN")
        Return False

    End Function

    ''' <summary>
    ''' Replaces each double quote with a single quote in every text field except ZPKland; for
    ''' example, a ZPKbemerkung of Plan "A" becomes Plan 'A'. It returns the same object it changed.
    ''' </summary>
    Private Function Replace_Az(mZAHLPLAN) As ZAHLPLAN


        mZAHLPLAN.ZPKzpname = Replace(mZAHLPLAN.ZPKzpname, Chr(34), "'")
        mZAHLPLAN.ZPKbezeichnung = Replace(mZAHLPLAN.ZPKbezeichnung, Chr(34), "'")
        mZAHLPLAN.ZPKgrundlage = Replace(mZAHLPLAN.ZPKgrundlage, Chr(34), "'")
        mZAHLPLAN.ZPKvorlagedokument = Replace(mZAHLPLAN.ZPKvorlagedokument, Chr(34), "'")
        mZAHLPLAN.ZPKbemerkung = Replace(mZAHLPLAN.ZPKbemerkung, Chr(34), "'")
        mZAHLPLAN.ZPKloek = Replace(mZAHLPLAN.ZPKloek, Chr(34), "'")
        mZAHLPLAN.ZPKaeuser = Replace(mZAHLPLAN.ZPKaeuser, Chr(34), "'")
        mZAHLPLAN.ZPKeruser = Replace(mZAHLPLAN.ZPKeruser, Chr(34), "'")

        Return mZAHLPLAN

    End Function

#End Region

#Region "Properties"

    Public Property ZPKzpname() As String
        Get
            ZPKzpname = mZPKzpname
        End Get
        Set(ByVal Value As String)
            mZPKzpname = Value
        End Set
    End Property

    Public Property ZPKbezeichnung() As String
        Get
            ZPKbezeichnung = mZPKbezeichnung
        End Get
        Set(ByVal Value As String)
            mZPKbezeichnung = Value
        End Set
    End Property

    Public Property ZPKland() As String
        Get
            ZPKland = mZPKland
        End Get
        Set(ByVal Value As String)
            mZPKland = Value
        End Set
    End Property

    Public Property ZPKgrundlage() As String
        Get
            ZPKgrundlage = mZPKgrundlage
        End Get
        Set(ByVal Value As String)
            mZPKgrundlage = Value
        End Set
    End Property

    Public Property ZPKvorlagedokument() As String
        Get
            ZPKvorlagedokument = mZPKvorlagedokument
        End Get
        Set(ByVal Value As String)
            mZPKvorlagedokument = Value
        End Set
    End Property

    Public Property ZPKbemerkung() As String
        Get
            ZPKbemerkung = mZPKbemerkung
        End Get
        Set(ByVal Value As String)
            mZPKbemerkung = Value
        End Set
    End Property

    ''' <summary>
    ''' Update sends this via CStr and Insert via string concatenation, so both bind it as text.
    ''' </summary>
    Public Property ZPKsort() As Long
        Get
            ZPKsort = mZPKsort
        End Get
        Set(ByVal Value As Long)
            mZPKsort = Value
        End Set
    End Property

    Public Property ZPKloek() As String
        Get
            ZPKloek = mZPKloek
        End Get
        Set(ByVal Value As String)
            mZPKloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Update hands this value to CheckAEDA together with the stored one, so it must not be changed
    ''' between reading and saving.
    ''' </summary>
    Public Property ZPKaeda() As Date
        Get
            ZPKaeda = mZPKaeda
        End Get
        Set(ByVal Value As Date)
            mZPKaeda = Value
        End Set
    End Property

    Public Property ZPKaeuser() As String
        Get
            ZPKaeuser = mZPKaeuser
        End Get
        Set(ByVal Value As String)
            mZPKaeuser = Value
        End Set
    End Property

    Public Property ZPKerda() As Date
        Get
            ZPKerda = mZPKerda
        End Get
        Set(ByVal Value As Date)
            mZPKerda = Value
        End Set
    End Property

    Public Property ZPKeruser() As String
        Get
            ZPKeruser = mZPKeruser
        End Get
        Set(ByVal Value As String)
            mZPKeruser = Value
        End Set
    End Property

#End Region

#Region "Getter"

    ''' <summary>
    ''' Returns ZPKbezeichnung of the first row with this key. The loop returns on its first pass,
    ''' so at most one row is read. With no row, Exit Function yields Nothing, the String default. A
    ''' DBNull in the column makes CStr fail, which reaches the handler and also returns Nothing.
    ''' </summary>
    Public Shared Function GetF_ZPKbezeichnung(ByVal nZPKzpname As String) As String

        On Error GoTo Error_Handler

        Dim mSQL As String

        mSQL = "Select * from ZAHLPLAN WHERE ZPKzpname = ?;"

        Dim mComm As New OleDbCommand(mSQL, gCnn)
        mComm.Parameters.AddWithValue("@ZPKzpname", "" & nZPKzpname)
        Dim mReader As OleDbDataReader

        mReader = mComm.ExecuteReader

        While mReader.Read

            Dim res As String = CStr(mReader("ZPKbezeichnung"))
            mReader.Close()
            Return res

        End While

        mReader.Close()

        Exit Function

Error_Handler:
        If Not mReader Is Nothing AndAlso Not mReader.IsClosed Then mReader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_ZPKbezeichnung")
        Return Nothing

    End Function

#End Region

End Class
