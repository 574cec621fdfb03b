' Holds one row of the PGMUPDATE table as plain string properties and offers the database calls
' that work on that table. Two update methods write a version string into the row whose UPDfile is
' 'VERSION' and UPDart is 'V', an insert method writes every column from a filled-in instance, and
' a read method loads the version row back into a new instance. The updates and the insert run on
' the shared connection gCnn, while the read uses a connection the caller passes in. Each method
' reports errors in a message box instead of throwing, and returns False or Nothing.
Imports GCON
Imports System.Data.OleDb

Public Class PGMUPDATE

    '--- Klassenvariablen (Eigenschaften)
    Private mUPDart As String
    ''' <summary>
    ''' Backing fields for the properties below, one per PGMUPDATE column in the same order as the
    ''' INSERT column list; a field stays Nothing until it is set.
    ''' </summary>
    Private mUPDversion As String
    Private mUPDfile As String
    Private mUPDaction As String
    Private mUPDcode As String
    Private mUPDfield1 As String
    Private mUPDindex As String
    Private mUPDfield2 As String
    Private mUPDfield3 As String
    Private mUPDfield4 As String
    Private mUPDfield5 As String
    Private mUPDfield6 As String
    Private mUPDmemo As String
    '--- Ende Klassenvariablen

    '--- Funktionen und Prozeduren
    Public Function Update_PGMUPDATE_Version_DB(mVersion As String) As Boolean
        '--- Lokale Variablen
        Dim oleCmd As OleDbCommand
        Dim sSQL As String
        Dim rPGMUPDATE As New PGMUPDATE

        On Error GoTo Fehlerbehandlung
        ' OleDb binds "?" placeholders by position, not by name, so the two AddWithValue calls
        ' below must stay in the order of the SET clause.
        sSQL = "UPDATE PGMUPDATE set UPDversion = ?, UPDfield1 = ? WHERE UPDfile = 'VERSION' and UPDart = 'V'"
        oleCmd = New OleDbCommand(sSQL, gCnn)
        oleCmd.Parameters.AddWithValue("?", mVersion)
        oleCmd.Parameters.AddWithValue("?", mVersion)
        If Not OleCommand(oleCmd, "PGMUPDATE") Then Return False
        Return True
        '--- Ende Anweisungen

Fehlerbehandlung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update PGMUPDATE")
        Return False
    End Function

    ''' <summary>
    ''' Same as Update_PGMUPDATE_Version_DB but changes only UPDversion and leaves UPDfield1
    ''' untouched.
    ''' </summary>
    Public Function Update_PGMUPDATE_Version(mVersion As String) As Boolean
        '--- Lokale Variablen
        Dim oleCmd As OleDbCommand
        Dim sSQL As String
        Dim rPGMUPDATE As New PGMUPDATE

        On Error GoTo Fehlerbehandlung
        sSQL = "UPDATE PGMUPDATE set UPDversion = ? WHERE UPDfile = 'VERSION' and UPDart = 'V'"
        oleCmd = New OleDbCommand(sSQL, gCnn)
        oleCmd.Parameters.AddWithValue("?", mVersion)
        If Not OleCommand(oleCmd, "PGMUPDATE") Then Return False
        Return True
        '--- Ende Anweisungen

Fehlerbehandlung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update PGMUPDATE")
        Return False
    End Function

    ''' <summary>
    ''' The parameter has no declared type, so the property reads below are late-bound by name; any
    ''' object passed in must expose all thirteen properties or the call fails into the error
    ''' handler.
    ''' </summary>
    Public Function Insert_PGMUPDATE(mPGMUPDATE) As Boolean
        On Error GoTo Fehlerbehandlung
        '--- Lokale Variablen
        Dim oleCmd As OleDbCommand
        Dim sSQL As String = "INSERT INTO PGMUPDATE (UPDart, UPDversion, UPDfile, UPDaction, UPDcode, UPDfield1, UPDindex, UPDfield2, UPDfield3, UPDfield4, UPDfield5, UPDfield6, UPDmemo) " & _
               "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        oleCmd = New OleDbCommand(sSQL, gCnn)
        ' Concatenating with "" turns a property left at Nothing into an empty string, so unset
        ' properties are inserted as empty strings rather than nulls; the thirteen values must
        ' follow the order of the column list above.
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDart & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDversion & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfile & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDaction & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDcode & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield1 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDindex & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield2 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield3 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield4 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield5 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDfield6 & "")
        oleCmd.Parameters.AddWithValue("?", mPGMUPDATE.UPDmemo & "")
        If Not OleCommand(oleCmd, "PGMUPDATE") Then Return False
        Return True
        '--- Ende Anweisungen

Fehlerbehandlung:
        ' A duplicate-key failure gets its own German message ("record with this key already
        ' exists"); any other error shows its number and description. Both paths return False.
        If DupKeyError(Err().Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PGMUPDATE")
            Return False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, MsgBoxStyle.Critical, "Fehler in Insert PGMUPDATE")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the version row through the given connection and returns a new instance, with empty
    ''' strings when no row matches and Nothing when an error occurs, so callers must check for
    ''' Nothing before reading properties.
    ''' </summary>
    Public Function Read_PGMUPDATE_Version(nConnection As OleDbConnection) As PGMUPDATE
        '--- Lokale Variablen
        Dim oleCmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim sSQL As String
        Dim rPGMUPDATE As New PGMUPDATE

        On Error GoTo Fehlerbehandlung
        ' Unlike the two update methods, this query also requires UPDcode = 'V', so a version row
        ' with a different UPDcode is updated but not read back.
        sSQL = "SELECT * FROM PGMUPDATE WHERE UPDart = 'V' AND UPDfile = 'VERSION' AND UPDcode = 'V'"
        oleCmd = New OleDbCommand(sSQL, nConnection)
        dr = oleCmd.ExecuteReader
        ' Only the first matching row is used; any further rows with the same keys are ignored.
        dr.Read()
        If dr.HasRows Then
            ' Only UPDversion and UPDfield1 to UPDfield5 are filled; UPDart, UPDfile, UPDaction,
            ' UPDcode, UPDindex, UPDfield6 and UPDmemo stay Nothing in the returned instance.
            rPGMUPDATE.UPDversion = CheckDBNull(dr.Item("UPDversion"), enumObjectType.StrType)
            rPGMUPDATE.UPDfield1 = CheckDBNull(dr.Item("UPDfield1"), enumObjectType.StrType)
            rPGMUPDATE.UPDfield2 = CheckDBNull(dr.Item("UPDfield2"), enumObjectType.StrType)
            rPGMUPDATE.UPDfield3 = CheckDBNull(dr.Item("UPDfield3"), enumObjectType.StrType)
            rPGMUPDATE.UPDfield4 = CheckDBNull(dr.Item("UPDfield4"), enumObjectType.StrType)
            rPGMUPDATE.UPDfield5 = CheckDBNull(dr.Item("UPDfield5"), enumObjectType.StrType)
        Else
            rPGMUPDATE.UPDversion = ""
            rPGMUPDATE.UPDfield1 = ""
            rPGMUPDATE.UPDfield2 = ""
            rPGMUPDATE.UPDfield3 = ""
            rPGMUPDATE.UPDfield4 = ""
            rPGMUPDATE.UPDfield5 = ""
        End If
        dr.Close()
        Return rPGMUPDATE
        '--- Ende Anweisungen

Fehlerbehandlung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Read_PGMUPDATE_Version")
        Return Nothing
    End Function
    '--- Ende Funktionen und Prozeduren


    '------------------------------------------------------

    Public Property UPDart() As String
        Get
            Return mUPDart
        End Get
        Set(Value As String)
            mUPDart = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other properties, this getter and setter pass the value straight through to the
    ''' backing field with no checks or trimming.
    ''' </summary>
    Public Property UPDversion() As String
        Get
            Return mUPDversion
        End Get
        Set(Value As String)
            mUPDversion = Value
        End Set
    End Property

    Public Property UPDfile() As String
        Get
            Return mUPDfile
        End Get
        Set(Value As String)
            mUPDfile = Value
        End Set
    End Property

    Public Property UPDaction() As String
        Get
            Return mUPDaction
        End Get
        Set(Value As String)
            mUPDaction = Value
        End Set
    End Property

    Public Property UPDcode() As String
        Get
            Return mUPDcode
        End Get
        Set(Value As String)
            mUPDcode = Value
        End Set
    End Property

    Public Property UPDfield1() As String
        Get
            Return mUPDfield1
        End Get
        Set(Value As String)
            mUPDfield1 = Value
        End Set
    End Property

    Public Property UPDindex() As String
        Get
            Return mUPDindex
        End Get
        Set(Value As String)
            mUPDindex = Value
        End Set
    End Property

    Public Property UPDfield2() As String
        Get
            Return mUPDfield2
        End Get
        Set(Value As String)
            mUPDfield2 = Value
        End Set
    End Property

    Public Property UPDfield3() As String
        Get
            Return mUPDfield3
        End Get
        Set(Value As String)
            mUPDfield3 = Value
        End Set
    End Property

    Public Property UPDfield4() As String
        Get
            Return mUPDfield4
        End Get
        Set(Value As String)
            mUPDfield4 = Value
        End Set
    End Property

    Public Property UPDfield5() As String
        Get
            Return mUPDfield5
        End Get
        Set(Value As String)
            mUPDfield5 = Value
        End Set
    End Property

    Public Property UPDfield6() As String
        Get
            Return mUPDfield6
        End Get
        Set(Value As String)
            mUPDfield6 = Value
        End Set
    End Property

    ''' <summary>
    ''' UPDmemo is written by Insert_PGMUPDATE but is never loaded by Read_PGMUPDATE_Version.
    ''' </summary>
    Public Property UPDmemo() As String
        Get
            Return mUPDmemo
        End Get
        Set(Value As String)
            mUPDmemo = Value
        End Set
    End Property

End Class
