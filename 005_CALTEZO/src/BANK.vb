' Maps rows of the BANK table to objects and back through OleDb, with BLZblz as the key in every
' WHERE clause. An instance holds the seven string columns. Insert_BANK, Update_BANK, Delete_BANK
' and Read_BANK each build a positional-parameter command on the shared connection gCnn. Insert
' and Update first run the object through Replace_Az, which changes the caller's object in place.
' Each method catches its own errors with On Error, shows them in a message box and returns False
' or Nothing instead of throwing.
Imports GCON
Imports System.Data.OleDb

Public Class BANK

    ''' <summary>
    ''' Backing fields for the properties below, one per BANK column, all kept as strings.
    ''' </summary>
    Private mBLZblz As String
    Private mBLZBIC As String
    Private mBLZname1 As String
    Private mBLZname2 As String
    Private mBLZland As String
    Private mBLZplz As String
    Private mBLZort As String

    ''' <summary>
    ''' Deletes the row whose BLZblz equals the given object's key. Unlike insert and update, the
    ''' key is not passed through Replace_Az first. It returns False either when OleCommand reports
    ''' failure or when a runtime error reaches the handler.
    ''' </summary>
    Public Function Delete_BANK(mBANK As BANK) As Boolean
        On Error GoTo Fehler_Delete_BANK
        Dim mOLECmd As OleDbCommand
        Dim mSQL As String

        mSQL = "DELETE FROM BANK WHERE BLZblz = ?"

        mOLECmd = New OleDbCommand(mSQL, gCnn)
        ' Appending "" turns a Nothing property into an empty string, so the parameter always has
        ' a value.
        mOLECmd.Parameters.AddWithValue("@BLZblz", mBANK.BLZblz & "")
        If Not OleCommand(mOLECmd, "BANK") Then Return False

        Return True

Fehler_Delete_BANK:
        MsgBox((Err.Number & " " & Err.Description), MsgBoxStyle.Critical, "Fehler in Delete_BANK")
        Return False
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the property calls on it are late-bound.
    ''' </summary>
    Public Function Update_BANK(mBANK) As Boolean
        Dim mSQL As String
        Dim mOLECmd As OleDbCommand
        Dim mTemp As New BANK
        On Error GoTo Fehler_Update_BANK

        'Bildschirmeingaben auf Gültigkeit prüfen

        Replace_Az(mBANK)

        ' OleDb matches ? placeholders by position, not by name, so the eight parameters below
        ' must stay in this order.
        mSQL = "UPDATE BANK set " _
        & "BLZblz = ?, " _
        & "BLZBIC = ?, " _
        & "BLZname1 = ?, " _
        & "BLZname2 = ?, " _
        & "BLZland = ?, " _
        & "BLZplz = ?, " _
        & "BLZort = ? " _
        & " WHERE BLZblz = ?"

        mOLECmd = New OleDbCommand(mSQL, gCnn)
        mOLECmd.Parameters.AddWithValue("@BLZblz", mBANK.BLZblz & "")
        mOLECmd.Parameters.AddWithValue("@BLZBIC", mBANK.BLZBIC & "")
        mOLECmd.Parameters.AddWithValue("@BLZname1", mBANK.BLZname1 & "")
        mOLECmd.Parameters.AddWithValue("@BLZname2", mBANK.BLZname2 & "")
        mOLECmd.Parameters.AddWithValue("@BLZland", mBANK.BLZland & "")
        mOLECmd.Parameters.AddWithValue("@BLZplz", mBANK.BLZplz & "")
        mOLECmd.Parameters.AddWithValue("@BLZort", mBANK.BLZort & "")
        ' The WHERE value is the same BLZblz that is written in SET. The matched row is therefore
        ' the one whose key already equals that value, and its key stays unchanged.
        mOLECmd.Parameters.AddWithValue("@BLZblzWhere", mBANK.BLZblz & "")

        If Not OleCommand(mOLECmd, "BANK") Then Return False
        Return True

Fehler_Update_BANK:
        MsgBox((Err.Number & " " & Err.Description), MsgBoxStyle.Critical, "Fehler in Update BANK")
        Return False
    End Function

    ''' <summary>
    ''' Quotes are replaced before the values are bound. The parameter order must follow the column
    ''' list in the INSERT.
    ''' </summary>
    Public Function Insert_BANK(mBANK) As Boolean
        On Error GoTo Fehler_Insert_BANK
        'Bildschirmeingaben auf Gültigkeit prüfen
        Replace_Az(mBANK)

        Dim mSQL As String = "INSERT INTO BANK (BLZblz, BLZBIC, BLZname1, BLZname2, BLZland, BLZplz, BLZort) VALUES (" _
        & "?, " _
        & "?, " _
        & "?, " _
        & "?, " _
        & "?, " _
        & "?, " _
        & "?)"

        Dim mOLECmd = New OleDbCommand(mSQL, gCnn)
        mOLECmd.Parameters.AddWithValue("@BLZblz", mBANK.BLZblz & "")
        mOLECmd.Parameters.AddWithValue("@BLZBIC", mBANK.BLZBIC & "")
        mOLECmd.Parameters.AddWithValue("@BLZname1", mBANK.BLZname1 & "")
        mOLECmd.Parameters.AddWithValue("@BLZname2", mBANK.BLZname2 & "")
        mOLECmd.Parameters.AddWithValue("@BLZland", mBANK.BLZland & "")
        mOLECmd.Parameters.AddWithValue("@BLZplz", mBANK.BLZplz & "")
        mOLECmd.Parameters.AddWithValue("@BLZort", mBANK.BLZort & "")

        If Not OleCommand(mOLECmd, "BANK") Then Return False
        Return True

Fehler_Insert_BANK:
        ' DupKeyError inspects the error text so that a duplicate BLZblz gets its own message
        ' instead of the raw error number.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert BANK")
            Return False
        Else
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BANK")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a new BANK filled from the first matching row, or Nothing when no row matches or an
    ''' error occurs.
    ''' </summary>
    Public Function Read_BANK(nBLZblz As String) As BANK
        Dim mOLECmd As OleDbCommand
        Dim mOleReader As OleDbDataReader
        Dim mSQL As String
        Dim mTemp As New BANK
        On Error GoTo Fehler_Read_Bank

        mSQL = "SELECT * FROM BANK WHERE BLZblz = ?"
        mOLECmd = New OleDbCommand(mSQL, gCnn)
        mOLECmd.Parameters.AddWithValue("@BLZblz", nBLZblz & "")
        mOleReader = mOLECmd.ExecuteReader
        ' HasRows is tested after Read. With no match, Read returns False and HasRows is False,
        ' which leads to the Nothing branch.
        mOleReader.Read()
        If mOleReader.HasRows Then
            ' CheckDBNull converts each column value for the string properties, so database nulls
            ' do not reach the setters as DBNull.
            mTemp.BLZblz = CheckDBNull(mOleReader("BLZblz"), enumObjectType.[String])
            mTemp.BLZBIC = CheckDBNull(mOleReader("BLZBIC"), enumObjectType.[String])
            mTemp.BLZname1 = CheckDBNull(mOleReader("BLZname1"), enumObjectType.[String])
            mTemp.BLZname2 = CheckDBNull(mOleReader("BLZname2"), enumObjectType.[String])
            mTemp.BLZland = CheckDBNull(mOleReader("BLZland"), enumObjectType.[String])
            mTemp.BLZplz = CheckDBNull(mOleReader("BLZplz"), enumObjectType.[String])
            mTemp.BLZort = CheckDBNull(mOleReader("BLZort"), enumObjectType.[String])
        Else
            mTemp = Nothing
        End If
        mOleReader.Close()
        Return mTemp

Fehler_Read_Bank:
        MsgBox((Err.Number & " " & Err.Description), MsgBoxStyle.Critical, "Fehler in Read_BANK")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in all seven fields, for example a name
    ''' 'A"B' becomes "A'B". The object is modified in place, and it is also returned.
    ''' </summary>
    Private Function Replace_Az(mBANK) As BANK
        mBANK.BLZblz = Replace(mBANK.BLZblz, """", "'")
        mBANK.BLZBIC = Replace(mBANK.BLZBIC, """", "'")
        mBANK.BLZname1 = Replace(mBANK.BLZname1, """", "'")
        mBANK.BLZname2 = Replace(mBANK.BLZname2, """", "'")
        mBANK.BLZland = Replace(mBANK.BLZland, """", "'")
        mBANK.BLZplz = Replace(mBANK.BLZplz, """", "'")
        mBANK.BLZort = Replace(mBANK.BLZort, """", "'")
        Return mBANK
    End Function

    Public Property BLZblz As String
        Get
            Return mBLZblz
        End Get
        Set(value As String)
            mBLZblz = value
        End Set
    End Property

    Public Property BLZBIC As String
        Get
            Return mBLZBIC
        End Get
        Set(value As String)
            mBLZBIC = value
        End Set
    End Property

    Public Property BLZname1 As String
        Get
            Return mBLZname1
        End Get
        Set(value As String)
            mBLZname1 = value
        End Set
    End Property

    Public Property BLZname2 As String
        Get
            Return mBLZname2
        End Get
        Set(value As String)
            mBLZname2 = value
        End Set
    End Property

    Public Property BLZland As String
        Get
            Return mBLZland
        End Get
        Set(value As String)
            mBLZland = value
        End Set
    End Property

    Public Property BLZplz As String
        Get
            Return mBLZplz
        End Get
        Set(value As String)
            mBLZplz = value
        End Set
    End Property

    Public Property BLZort As String
        Get
            Return mBLZort
        End Get
        Set(value As String)
            mBLZort = value
        End Set
    End Property

    ''' <summary>
    ''' Shared lookup of BLZname1 by key, without building a BANK object.
    ''' </summary>
    Public Shared Function GetF_BLZname1(nBLZblz As String) As String
        On Error GoTo Fehler_Get_BLZname1
        Dim mOLECmd As OleDbCommand
        Dim mOleReader As OleDbDataReader
        Dim mSQL As String

        mSQL = "Select * from BANK WHERE BLZblz = ?;"
        mOLECmd = New OleDbCommand(mSQL, gCnn)
        mOLECmd.Parameters.AddWithValue("@BLZblz", nBLZblz & "")
        mOleReader = mOLECmd.ExecuteReader()
        ' The loop body returns on its first pass, so only the first matching row is read.
        While mOleReader.Read
            Dim mTemp As String
            ' CStr on a DBNull value raises a cast error, which jumps to the handler and yields
            ' Nothing.
            mTemp = CStr(mOleReader("BLZname1"))
            mOleReader.Close()
            Return mTemp
        End While
        mOleReader.Close()
        ' When no row matches, this returns the never-assigned implicit function variable, which
        ' is Nothing.
        Return GetF_BLZname1

Fehler_Get_BLZname1:
        ' The reader may still be open if the error occurred after ExecuteReader, so it is closed
        ' here before the message is shown.
        If mOleReader IsNot Nothing AndAlso Not mOleReader.IsClosed Then mOleReader.Close()
        MsgBox((Err.Number & " " & Err.Description), MsgBoxStyle.Critical, "Fehler in Get_BLZname1")
        Return Nothing
    End Function
End Class
