' Maps rows of the SYLOCATION table to objects holding a number, a host name and a version, and
' writes them back. The delete, update and insert methods take a late-bound object and read its
' SLhnr, SLhostname and SLversion members, while the read method builds a new instance from one
' row. All four run on the shared connection gCnn, which must be open before any call. None of
' them throws: each failure shows a message box and returns False or Nothing.
Imports GCON

Public Class SYLOCATION
    Private mSLhnr As Long
    Private mSLhostname As String
    Private mSLversion As Long

    Public Function Delete_SYLOCATION(ByVal mSYLOCATION As Object) As Boolean
        Dim command As OleDb.OleDbCommand
        Dim sql As String

        On Error GoTo Err_System

        ' The key goes straight into the SQL text, so when no row matches nothing is deleted and
        ' the function still returns True.
        sql = "DELETE FROM SYLOCATION " & _
                "WHERE SLhnr = " & mSYLOCATION.SLhnr
        command = New OleDb.OleDbCommand(sql, gCnn)
        command.ExecuteNonQuery()

        Delete_SYLOCATION = True

        Exit Function

Err_System:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_SYLOCATION")
        Delete_SYLOCATION = False
        Exit Function
    End Function
    Public Function Update_SYLOCATION(ByVal mSYLOCATION As Object) As Boolean
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim objSYLOCATION As New SYLOCATION

        On Error GoTo Err_System

        ' OleDb binds the ? placeholders by position, not by the @ names, so the four AddWithValue
        ' calls below must stay in this order.
        sql = "UPDATE SYLOCATION set SLhnr = ?, " & _
                                           "SLhostname = ?, " & _
                                           "SLversion = ? " & _
                                       " " & _
                                       " WHERE SLhnr = ?"
        command = New OleDb.OleDbCommand(sql, gCnn)
        command.Parameters.AddWithValue("@SLhnr", mSYLOCATION.SLhnr)
        ' A Nothing host name is stored as an empty string rather than as a database null; the
        ' insert does the same.
        command.Parameters.AddWithValue("@SLhostname", If(mSYLOCATION.SLhostname, ""))
        command.Parameters.AddWithValue("@SLversion", mSYLOCATION.SLversion)
        ' The WHERE value is the same SLhnr that the SET writes, so this method cannot change a
        ' row's key, and an update that matches no row still returns True.
        command.Parameters.AddWithValue("@SLhnrWhere", mSYLOCATION.SLhnr)
        command.ExecuteNonQuery()

        Update_SYLOCATION = True

        Exit Function

Err_System:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYLOCATION")
        Update_SYLOCATION = False
        Exit Function
    End Function
    Public Function Insert_SYLOCATION(ByVal nSYLOCATION As Object) As Boolean
        Dim command As OleDb.OleDbCommand
        Dim sql As String

        On Error GoTo Err_System

        sql = "INSERT INTO SYLOCATION (SLhnr, SLhostname, SLversion) " & _
        "VALUES (?, ?, ?)"

        command = New OleDb.OleDbCommand(sql, gCnn)
        command.Parameters.AddWithValue("@SLhnr", nSYLOCATION.SLhnr)
        command.Parameters.AddWithValue("@SLhostname", If(nSYLOCATION.SLhostname, ""))
        command.Parameters.AddWithValue("@SLversion", nSYLOCATION.SLversion)
        command.ExecuteNonQuery()

        Insert_SYLOCATION = True

        Exit Function

Err_System:
        ' Error number 5 gets a duplicate-key message; any other number is shown with its own
        ' description.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert SYLOCATION")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert SYLOCATION")
        End If
        Insert_SYLOCATION = False
        Exit Function
    End Function
    Public Function Read_SYLOCATION(ByVal nSLhnr As Long) As SYLOCATION
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim sql As String
        Dim objSYLOCATION As New SYLOCATION

        On Error GoTo Err_System

        sql = "SELECT * FROM SYLOCATION WHERE SLhnr = " & nSLhnr
        command = New OleDb.OleDbCommand(sql, gCnn)
        reader = command.ExecuteReader()
        ' Only the first matching row is read, and HasRows then decides whether the object is
        ' filled or Nothing is returned; for example, an nSLhnr with no row gives Nothing.
        reader.Read()

        If reader.HasRows Then
            With objSYLOCATION
                .SLhnr = CheckDBNull(reader!SLhnr, enumObjectType.TypeLong)
                .SLhostname = CheckDBNull(reader!SLhostname, enumObjectType.TypeString)
                .SLversion = CheckDBNull(reader!SLversion, enumObjectType.TypeLong)
            End With
        Else
            objSYLOCATION = Nothing
        End If

        reader.Close()
        Read_SYLOCATION = objSYLOCATION

        Exit Function

Err_System:
        ' The reader may still be unassigned if the command failed before ExecuteReader returned,
        ' so it is checked before being closed.
        If Not reader Is Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_SYLOCATION")
        Read_SYLOCATION = Nothing
        Exit Function
    End Function
    Public Property SLhnr() As Long
        Get
            SLhnr = mSLhnr
        End Get
        Set(ByVal value As Long)
            mSLhnr = value
        End Set
    End Property
    Public Property SLhostname() As String
        Get
            SLhostname = mSLhostname
        End Get
        Set(ByVal value As String)
            mSLhostname = value
        End Set
    End Property
    Public Property SLversion() As Long
        Get
            SLversion = mSLversion
        End Get
        Set(ByVal value As Long)
            mSLversion = value
        End Set
    End Property

End Class
