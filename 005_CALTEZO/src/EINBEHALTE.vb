' Holds one row of the EINBEHALTE table, with a property for each column, and reads, inserts,
' updates and deletes such rows through OLE DB commands on the shared connection gCnn, always
' selecting rows by EAKeavorlagenr. The write methods take the record as an untyped, late-bound
' argument rather than acting on Me, and run their commands through OleCommand, returning its
' result. Errors raised inside a method are shown in a message box and turned into False, or
' Nothing for Read. Update rereads the stored row first and passes its change stamp and the
' caller's to CheckAEDA, so the caller's EAKaeda must still hold the value it was read with.
' Insert and Update both normalize EAKloek and replace double quotes before binding.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class EINBEHALTE
    ''' <summary>
    ''' Key column used in the WHERE clause of every read, update and delete.
    ''' </summary>
    Private mEAKeavorlagenr As String
    Private mEAKbezeichnung As String
    Private mEAKtext As String
    Private mEAKsort As Long
    ''' <summary>
    ''' Insert and Update store "*" unchanged and turn any other value into a single space.
    ''' </summary>
    Private mEAKloek As String
    ''' <summary>
    ''' Change stamp, overwritten with Now on every insert and update.
    ''' </summary>
    Private mEAKaeda As DateTime
    Private mEAKaeuser As String
    ''' <summary>
    ''' Creation stamp, set to Now on insert and written back unchanged by Update.
    ''' </summary>
    Private mEAKerda As DateTime
    Private mEAKeruser As String

    Property EAKeavorlagenr As String
        Get
            Return mEAKeavorlagenr
        End Get
        Set(value As String)
            mEAKeavorlagenr = value
        End Set
    End Property

    Property EAKbezeichnung As String
        Get
            Return mEAKbezeichnung
        End Get
        Set(value As String)
            mEAKbezeichnung = value
        End Set
    End Property

    Property EAKtext As String
        Get
            Return mEAKtext
        End Get
        Set(value As String)
            mEAKtext = value
        End Set
    End Property

    Property EAKsort As Long
        Get
            Return mEAKsort
        End Get
        Set(value As Long)
            mEAKsort = value
        End Set
    End Property

    Property EAKloek As String
        Get
            Return mEAKloek
        End Get
        Set(value As String)
            mEAKloek = value
        End Set
    End Property

    Property EAKaeda As DateTime
        Get
            Return mEAKaeda
        End Get
        Set(value As DateTime)
            mEAKaeda = value
        End Set
    End Property

    Property EAKaeuser As String
        Get
            Return mEAKaeuser
        End Get
        Set(value As String)
            mEAKaeuser = value
        End Set
    End Property

    Property EAKerda As DateTime
        Get
            Return mEAKerda
        End Get
        Set(value As DateTime)
            mEAKerda = value
        End Set
    End Property

    Property EAKeruser As String
        Get
            Return mEAKeruser
        End Get
        Set(value As String)
            mEAKeruser = value
        End Set
    End Property

    ''' <summary>
    ''' Deletes every row whose key equals the record's EAKeavorlagenr and returns OleCommand's
    ''' result.
    ''' </summary>
    Function Delete_EINBEHALTE(ByVal mEINBEHALTE) As Boolean
        'Deletes a EINBEHALTE record

        On Error GoTo ErrorHandler

        'Delete record
        Dim cmdText As String = "DELETE FROM EINBEHALTE" & " WHERE EAKeavorlagenr = ?"
        Dim oleCom As New System.Data.OleDb.OleDbCommand(cmdText, gCnn)
        ' Concatenating with "" turns a Nothing key into a string instead of a null parameter.
        oleCom.Parameters.AddWithValue("@EAKeavorlagenr", "" & mEINBEHALTE.EAKeavorlagenr)
        If Not OleCommand(oleCom, "EINBEHALTE") Then
            Return False
        End If
        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_EINBEHALTE")
        Return False
    End Function

    Function Update_EINBEHALTE(ByVal mEINBEHALTE) As Boolean
        'Updates a EINBEHALTE record

        Dim mOldEINBEHALTE As New EINBEHALTE

        On Error GoTo ErrorHandler

        'Check for change
        mOldEINBEHALTE = mOldEINBEHALTE.Read_EINBEHALTE(mEINBEHALTE.EAKeavorlagenr)

        ' If no stored row exists, Read_EINBEHALTE returns Nothing, reading its field raises an
        ' error, and the handler returns False.
        If Not CheckAEDA(mOldEINBEHALTE.mEAKaeda, CDate(mEINBEHALTE.EAKaeda)) Then Return False
        ' For example "X" or "" becomes " ", while "*" is kept.
        If mEINBEHALTE.EAKloek <> "*" Then mEINBEHALTE.EAKloek = " "

        ' The record passed in is a class instance, so the quote replacement changes the caller's
        ' object; the returned reference is not used.
        Replace_Az(mEINBEHALTE)

        'Update record
        Dim cmdText As String = "UPDATE EINBEHALTE set EAKeavorlagenr = ?, " _
                & "EAKbezeichnung = ?, " _
                & "EAKtext = ?, " _
                & "EAKsort = ?, " _
                & "EAKloek = ?, " _
                & "EAKaeda = ?, " _
                & "EAKaeuser = ?, " _
                & "EAKerda = ?, " _
                & "EAKeruser = ? " _
                & " WHERE EAKeavorlagenr = ?"
        Dim oleCom As New System.Data.OleDb.OleDbCommand(cmdText, gCnn)
        ' OLE DB binds parameters by position, so they must follow the order of the ? marks; the
        ' key is bound first for the SET list and again last for the WHERE clause.
        oleCom.Parameters.AddWithValue("@EAKeavorlagenr_neu", "" & mEINBEHALTE.EAKeavorlagenr)
        oleCom.Parameters.AddWithValue("@EAKbezeichnung", "" & mEINBEHALTE.EAKbezeichnung)
        oleCom.Parameters.AddWithValue("@EAKtext", "" & mEINBEHALTE.EAKtext)
        oleCom.Parameters.AddWithValue("@EAKsort", CLng(mEINBEHALTE.EAKsort))
        oleCom.Parameters.AddWithValue("@EAKloek", "" & mEINBEHALTE.EAKloek)
        ' The change stamp and user come from the clock and gWinUser, not from the record.
        oleCom.Parameters.Add("@EAKaeda", System.Data.OleDb.OleDbType.Date).Value = Now
        oleCom.Parameters.AddWithValue("@EAKaeuser", "" & gWinUser)
        ' The creation stamp and user are carried over from the caller's record, so they survive
        ' the update.
        oleCom.Parameters.Add("@EAKerda", System.Data.OleDb.OleDbType.Date).Value = CDate(mEINBEHALTE.EAKerda)
        oleCom.Parameters.AddWithValue("@EAKeruser", "" & mEINBEHALTE.EAKeruser)
        oleCom.Parameters.AddWithValue("@EAKeavorlagenr", "" & mEINBEHALTE.EAKeavorlagenr)
        If Not OleCommand(oleCom, "EINBEHALTE") Then
            Return False
        End If
        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update EINBEHALTE")
        Return False
    End Function

    ''' <summary>
    ''' Adds a new row built from the record; creation and change data are filled in here.
    ''' </summary>
    Function Insert_EINBEHALTE(ByVal mEINBEHALTE) As Boolean
        'Inserts a EINBEHALTE record

        On Error GoTo ErrorHandler

        If mEINBEHALTE.EAKloek <> "*" Then mEINBEHALTE.EAKloek = " "

        Replace_Az(mEINBEHALTE)

        'Insert record
        Dim cmdText As String = "INSERT INTO EINBEHALTE (EAKeavorlagenr, EAKbezeichnung, EAKtext, EAKsort, EAKloek, EAKaeda, EAKaeuser, EAKerda, EAKeruser) " _
                & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Dim oleCom As New System.Data.OleDb.OleDbCommand(cmdText, gCnn)
        oleCom.Parameters.AddWithValue("@EAKeavorlagenr", "" & mEINBEHALTE.EAKeavorlagenr)
        oleCom.Parameters.AddWithValue("@EAKbezeichnung", "" & mEINBEHALTE.EAKbezeichnung)
        oleCom.Parameters.AddWithValue("@EAKtext", "" & mEINBEHALTE.EAKtext)
        oleCom.Parameters.AddWithValue("@EAKsort", CLng(mEINBEHALTE.EAKsort))
        oleCom.Parameters.AddWithValue("@EAKloek", "" & mEINBEHALTE.EAKloek)
        oleCom.Parameters.Add("@EAKaeda", System.Data.OleDb.OleDbType.Date).Value = Now
        oleCom.Parameters.AddWithValue("@EAKaeuser", "" & gWinUser)
        ' Both stamps get Now and both users gWinUser, ignoring whatever the record held.
        oleCom.Parameters.Add("@EAKerda", System.Data.OleDb.OleDbType.Date).Value = Now
        oleCom.Parameters.AddWithValue("@EAKeruser", "" & gWinUser)
        If Not OleCommand(oleCom, "EINBEHALTE") Then
            Return False
        End If
        Return True

ErrorHandler:
        ' DupKeyError inspects the error text so that an existing key gets its own message.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert EINBEHALTE")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert EINBEHALTE")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks up one row by key and copies it into a new instance; returns Nothing when there is no
    ''' match or an error occurs.
    ''' </summary>
    Function Read_EINBEHALTE(ByVal nEAKeavorlagenr As String) As EINBEHALTE
        'Reads data for EINBEHALTE struct and returns it

        Dim mEINBEHALTE As New EINBEHALTE

        On Error GoTo ErrorHandler

        'Read from db
        Dim cmdText As String = "SELECT * FROM EINBEHALTE WHERE EAKeavorlagenr = ?"
        Dim oleCom As New System.Data.OleDb.OleDbCommand(cmdText, gCnn)
        oleCom.Parameters.AddWithValue("@EAKeavorlagenr", nEAKeavorlagenr & "")
        Dim oleRead As System.Data.OleDb.OleDbDataReader = oleCom.ExecuteReader
        ' The result of Read is not checked; HasRows decides, and only the first matching row is
        ' copied.
        oleRead.Read()
        If oleRead.HasRows Then
            With oleRead
                ' CheckDBNull is given the expected type of each column before the value is
                ' assigned to the property.
                mEINBEHALTE.EAKeavorlagenr = CheckDBNull(oleRead("EAKeavorlagenr"), enumObjectType.StrType)
                mEINBEHALTE.EAKbezeichnung = CheckDBNull(oleRead("EAKbezeichnung"), enumObjectType.StrType)
                mEINBEHALTE.EAKtext = CheckDBNull(oleRead("EAKtext"), enumObjectType.StrType)
                mEINBEHALTE.EAKsort = CheckDBNull(oleRead("EAKsort"), enumObjectType.LngType)
                mEINBEHALTE.EAKloek = CheckDBNull(oleRead("EAKloek"), enumObjectType.StrType)
                mEINBEHALTE.EAKaeda = CheckDBNull(oleRead("EAKaeda"), enumObjectType.DatType)
                mEINBEHALTE.EAKaeuser = CheckDBNull(oleRead("EAKaeuser"), enumObjectType.StrType)
                mEINBEHALTE.EAKerda = CheckDBNull(oleRead("EAKerda"), enumObjectType.DatType)
                mEINBEHALTE.EAKeruser = CheckDBNull(oleRead("EAKeruser"), enumObjectType.StrType)
            End With
        Else
            ' Callers must test for Nothing, as Update does implicitly through its error handler.
            mEINBEHALTE = Nothing
        End If
        oleRead.Close()

        Return mEINBEHALTE

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_EINBEHALTE")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces each double quote with a single quote in the six string fields, so A"B is stored as
    ''' A'B; EAKsort and both dates are left untouched.
    ''' </summary>
    Private Function Replace_Az(ByVal mEINBEHALTE) As EINBEHALTE
        'Replace " by ' and return EINBEHALTEstruct

        mEINBEHALTE.EAKeavorlagenr = Replace(mEINBEHALTE.EAKeavorlagenr, Chr(34), "'")
        mEINBEHALTE.EAKbezeichnung = Replace(mEINBEHALTE.EAKbezeichnung, Chr(34), "'")
        mEINBEHALTE.EAKtext = Replace(mEINBEHALTE.EAKtext, Chr(34), "'")
        mEINBEHALTE.EAKloek = Replace(mEINBEHALTE.EAKloek, Chr(34), "'")
        mEINBEHALTE.EAKaeuser = Replace(mEINBEHALTE.EAKaeuser, Chr(34), "'")
        mEINBEHALTE.EAKeruser = Replace(mEINBEHALTE.EAKeruser, Chr(34), "'")

        Return mEINBEHALTE
    End Function
End Class
