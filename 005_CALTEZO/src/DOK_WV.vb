' Maps rows of the DOK_WV table, keyed by DWVwvnr plus DWVstoreid, to instances of this class and
' runs delete, update, insert and single-row reads over the shared connection gCnn. Writes go
' through OleCommand; every failure is caught by an On Error handler that shows a message box and
' returns False or Nothing. Update first calls Read_DOK_WV and CheckAEDA to compare the stored
' change timestamp with the caller's, so a stale copy is not written. Insert and update both
' normalise the delete flag and run Replace_Az before binding parameters.
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_WV

    ''' <summary>
    ''' The argument is late-bound, so any object exposing DWVwvnr and DWVstoreid works. When the
    ''' handler runs, Exit Function returns the Boolean default, False.
    ''' </summary>
    Public Function Delete_DOK_WV(mDOK_WV As Object) As Boolean
        On Error GoTo Err_Handler

        Dim SQL As String
        Dim Cmd As OleDbCommand

        ' OleDb binds "?" placeholders by position, not by the parameter names, so the order of
        ' the Add calls must match the order of the placeholders.
        SQL = "DELETE FROM DOK_WV " &
            "WHERE DWVwvnr = ?" &
            " AND DWVstoreid = ?"
        Cmd = New OleDbCommand(SQL, gCnn)
        Cmd.Parameters.AddWithValue("@DWVwvnr", mDOK_WV.DWVwvnr)
        Cmd.Parameters.AddWithValue("@DWVstoreid", mDOK_WV.DWVstoreid)
        If OleCommand(Cmd, "DOK_WV") = False Then Return False
        Return True

Err_Handler:
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Delete_DOK_WV")
        Exit Function
    End Function

    Public Function Update_DOK_WV(mDOK_WV As Object) As Boolean
        Dim SQL As String
        Dim Cmd As OleDbCommand
        Dim oDOK_WV As New DOK_WV
        On Error GoTo Err_Handler

        ' If no row matches, Read_DOK_WV returns Nothing, and reading mDWVaeda on it raises an
        ' error that jumps to the handler, so the update ends with False.
        oDOK_WV = oDOK_WV.Read_DOK_WV(mDOK_WV.DWVwvnr, mDOK_WV.DWVstoreid)
        If CheckAEDA(oDOK_WV.mDWVaeda, mDOK_WV.DWVaeda) = False Then Return False
        ' Any flag other than "*" is stored as a single space. For example, "" or "x" become " ",
        ' and "*" is kept.
        If mDOK_WV.DWVloek <> "*" Then mDOK_WV.DWVloek = " "
        Replace_Az(mDOK_WV)

        ' The key columns appear both in SET and in WHERE, so the key is bound twice: first as the
        ' new values and last as the filter.
        SQL = "UPDATE DOK_WV set DWVwvnr = ?, " &
        "DWVstoreid = ?, " &
        "DWVloek = ?, " &
        "DWVaeda = ?, " &
        "DWVaeuser = ?, " &
        "DWVerda = ?, " &
        "DWVeruser = ? " &
        " WHERE DWVwvnr = ?" &
        " AND DWVstoreid = ?"
        Cmd = New OleDbCommand(SQL, gCnn)
        Cmd.Parameters.AddWithValue("@DWVwvnr", mDOK_WV.DWVwvnr)
        Cmd.Parameters.AddWithValue("@DWVstoreid", mDOK_WV.DWVstoreid)
        ' Prefixing "" turns a Nothing value into an empty string before binding.
        Cmd.Parameters.AddWithValue("@DWVloek", "" & mDOK_WV.DWVloek)
        ' The change timestamp and change user are always replaced, while the creation date and
        ' creation user are copied from the caller's object.
        Cmd.Parameters.Add("@DWVaeda", OleDbType.Date).Value = Now
        Cmd.Parameters.AddWithValue("@DWVaeuser", "" & gWinUser)
        Cmd.Parameters.Add("@DWVerda", OleDbType.Date).Value = mDOK_WV.DWVerda
        Cmd.Parameters.AddWithValue("@DWVeruser", "" & mDOK_WV.DWVeruser)
        Cmd.Parameters.AddWithValue("@wDWVwvnr", mDOK_WV.DWVwvnr)
        Cmd.Parameters.AddWithValue("@wDWVstoreid", mDOK_WV.DWVstoreid)
        If OleCommand(Cmd, "DOK_WV") = False Then Return False
        Return True

Err_Handler:
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Update DOK_WV")
        Exit Function
    End Function

    Public Function Insert_DOK_WV(mDOK_WV As Object) As Boolean
        On Error GoTo Err_Handler

        Dim Cmd As OleDbCommand
        Dim SQL As String

        If mDOK_WV.DWVloek <> "*" Then mDOK_WV.DWVloek = " "
        Replace_Az(mDOK_WV)

        SQL = "INSERT INTO DOK_WV (DWVwvnr, DWVstoreid, DWVloek, DWVaeda, DWVaeuser, DWVerda, DWVeruser) VALUES (" &
        "?, ?, ?, ?, ?, ?, ?)"
        Cmd = New OleDbCommand(SQL, gCnn)
        Cmd.Parameters.AddWithValue("@DWVwvnr", mDOK_WV.DWVwvnr)
        Cmd.Parameters.AddWithValue("@DWVstoreid", mDOK_WV.DWVstoreid)
        Cmd.Parameters.AddWithValue("@DWVloek", "" & mDOK_WV.DWVloek)
        ' On insert, both timestamps get Now and both user fields get gWinUser, whatever the
        ' caller set.
        Cmd.Parameters.Add("@DWVaeda", OleDbType.Date).Value = Now
        Cmd.Parameters.AddWithValue("@DWVaeuser", "" & gWinUser)
        Cmd.Parameters.Add("@DWVerda", OleDbType.Date).Value = Now
        Cmd.Parameters.AddWithValue("@DWVeruser", "" & gWinUser)
        If OleCommand(Cmd, "DOK_WV") = False Then Return False
        Return True
Err_Handler:
        ' Error number 5 gets the message for an existing key, and every other error shows its
        ' number and description.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_WV")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical,
               "Fehler in Insert DOK_WV")
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Returns a filled instance for the first matching row, Nothing when there is no row, and
    ''' Nothing after showing a message on error.
    ''' </summary>
    Public Function Read_DOK_WV(ByVal nDWVwvnr As Long, ByVal nDWVstoreid As Long) As DOK_WV
        Dim d As New DOK_WV
        Dim SQL As String
        Dim Cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        On Error GoTo Err_Handler

        SQL = "SELECT * FROM DOK_WV WHERE DWVwvnr = ? AND DWVstoreid = ?"
        Cmd = New OleDbCommand(SQL, gCnn)
        Cmd.Parameters.AddWithValue("@DWVwvnr", nDWVwvnr)
        Cmd.Parameters.AddWithValue("@DWVstoreid", nDWVstoreid)
        Reader = Cmd.ExecuteReader
        ' Read is called before HasRows is checked, so the fields come from the first row even if
        ' several rows match.
        Reader.Read()
        If Reader.HasRows = True Then
            ' CheckDBNull, given the target type, replaces a DBNull before the CLng, CStr or CDate
            ' conversion.
            d.DWVwvnr = CLng(CheckDBNull(Reader.Item("DWVwvnr"), enumObjectType.CLngType))
            d.DWVstoreid = CLng(CheckDBNull(Reader.Item("DWVstoreid"), enumObjectType.CLngType))
            d.DWVloek = CStr(CheckDBNull(Reader.Item("DWVloek"), enumObjectType.StrType))
            d.DWVaeda = CDate(CheckDBNull(Reader.Item("DWVaeda"), enumObjectType.CDatType))
            d.DWVaeuser = CStr(CheckDBNull(Reader.Item("DWVaeuser"), enumObjectType.StrType))
            d.DWVerda = CDate(CheckDBNull(Reader.Item("DWVerda"), enumObjectType.CDatType))
            d.DWVeruser = CStr(CheckDBNull(Reader.Item("DWVeruser"), enumObjectType.StrType))
        Else
            d = Nothing
        End If
        Reader.Close()
        Return d
Err_Handler:
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Read_DOK_WV")
        ' The reader is closed only if it was opened and is still open, because the error may
        ' occur before ExecuteReader assigns it.
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces double quotes with single quotes in the three text fields on the caller's own
    ''' object, so the change is visible to the caller. Both callers ignore the return value.
    ''' </summary>
    Private Function Replace_Az(mDOK_WV As Object) As DOK_WV
        mDOK_WV.DWVloek = Replace(mDOK_WV.DWVloek, """", "'")
        mDOK_WV.DWVaeuser = Replace(mDOK_WV.DWVaeuser, """", "'")
        mDOK_WV.DWVeruser = Replace(mDOK_WV.DWVeruser, """", "'")
        Return mDOK_WV
    End Function

    Private mDWVwvnr As Long
    Public Property DWVwvnr() As Long
        Get
            DWVwvnr = mDWVwvnr
        End Get
        Set(value As Long)
            mDWVwvnr = value
        End Set
    End Property

    Private mDWVstoreid As Long
    Public Property DWVstoreid() As Long
        Get
            DWVstoreid = mDWVstoreid
        End Get
        Set(value As Long)
            mDWVstoreid = value
        End Set
    End Property

    Private mDWVloek As String
    Public Property DWVloek() As String
        Get
            DWVloek = mDWVloek
        End Get
        Set(value As String)
            mDWVloek = value
        End Set
    End Property

    Private mDWVaeda As Date
    Public Property DWVaeda() As Date
        Get
            DWVaeda = mDWVaeda
        End Get
        Set(value As Date)
            mDWVaeda = value
        End Set
    End Property

    Private mDWVaeuser As String
    Public Property DWVaeuser() As String
        Get
            DWVaeuser = mDWVaeuser
        End Get
        Set(value As String)
            mDWVaeuser = value
        End Set
    End Property

    Private mDWVerda As Date
    Public Property DWVerda() As Date
        Get
            DWVerda = mDWVerda
        End Get
        Set(value As Date)
            mDWVerda = value
        End Set
    End Property

    Private mDWVeruser As String
    Public Property DWVeruser() As String
        Get
            DWVeruser = mDWVeruser
        End Get
        Set(value As String)
            mDWVeruser = value
        End Set
    End Property

    ''' <summary>
    ''' Neither this field nor m_STdescription is read or written by the data methods of this class.
    ''' </summary>
    Private m_STtitel As String
    Public Property _STtitel() As String
        Get
            Return m_STtitel
        End Get
        Set(value As String)
            m_STtitel = value
        End Set
    End Property

    Private m_STdescription As String
    Public Property _STdescription() As String
        Get
            Return m_STdescription
        End Get
        Set(value As String)
            m_STdescription = value
        End Set
    End Property

End Class
