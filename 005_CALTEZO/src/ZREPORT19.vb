Imports GCON

Public Class ZREPORT19

#Region "Properties"
    Private mTMPmngid As Long
    Private mTMPfile As String

#End Region

#Region "Methods"
    ''' <summary>
    ''' Inserts the passed object's TMPmngid and TMPfile as one row. The function result keeps its
    ''' default False unless the success assignment below is reached.
    ''' </summary>
    Public Function Insert_ZREPORT19(ByVal Z19 As ZREPORT19) As Boolean

        Try
            Dim mCmd As OleDb.OleDbCommand
            Dim mSQLstr As String

            mSQLstr = "INSERT INTO ZREPORT19 (TMPmngid, TMPfile) " &
                        " VALUES(?, ?) "


            mCmd = New OleDb.OleDbCommand(mSQLstr, gCnn)
            ' Parameters bind by position: the id first, as text, then the file value.
            mCmd.Parameters.AddWithValue("?", CStr(Z19.TMPmngid))
            mCmd.Parameters.AddWithValue("?", Z19.TMPfile & "")
            If Not OleCommand(mCmd, "ZREPORT19") Then Return False

            ' Reached only when OleCommand succeeds. Any exception is swallowed by the empty
            ' Catch, so the caller sees just False with no message.
            Insert_ZREPORT19 = True
        Catch
        End Try

    End Function

#End Region

#Region "Properties"

    Public Property TMPmngid As Long
        Get
            Return mTMPmngid
        End Get
        Set(ByVal value As Long)
            mTMPmngid = value
        End Set
    End Property

    Public Property TMPfile As String
        Get
            Return mTMPfile
        End Get
        Set(ByVal value As String)
            mTMPfile = value
        End Set
    End Property


#End Region

End Class
