' Reads and writes single rows of the BENUTZER_AD table, each of which links a USAbenutzer value
' to an address number USAadnr and holds a USAmanuell text. One instance is both the data record,
' through its properties, and the object whose methods take such a record and build positional
' OleDb commands from it. A row is identified by the pair USAbenutzer and USAadnr. Delete and
' Update run on gCnn through OleCommand, while Insert and Read execute directly on a connection
' passed by the caller. Errors end in a message box and a False or Nothing result.
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class BENUTZER_AD
    Private mUSAbenutzer As String
    Private mUSAadnr As Long
    Private mUSAmanuell As String
    ''' <summary>
    ''' _ADsube is filled only by BENUTZER_ADListe from the joined ADRESSE table; none of the
    ''' methods here read or write it.
    ''' </summary>
    Private m_ADsube As String
    Public Function Delete_BENUTZER_AD(ByVal mBENUTZER_AD As BENUTZER_AD) As Boolean
        On Error GoTo L0
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        commandoSQL = "DELETE FROM BENUTZER_AD" & " WHERE USAbenutzer = ?" & " AND USAadnr = ?"


        'execute delete command
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)
        ' OleDb matches parameters by position, not by name, so they must be added in the order of
        ' the ? marks; a Nothing user is sent as an empty string.
        cmd.Parameters.AddWithValue("@USAbenutzer", If(mBENUTZER_AD.USAbenutzer, ""))
        cmd.Parameters.AddWithValue("@USAadnr", mBENUTZER_AD.USAadnr)
        ' Returns False when OleCommand reports failure; only an exception raised inside this
        ' method reaches the message box at L0.
        If OleCommand(cmd, "BENUTZER_AD") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER_AD")
        Return False
    End Function
    Public Function Update_BENUTZER_AD(ByVal mBENUTZER_AD As BENUTZER_AD) As Boolean

        Dim aBENUTZER_AD As New BENUTZER_AD
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo L0
        ' "A" durch 2 Hochkommata ersetzen
        Replace_Az(mBENUTZER_AD)

        commandoSQL = "UPDATE BENUTZER_AD set" & _
        " USAbenutzer = ?," & _
        " USAadnr = ?," & _
        " USAmanuell = ?" & _
        "  WHERE USAbenutzer = ?" & _
        " AND USAadnr = ?"

        ' execute update command
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)
        ' SET and WHERE get the same USAbenutzer and USAadnr, so the row is found by those values
        ' and keeps them; in effect only USAmanuell changes.
        cmd.Parameters.AddWithValue("@USAbenutzer", If(mBENUTZER_AD.USAbenutzer, ""))
        cmd.Parameters.AddWithValue("@USAadnr", mBENUTZER_AD.USAadnr)
        cmd.Parameters.AddWithValue("@USAmanuell", If(mBENUTZER_AD.USAmanuell, ""))
        cmd.Parameters.AddWithValue("@WhereUSAbenutzer", If(mBENUTZER_AD.USAbenutzer, ""))
        cmd.Parameters.AddWithValue("@WhereUSAadnr", mBENUTZER_AD.USAadnr)
        If OleCommand(cmd, "BENUTZER_AD") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_AD")
        Return False
    End Function
    Public Function Insert_BENUTZER_AD(ByVal mBENUTZER_AD As BENUTZER_AD, ByVal nCnnThread As OleDb.OleDbConnection) As Boolean
        On Error GoTo L0
        ' "A" durch 2 Hochkommata ersetzen
        Replace_Az(mBENUTZER_AD)

        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        commandoSQL = "INSERT INTO BENUTZER_AD (USAbenutzer, USAadnr, USAmanuell) VALUES (?, ?, ?)"
        'execute insert command
        cmd = New OleDb.OleDbCommand(commandoSQL, nCnnThread)   '2008.08.08
        cmd.Parameters.AddWithValue("@USAbenutzer", If(mBENUTZER_AD.USAbenutzer, ""))
        cmd.Parameters.AddWithValue("@USAadnr", mBENUTZER_AD.USAadnr)
        cmd.Parameters.AddWithValue("@USAmanuell", If(mBENUTZER_AD.USAmanuell, ""))
        ' Unlike Delete and Update, this runs the command directly on the caller's connection
        ' without OleCommand.
        cmd.ExecuteNonQuery()
        Return True
' If DupKeyError accepts the error description, the insert reports success with no message; any
' other error shows its number and text and returns False.
L0:    If DupKeyError(Err.Description) Then Return True
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_AD")
        Return False
    End Function
    Public Function Read_BENUTZER_AD(ByVal nUSAbenutzer As String, ByVal nUSAadnr As Long, ByVal nCnnThread As OleDb.OleDbConnection) As BENUTZER_AD
        Dim aBENUTZER_AD As New BENUTZER_AD
        On Error GoTo L0
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader      'now read all table entries

        commandoSQL = "SELECT * FROM BENUTZER_AD" & " WHERE USAbenutzer = ?" & " AND USAadnr = ?"
        cmd = New OleDb.OleDbCommand(commandoSQL, nCnnThread)   '2008.08.08
        cmd.Parameters.AddWithValue("@USAbenutzer", If(nUSAbenutzer, ""))
        cmd.Parameters.AddWithValue("@USAadnr", nUSAadnr)
        myReader = cmd.ExecuteReader()

        ' Only the first matching row is used. With no match HasRows is False and the result is
        ' Nothing, the same value returned after an error, so Nothing alone does not tell the two
        ' cases apart.
        myReader.Read()
        If myReader.HasRows Then
            aBENUTZER_AD.USAbenutzer = CheckDBNull(myReader.Item("USAbenutzer"), enumObjectType.StrType)
            aBENUTZER_AD.USAadnr = CheckDBNull(myReader.Item("USAadnr"), enumObjectType.LngType)
            aBENUTZER_AD.USAmanuell = CheckDBNull(myReader.Item("USAmanuell"), enumObjectType.StrType)
        Else
            aBENUTZER_AD = Nothing
        End If
        myReader.Close()
        Return aBENUTZER_AD
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_AD")
        Return Nothing
    End Function
    ''' <summary>
    ''' The parameter is untyped, so the USAbenutzer access is late bound, and the object is changed
    ''' in place rather than copied.
    ''' </summary>
    Private Function Replace_Az(ByVal mBENUTZER_AD) As BENUTZER_AD
        mBENUTZER_AD.USAbenutzer = Replace(mBENUTZER_AD.USAbenutzer, """", "'")
        Replace_Az = mBENUTZER_AD
    End Function
    Public Property USAbenutzer() As String
        Get
            USAbenutzer = mUSAbenutzer
        End Get
        Set(ByVal Value As String)
            mUSAbenutzer = Value
        End Set
    End Property
    Public Property USAadnr() As Long
        Get
            USAadnr = mUSAadnr
        End Get
        Set(ByVal Value As Long)
            mUSAadnr = Value
        End Set
    End Property
    Public Property USAmanuell() As String
        Get
            USAmanuell = mUSAmanuell
        End Get
        Set(ByVal Value As String)
            mUSAmanuell = Value
        End Set
    End Property
    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property
End Class
