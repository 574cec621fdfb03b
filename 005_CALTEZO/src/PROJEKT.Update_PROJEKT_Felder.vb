Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class PROJEKT

    ''' <summary>
    ''' Each function writes one or two columns of the PROJEKT row whose PJprojektnr matches the
    ''' passed object, building an OleDb UPDATE on the shared connection gCnn and running it through
    ''' OleCommand with the table name "PROJEKT". Most bind the new value as a positional ?
    ''' parameter, while web and eigenkapital put values straight into the SQL text and vksperre
    ''' writes a fixed value. Each returns True only when OleCommand succeeds; a runtime error jumps
    ''' to Fehler, shows a critical message box with the error number and description, and returns
    ''' False.
    ''' </summary>
    Public Function Update_PROJEKT_lfdnr(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        ' The project number goes into the SQL text without quotes, while the new value fills the
        ' single ? placeholder; OleDb matches parameters by position, so the "@PJletztrenr" name
        ' is only a label.
        mSqlCmd = "UPDATE PROJEKT set PJletztrenr = ? WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)
        ' Prefixing "" turns the value into a string, so a Nothing property is written as an empty
        ' string rather than a null parameter.
        mCmd.Parameters.AddWithValue("@PJletztrenr", "" & mPROJEKT.PJletztrenr)

        ' A False from OleCommand returns False directly, without going through the Fehler message
        ' box.
        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

' Reached only through On Error GoTo, because the normal path returns before this label.
Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_lfdnr")
        Return False
    End Function

    Public Function Update_PROJEKT_vorkalk(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        mSqlCmd = "UPDATE PROJEKT set PJvorkalk = ? WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)
        ' Same "" & conversion as in Update_PROJEKT_lfdnr, so a Nothing PJvorkalk is stored as an
        ' empty string.
        mCmd.Parameters.AddWithValue("@PJvorkalk", "" & mPROJEKT.PJvorkalk)

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_vorkalk")
        Return False
    End Function

    Public Function Update_PROJEKT_status(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        mSqlCmd = "UPDATE PROJEKT set PJprojektstatus = ? WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)
        ' If(..., "") substitutes "" only when PJprojektstatus is Nothing and otherwise passes the
        ' value unchanged.
        mCmd.Parameters.AddWithValue("@PJprojektstatus", If(mPROJEKT.PJprojektstatus, ""))

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_status")
        Return False
    End Function

    Public Function Update_PROJEKT_stamm(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        mSqlCmd = "UPDATE PROJEKT set PJstamm = ? WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)
        mCmd.Parameters.AddWithValue("@PJstamm", "" & mPROJEKT.PJstamm)

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_stamm")
        Return False
    End Function

    Public Function Update_PROJEKT_vksperre(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        ' Only PJprojektnr is read from mPROJEKT, and the flag is always set to 'J', so this
        ' function can set the lock but never clear it.
        mSqlCmd = "UPDATE PROJEKT set PJvksperre = 'J' WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_vksperre")
        Return False
    End Function

    Public Function Update_PROJEKT_web(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        ' PJweb is concatenated unquoted and no parameter is bound, so its text must already be a
        ' valid SQL literal for the column.
        mSqlCmd = "UPDATE PROJEKT set PJweb = " & mPROJEKT.PJweb & " WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_web")
        Return False
    End Function

    Public Function Update_PROJEKT_lagen(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        mSqlCmd = "UPDATE PROJEKT set PJlagen = ? WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)
        ' A Nothing PJlagen is replaced by "" before binding, the same way as the status value.
        mCmd.Parameters.AddWithValue("@PJlagen", If(mPROJEKT.PJlagen, ""))

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_lagen")
        Return False
    End Function

    Public Function Update_PROJEKT_eigenkapital(ByVal mPROJEKT As PROJEKT) As Boolean
        Dim mCmd As OleDb.OleDbCommand
        Dim mSqlCmd As String
        Dim mPROJEKT1 As New PROJEKT
        On Error GoTo Fehler

        ' Both values pass through StrFld and are wrapped in gAZ before being inlined; one UPDATE
        ' writes PJekap and PJoblg together, and the leading spaces keep WHERE apart from the
        ' closing gAZ.
        mSqlCmd = "UPDATE PROJEKT set PJekap = " & gAZ & StrFld(mPROJEKT.PJekap) & gAZ & ", PJoblg = " & gAZ & StrFld(mPROJEKT.PJoblg) & gAZ & _
                     "  WHERE PJprojektnr = " & mPROJEKT.PJprojektnr

        mCmd = New OleDb.OleDbCommand(mSqlCmd, gCnn)

        If OleCommand(mCmd, "PROJEKT") = False Then Return False

        Return True

Fehler:
        ' Shared by both column writes, so the message title does not tell which value caused the
        ' error.
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_eigenkapital")
        Return False
    End Function

End Class
