Imports GCON

''' <summary>
''' Holds one weekly row of ZREPORT20aw, identified by project number, year and week. It writes the
''' row with insert-or-update logic.
''' </summary>
Public Class ZREPORT20aw

#Region "Properties"
    Private mProjektnr As Long
    Private mStatus As String
    Private mJahr As String
    Private mWoche As String
    Private mWEges As Long
    Private mWEnvk As Long
    Private mAPges As Long
    Private mAPnvk As Long
    ''' <summary>
    ''' VKstand is the only Double among the figures; all the others are Long.
    ''' </summary>
    Private mVKstand As Double
    Private mNFint As Long
    Private mNFres As Long
    Private mNFabs As Long
    Private mNFmie As Long

#End Region
    ''' <summary>
    ''' Tries an INSERT first and, when it throws for any reason, falls back to an UPDATE of the row
    ''' with the same Projektnr, Jahr and Woche. Returns True after a successful insert or a
    ''' successful update, and False otherwise.
    ''' </summary>
    Public Function Insert_ZREPORT20aw(ByVal Z20 As ZREPORT20aw) As Boolean

        Dim mCmd As OleDb.OleDbCommand
        Dim mSQLstr As String

        Try

            ' The thirteen placeholders bind by position to the thirteen parameters below, so the
            ' column list and the parameter order must change together.
            mSQLstr = "INSERT INTO ZREPORT20aw (Projektnr, Jahr, Woche, Status, WEges, WEnvk, APges, APnvk, VKstand, NFint, NFres, NFabs, NFmie) " & _
            " VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?) "

            mCmd = New OleDb.OleDbCommand(mSQLstr, gCnn)
            mCmd.Parameters.AddWithValue("?", CStr(Z20.Projektnr))
            mCmd.Parameters.AddWithValue("?", Z20.Jahr & "")
            mCmd.Parameters.AddWithValue("?", Z20.Woche & "")
            mCmd.Parameters.AddWithValue("?", Z20.Status & "")
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.WEges))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.WEnvk))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.APges))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.APnvk))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.VKstand))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFint))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFres))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFabs))
            mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFmie))
            ' Runs the command directly rather than through OleCommand, so a failure throws into
            ' the Catch instead of returning False. For example, an already existing row for
            ' project 100 in the same year and week sends control to the UPDATE.
            mCmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ' The failed insert shows no message; only an error in the update path reaches the
            ' message box.
            Try
                ' Sixteen placeholders in total. The first thirteen are the SET values in column
                ' order and the last three are the WHERE key, which is why the key values are
                ' added twice.
                mSQLstr = "UPDATE ZREPORT20aw SET " & _
                "Projektnr = ?, " &
                "Jahr = ?, " &
                "Woche = ?, " &
                "Status = ?, " &
                "WEges = ?, " &
                "WEnvk = ?, " &
                "APges = ?, " &
                "APnvk = ?, " &
                "VKstand = ?, " &
                "NFint = ?, " &
                "NFres = ?, " &
                "NFabs = ?, " &
                "NFmie = ? " &
                "WHERE Projektnr = ? AND " &
                "Jahr = ? AND " &
                "Woche = ?"


                mCmd = New OleDb.OleDbCommand(mSQLstr, gCnn)
                mCmd.Parameters.AddWithValue("?", CStr(Z20.Projektnr))
                mCmd.Parameters.AddWithValue("?", Z20.Jahr & "")
                mCmd.Parameters.AddWithValue("?", Z20.Woche & "")
                mCmd.Parameters.AddWithValue("?", Z20.Status & "")
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.WEges))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.WEnvk))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.APges))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.APnvk))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.VKstand))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFint))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFres))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFabs))
                mCmd.Parameters.AddWithValue("?", StrFld(Z20.NFmie))
                ' These three parameters feed the WHERE clause. Projektnr is bound here as a Long,
                ' while its SET copy above is text.
                mCmd.Parameters.AddWithValue("?", Z20.Projektnr)
                mCmd.Parameters.AddWithValue("?", Z20.Jahr & "")
                mCmd.Parameters.AddWithValue("?", Z20.Woche & "")
                ' A False from OleCommand returns False without a message; True falls through to
                ' the final Return True.
                If Not OleCommand(mCmd, "ZREPORT20aw") Then Return False

            Catch ext As Exception
                ' Err carries the number and description of the caught update exception, because
                ' entering a Catch block fills the Err object.
                MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT20aw")
                Return False
            End Try
        End Try

        ' Reached only after the update path has succeeded.
        Return True

    End Function

#Region "properties"
    Public Property Projektnr As Long
        Get
            Return mProjektnr
        End Get
        Set(ByVal value As Long)
            mProjektnr = value
        End Set
    End Property

    Public Property Status As String
        Get
            Return mStatus
        End Get
        Set(ByVal value As String)
            mStatus = value
        End Set
    End Property

    Public Property Jahr As String
        Get
            Return mJahr
        End Get
        Set(ByVal value As String)
            mJahr = value
        End Set
    End Property

    Public Property Woche As String
        Get
            Return mWoche
        End Get
        Set(ByVal value As String)
            mWoche = value
        End Set
    End Property

    Public Property WEges As Long
        Get
            Return mWEges
        End Get
        Set(ByVal value As Long)
            mWEges = value
        End Set
    End Property

    Public Property WEnvk As Long
        Get
            Return mWEnvk
        End Get
        Set(ByVal value As Long)
            mWEnvk = value
        End Set
    End Property

    Public Property APges As Long
        Get
            Return mAPges
        End Get
        Set(ByVal value As Long)
            mAPges = value
        End Set
    End Property

    Public Property APnvk As Long
        Get
            Return mAPnvk
        End Get
        Set(ByVal value As Long)
            mAPnvk = value
        End Set
    End Property

    Public Property VKstand As Double
        Get
            Return mVKstand
        End Get
        Set(ByVal value As Double)
            mVKstand = value
        End Set
    End Property

    Public Property NFint As Long
        Get
            Return mNFint
        End Get
        Set(ByVal value As Long)
            mNFint = value
        End Set
    End Property

    Public Property NFres As Long
        Get
            Return mNFres
        End Get
        Set(ByVal value As Long)
            mNFres = value
        End Set
    End Property

    Public Property NFabs As Long
        Get
            Return mNFabs
        End Get
        Set(ByVal value As Long)
            mNFabs = value
        End Set
    End Property

    Public Property NFmie As Long
        Get
            Return mNFmie
        End Get
        Set(ByVal value As Long)
            mNFmie = value
        End Set
    End Property

#End Region

End Class
