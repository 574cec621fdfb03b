' Loads SYLOCATION rows into an in-memory SortedList and returns entries from it by key.
' Load_SYLOCATION_Liste must run before Get_SYLOCATION or Count_SYLOCATION return anything, and
' each load replaces the previous contents.
Imports GCON

Public Class SYLOCATIONListe
    Dim lstSYLOCATION As SortedList
    Sub New()
        lstSYLOCATION = New SortedList
    End Sub
    Public Sub Load_SYLOCATION_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim intZ As Long = 0
        Dim objSYLOCATION As New SYLOCATION
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim sql As String

        ' The list is cleared before the error handler is set, so a failed load leaves only the
        ' rows read before the failure.
        lstSYLOCATION.Clear()
        On Error GoTo Err_System

        ' gSQLlimit goes between SELECT and *, for example a TOP clause, and gSQLwhere follows the
        ' table name; either may be empty.
        sql = "SELECT " & gSQLlimit & " * FROM SYLOCATION " & gSQLwhere
        command = New OleDb.OleDbCommand(sql, gCnn)
        reader = command.ExecuteReader()

        While reader.Read()
            intZ += 1

            objSYLOCATION = New SYLOCATION
            With objSYLOCATION
                .SLhnr = CheckDBNull(reader!SLhnr, enumObjectType.TypeLong)
                .SLhostname = CheckDBNull(reader!SLhostname, enumObjectType.TypeString)
                .SLversion = CheckDBNull(reader!SLversion, enumObjectType.TypeLong)

            End With
            ' Keys are the load position rather than SLhnr, so three rows read in order get keys
            ' 1, 2 and 3.
            lstSYLOCATION.Add(intZ, objSYLOCATION)
        End While
        reader.Close()

        Exit Sub

Err_System:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_SYLOCATION")
        If Not reader Is Nothing AndAlso Not reader.IsClosed Then reader.Close()
        Exit Sub
    End Sub
    Public Function Get_SYLOCATION(ByVal mSLhnr As Long) As SYLOCATION
        Dim objSYLOCATION As SYLOCATION

        Try
            ' The passed value is used as a list key, so it matches a load position; a lookup that
            ' fails yields Nothing.
            objSYLOCATION = lstSYLOCATION(mSLhnr)
        Catch
            objSYLOCATION = Nothing
        End Try

        Return objSYLOCATION
    End Function
    Public Property Count_SYLOCATION() As Long
        Get
            Count_SYLOCATION = lstSYLOCATION.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class
