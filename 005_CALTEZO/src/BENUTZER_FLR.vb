' Reads and writes single rows of the BENUTZER_FLR table, which pairs a USFbenutzer value with a
' USFfolder and a project number USFprojektnr. As with BENUTZER_AD, one instance is both the
' record and the object whose methods turn a record into positional OleDb commands. A row is
' identified by USFbenutzer together with USFfolder, so USFprojektnr is only payload. Every
' database method here runs on gCnn; Delete and Update go through OleCommand, while Insert and
' Read execute directly. Errors end in a message box and a False or Nothing result.
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class BENUTZER_FLR
    Private mUSFbenutzer As String
    Private mUSFprojektnr As Long
    Private mUSFfolder As String
    Private m_GRPbezeichnung As String
    ''' <summary>
    ''' _PJname and _PJkurzzeichen are filled only by the PROJEKT join in BENUTZER_FLRListe; no
    ''' method here writes them to the table.
    ''' </summary>
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Public Function Delete_BENUTZER_FLR(ByVal mBENUTZER_FLR As BENUTZER_FLR) As Boolean
        On Error GoTo L0
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        commandoSQL = "DELETE FROM BENUTZER_FLR" & " WHERE USFbenutzer = ?" & " AND USFfolder = ?"


        'execute delete command
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)
        ' Parameters are matched by position, so their order must follow the ? marks; Nothing
        ' strings are sent as empty strings.
        cmd.Parameters.AddWithValue("@USFbenutzer", If(mBENUTZER_FLR.USFbenutzer, ""))
        cmd.Parameters.AddWithValue("@USFfolder", If(mBENUTZER_FLR.USFfolder, ""))
        If OleCommand(cmd, "BENUTZER_FLR") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER_FLR")
        Return False
    End Function
    Public Function Update_BENUTZER_FLR(ByVal mBENUTZER_FLR As BENUTZER_FLR) As Boolean

        Dim aBENUTZER_FLR As New BENUTZER_FLR
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo L0
        ' "A" durch 2 Hochkommata ersetzen
        Replace_Az(mBENUTZER_FLR)

        commandoSQL = "UPDATE BENUTZER_FLR set" & _
        " USFbenutzer = ?," & _
        " USFprojektnr = ?," & _
        " USFfolder = ?" & _
        "  WHERE USFbenutzer = ?" & _
        " AND USFfolder = ?"

        ' execute update command
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)
        ' SET and WHERE get the same USFbenutzer and USFfolder, so the row keeps its key and only
        ' USFprojektnr can change. For example, a record (u, f, 7) sets the row u/f to project 7.
        cmd.Parameters.AddWithValue("@USFbenutzer", If(mBENUTZER_FLR.USFbenutzer, ""))
        cmd.Parameters.AddWithValue("@USFprojektnr", mBENUTZER_FLR.USFprojektnr)
        cmd.Parameters.AddWithValue("@USFfolder", If(mBENUTZER_FLR.USFfolder, ""))
        cmd.Parameters.AddWithValue("@WhereUSFbenutzer", If(mBENUTZER_FLR.USFbenutzer, ""))
        cmd.Parameters.AddWithValue("@WhereUSFfolder", If(mBENUTZER_FLR.USFfolder, ""))
        If OleCommand(cmd, "BENUTZER_FLR") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_FLR")
        Return False
    End Function
    Public Function Insert_BENUTZER_FLR(ByVal mBENUTZER_FLR As BENUTZER_FLR) As Boolean
        On Error GoTo L0
        ' "A" durch 2 Hochkommata ersetzen
        Replace_Az(mBENUTZER_FLR)

        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand

        commandoSQL = "INSERT INTO BENUTZER_FLR (USFbenutzer, USFprojektnr, USFfolder) VALUES (?, ?, ?)"
        'execute insert command
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)   '2008.08.08
        cmd.Parameters.AddWithValue("@USFbenutzer", If(mBENUTZER_FLR.USFbenutzer, ""))
        cmd.Parameters.AddWithValue("@USFprojektnr", mBENUTZER_FLR.USFprojektnr)
        cmd.Parameters.AddWithValue("@USFfolder", If(mBENUTZER_FLR.USFfolder, ""))
        cmd.ExecuteNonQuery()
        Return True
' If DupKeyError accepts the error description, the insert counts as success with no message; any
' other error is shown and gives False.
L0:    If DupKeyError(Err.Description) Then Return True
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_FLR")
        Return False
    End Function
    Public Function Read_BENUTZER_FLR(ByVal nUSFbenutzer As String, ByVal nUSFfolder As String) As BENUTZER_FLR
        Dim aBENUTZER_FLR As New BENUTZER_FLR
        On Error GoTo L0
        Dim commandoSQL As String
        Dim cmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader      'now read all table entries

        commandoSQL = "SELECT * FROM BENUTZER_FLR" & " WHERE USFbenutzer = ?" & " AND USFfolder = ?"
        cmd = New OleDb.OleDbCommand(commandoSQL, gCnn)   '2008.08.08
        cmd.Parameters.AddWithValue("@USFbenutzer", If(nUSFbenutzer, ""))
        cmd.Parameters.AddWithValue("@USFfolder", If(nUSFfolder, ""))
        myReader = cmd.ExecuteReader()

        ' Only the first row is read. No match gives Nothing, and so does an error after its
        ' message, so Nothing alone does not show which case happened.
        myReader.Read()
        If myReader.HasRows Then
            aBENUTZER_FLR.USFbenutzer = CheckDBNull(myReader.Item("USFbenutzer"), enumObjectType.StrType)
            aBENUTZER_FLR.USFprojektnr = CheckDBNull(myReader.Item("USFprojektnr"), enumObjectType.LngType)
            aBENUTZER_FLR.USFfolder = CheckDBNull(myReader.Item("USFfolder"), enumObjectType.StrType)
        Else
            aBENUTZER_FLR = Nothing
        End If
        myReader.Close()
        Return aBENUTZER_FLR
L0:
        ' A reader opened before the error is closed here, so the connection is not left holding
        ' an open reader.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_FLR")
        Return Nothing
    End Function
    ''' <summary>
    ''' Works late bound on an untyped parameter and changes that object in place; it returns the
    ''' same reference, which the callers ignore.
    ''' </summary>
    Private Function Replace_Az(ByVal mBENUTZER_FLR) As BENUTZER_FLR
        mBENUTZER_FLR.USFbenutzer = Replace(mBENUTZER_FLR.USFbenutzer, """", "'")
        mBENUTZER_FLR.USFfolder = Replace(mBENUTZER_FLR.USFfolder, """", "'")
        Replace_Az = mBENUTZER_FLR
    End Function
    Public Property USFbenutzer() As String
        Get
            USFbenutzer = mUSFbenutzer
        End Get
        Set(ByVal Value As String)
            mUSFbenutzer = Value
        End Set
    End Property
    Public Property USFprojektnr() As Long
        Get
            USFprojektnr = mUSFprojektnr
        End Get
        Set(ByVal Value As Long)
            mUSFprojektnr = Value
        End Set
    End Property
    Public Property USFfolder() As String
        Get
            USFfolder = mUSFfolder
        End Get
        Set(ByVal Value As String)
            mUSFfolder = Value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
End Class
