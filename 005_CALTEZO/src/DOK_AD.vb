' Maps one row of the DOK_AD table, keyed by DADadnr and DADstoreid, to an object, and reads,
' inserts, updates and deletes that row over the shared connection gCnn. Before writing, Insert
' and Update force the DADloek flag to "*" or a single space, and Replace_Az turns double quotes
' in the string fields into single quotes. Both then stamp the change date with Now and the change
' user with gWinUser. Update first reloads the stored row with Read_DOK_AD so that its change date
' can be checked against the caller's through CheckAEDA. The four data methods report errors in a
' message box and return False or Nothing instead of raising.
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb

Public Class DOK_AD

    ''' <summary>
    ''' DADadnr together with DADstoreid forms the key that Read, Update and Delete filter on.
    ''' </summary>
    Private mDADadnr As Long
    Private mDADstoreid As Long
    Private mDADloek As String
    Private mDADaeda As Date
    Private mDADaeuser As String
    Private mDADerda As Date
    Private mDADeruser As String

    Public Property DADadnr() As Long
        Get
            DADadnr = mDADadnr
        End Get
        Set(ByVal Value As Long)
            mDADadnr = Value
        End Set
    End Property

    Public Property DADstoreid() As Long
        Get
            DADstoreid = mDADstoreid
        End Get
        Set(ByVal Value As Long)
            mDADstoreid = Value
        End Set
    End Property

    Public Property DADloek() As String
        Get
            DADloek = mDADloek
        End Get
        Set(ByVal Value As String)
            mDADloek = Value
        End Set
    End Property

    Public Property DADaeda() As Date
        Get
            DADaeda = mDADaeda
        End Get
        Set(ByVal Value As Date)
            mDADaeda = Value
        End Set
    End Property

    Public Property DADaeuser() As String
        Get
            DADaeuser = mDADaeuser
        End Get
        Set(ByVal Value As String)
            mDADaeuser = Value
        End Set
    End Property

    Public Property DADerda() As Date
        Get
            DADerda = mDADerda
        End Get
        Set(ByVal Value As Date)
            mDADerda = Value
        End Set
    End Property

    Public Property DADeruser() As String
        Get
            DADeruser = mDADeruser
        End Get
        Set(ByVal Value As String)
            mDADeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' mDOK_AD is untyped, so its members are bound late at run time. Only its two key properties
    ''' are used, concatenated straight into the SQL. The result is True only when OleCommand
    ''' reports success.
    ''' </summary>
    Public Function Delete_DOK_AD(ByVal mDOK_AD) As Boolean

        On Error GoTo Err_Delete_DOK_AD

        Dim strSQL As String
        Dim cmdDELETE_DOK_AD As OleDbCommand

        strSQL = "DELETE FROM DOK_AD WHERE DADadnr = " & mDOK_AD.DADadnr & " AND DADstoreid = " & mDOK_AD.DADstoreid
        cmdDELETE_DOK_AD = New OleDbCommand(strSQL, gCnn)

        If Not OleCommand(cmdDELETE_DOK_AD, "DOK_AD") Then
            Return False
        End If

        Return True

Err_Delete_DOK_AD:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_AD")

        Return False

    End Function

    Public Function Update_DOK_AD(ByVal mDOK_AD) As Boolean

        Dim DOK_AD As CALTEZO.DOK_AD
        DOK_AD = New CALTEZO.DOK_AD

        Dim strSQL As String
        Dim cmdUPDATE_DOK_AD As OleDbCommand

        On Error GoTo Err_Update_DOK_AD

        ' If no row matches, Read_DOK_AD returns Nothing, and the field access on the next line
        ' raises. That jumps to the error handler and returns False.
        DOK_AD = DOK_AD.Read_DOK_AD(mDOK_AD.DADadnr, mDOK_AD.DADstoreid)

        ' Compares the change date stored in the database with the one the caller holds. When
        ' CheckAEDA rejects the pair, nothing is written.
        If Not CheckAEDA(DOK_AD.mDADaeda, mDOK_AD.DADaeda) Then
            Return False
        End If

        ' Every flag value other than "*" is stored as a single space, so "X" or "" both become "
        ' ".
        If mDOK_AD.DADloek <> "*" Then
            mDOK_AD.DADloek = " "
        End If

        ' Replace_Az changes the caller's object in place, so its return value is not needed here.
        Replace_Az(mDOK_AD)

        ' The key columns are rewritten with their own values, and the change date is always the
        ' current time. The creation date and user come from the caller, while the three strings
        ' go in as parameters.
        strSQL = "UPDATE DOK_AD set DADadnr = " & gAZ & mDOK_AD.DADadnr & gAZ & ", " & _
                    "DADstoreid = " & gAZ & mDOK_AD.DADstoreid & gAZ & ", " & _
                    "DADloek = ?, " & _
                    "DADaeda = " & gAZ & Now & gAZ & ", " & _
                    "DADaeuser = ?, " & _
                    "DADerda = " & gAZ & mDOK_AD.DADerda & gAZ & ", " & _
                    "DADeruser = ? " & _
                    " WHERE DADadnr = " & mDOK_AD.DADadnr & " AND DADstoreid = " & mDOK_AD.DADstoreid

        cmdUPDATE_DOK_AD = New OleDbCommand(strSQL, gCnn)
        ' OleDb binds "?" placeholders by position, so these must be added in the order flag,
        ' change user, creation user. Appending "" turns a Nothing value into an empty string.
        cmdUPDATE_DOK_AD.Parameters.AddWithValue("?", mDOK_AD.DADloek & "")
        cmdUPDATE_DOK_AD.Parameters.AddWithValue("?", gWinUser & "")
        cmdUPDATE_DOK_AD.Parameters.AddWithValue("?", mDOK_AD.DADeruser & "")

        If Not OleCommand(cmdUPDATE_DOK_AD, "DOK_AD") Then
            Return False
        End If

        Return True

Err_Update_DOK_AD:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_AD")

        Return False

    End Function

    ''' <summary>
    ''' Unlike Update, this ignores the caller's dates and users: both date columns get Now and both
    ''' user columns get gWinUser.
    ''' </summary>
    Public Function Insert_DOK_AD(ByVal mDOK_AD) As Boolean

        On Error GoTo Err_Insert_DOK_AD

        Dim strSQL As String
        Dim cmdINSERT_DOK_AD As OleDbCommand

        If mDOK_AD.DADloek <> "*" Then
            mDOK_AD.DADloek = " "
        End If

        Replace_Az(mDOK_AD)

        strSQL = "INSERT INTO DOK_AD (DADadnr, DADstoreid, DADloek, DADaeda, DADaeuser, DADerda, DADeruser) " & _
                 "VALUES (" & _
                            gAZ & mDOK_AD.DADadnr & gAZ & ", " & _
                            gAZ & mDOK_AD.DADstoreid & gAZ & ", " & _
                            "?, " & _
                            gAZ & Now & gAZ & ", " & _
                            "?, " & _
                            gAZ & Now & gAZ & ", " & _
                            "?" & _
                            ")"

        cmdINSERT_DOK_AD = New OleDbCommand(strSQL, gCnn)
        cmdINSERT_DOK_AD.Parameters.AddWithValue("?", mDOK_AD.DADloek & "")
        cmdINSERT_DOK_AD.Parameters.AddWithValue("?", gWinUser & "")
        cmdINSERT_DOK_AD.Parameters.AddWithValue("?", gWinUser & "")

        If Not OleCommand(cmdINSERT_DOK_AD, "DOK_AD") Then
            Return False
        End If

        Return True

Err_Insert_DOK_AD:

        ' Duplicate-key failures, recognised by DupKeyError from the error text, get a message
        ' that the key already exists. Other failures show their number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_AD")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_AD")
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns a new object filled from the first matching row, or Nothing when no row matches or
    ''' an error occurs. CheckDBNull converts each column to the given type.
    ''' </summary>
    Public Function Read_DOK_AD(ByVal nDADadnr As Long, _
                                ByVal nDADstoreid As Long) As CALTEZO.DOK_AD

        Dim RC_DOK_AD As CALTEZO.DOK_AD
        RC_DOK_AD = New CALTEZO.DOK_AD

        Dim strSQL As String
        Dim rdr As OleDbDataReader
        Dim cmdSELECT_DOK_AD As OleDbCommand

        On Error GoTo Err_Read_DOK_AD

        strSQL = "SELECT * FROM DOK_AD WHERE DADadnr = " & nDADadnr & " AND DADstoreid = " & nDADstoreid
        cmdSELECT_DOK_AD = New OleDbCommand(strSQL, gCnn)

        rdr = cmdSELECT_DOK_AD.ExecuteReader
        ' HasRows is checked after the single Read, and only the first row is copied.
        rdr.Read()

        If rdr.HasRows Then

            RC_DOK_AD.DADadnr = CheckDBNull(rdr("DADadnr"), enumObjectType.trmLong)
            RC_DOK_AD.DADstoreid = CheckDBNull(rdr("DADstoreid"), enumObjectType.trmLong)
            RC_DOK_AD.DADloek = CheckDBNull(rdr("DADloek"), enumObjectType.StrType)
            RC_DOK_AD.DADaeda = CheckDBNull(rdr("DADaeda"), enumObjectType.trmDate)
            RC_DOK_AD.DADaeuser = CheckDBNull(rdr("DADaeuser"), enumObjectType.StrType)
            RC_DOK_AD.DADerda = CheckDBNull(rdr("DADerda"), enumObjectType.trmDate)
            RC_DOK_AD.DADeruser = CheckDBNull(rdr("DADeruser"), enumObjectType.StrType)
        Else
            RC_DOK_AD = Nothing
        End If

        rdr.Close()

        Return RC_DOK_AD

Err_Read_DOK_AD:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_AD")

        ' rdr is still Nothing if the failure came before ExecuteReader returned, hence the check
        ' before closing.
        If Not rdr Is Nothing AndAlso Not rdr.IsClosed Then
            rdr.Close()
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Turns each double quote in the three string fields into a single quote. Since only the
    ''' reference is copied, this alters the passed object itself, which is also returned.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOK_AD) As CALTEZO.DOK_AD

        With mDOK_AD
            .DADloek = Replace(.DADloek, """", "'")
            .DADaeuser = Replace(.DADaeuser, """", "'")
            .DADeruser = Replace(.DADeruser, """", "'")
        End With

        Return mDOK_AD

    End Function

End Class
