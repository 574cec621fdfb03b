Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class BENUTZER_GRP
	''' <summary>
	''' Deletes the row matching all four key values of the passed object. It returns True only when
	''' OleCommand reports success, and any runtime error shows a message box and returns False.
	''' </summary>
	Public Function Delete_BENUTZER_GRP(ByVal mBENUTZER_GRP As BENUTZER_GRP) As Boolean
		On Error GoTo err_trap

		Dim cmd As OleDb.OleDbCommand
		Dim sql As String

		' USGprojektnr is a Long and is written into the SQL text unquoted, while the three string
		' keys go through positional placeholders.
		sql = "DELETE FROM BENUTZER_GRP WHERE USGbenutzer = ? AND USGprojektnr = " & mBENUTZER_GRP.USGprojektnr & " AND USGgruppe = ? AND USGhgruppe = ?"

		cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
		' OleDb binds "?" placeholders by position, so these three values must stay in the WHERE
		' order benutzer, gruppe, hgruppe. A Nothing value is bound as an empty string.
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGbenutzer, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGhgruppe, ""))

		' A False result from OleCommand skips the message box and jumps straight to err_Exit.
		If Not OleCommand(cmd, "BENUTZER_GRP") Then GoTo err_Exit
		Delete_BENUTZER_GRP = True

		Exit Function

		' After the message, execution falls through into err_Exit, so every error path ends by
		' returning False.
		err_trap:
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER_GRP")
		err_Exit:
		Delete_BENUTZER_GRP = False
	End Function

	''' <summary>
	''' Writes the object back, taking the values for both the SET list and the WHERE clause from
	''' the same object. It returns True or False in the same way as the delete.
	''' </summary>
	Public Function Update_BENUTZER_GRP(ByVal mBENUTZER_GRP As BENUTZER_GRP) As Boolean

		Dim cmd As OleDb.OleDbCommand
		Dim sql As String
		Dim Org As New BENUTZER_GRP

		On Error GoTo err_trap


		' Rewrites double quotes in the caller's object itself before any SQL is built from it.
		Replace_Az(mBENUTZER_GRP)

		' In SET the project number is wrapped in gAZ on both sides, but in WHERE it is bare. The
		' placeholder order is benutzer, hgruppe, gruppe, followed by benutzer, gruppe, hgruppe.
		sql = "UPDATE BENUTZER_GRP set USGbenutzer = ?, USGprojektnr = " & GCON.syKonstanten.gAZ & mBENUTZER_GRP.USGprojektnr & GCON.syKonstanten.gAZ & ", USGhgruppe = ?, USGgruppe = ?  WHERE USGbenutzer = ? AND USGprojektnr = " & mBENUTZER_GRP.USGprojektnr & " AND USGgruppe = ? AND USGhgruppe = ?"

		cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
		' Six values follow the placeholder order of the statement; swapping a gruppe line with an
		' hgruppe line would write each value into the other column.
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGbenutzer, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGhgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGbenutzer, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGhgruppe, ""))

		If Not OleCommand(cmd, "BENUTZER_GRP") Then GoTo err_Exit
		Update_BENUTZER_GRP = True

		Exit Function

		err_trap:
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_GRP")
		err_Exit:
		Update_BENUTZER_GRP = False
	End Function

	''' <summary>
	''' Adds a row built from the object. A duplicate key gets its own message, all other errors
	''' show number and description, and both paths return False.
	''' </summary>
	Public Function Insert_BENUTZER_GRP(ByVal mBENUTZER_GRP As BENUTZER_GRP) As Boolean
		On Error GoTo err_trap
		Dim cmd As OleDb.OleDbCommand
		Dim sql As String

		Replace_Az(mBENUTZER_GRP)

		' The placeholders are benutzer, gruppe, hgruppe, with the project number spliced in
		' between the first and second.
		sql = "INSERT INTO BENUTZER_GRP (USGbenutzer, USGprojektnr, USGgruppe, USGhgruppe) VALUES (?, " & GCON.syKonstanten.gAZ & mBENUTZER_GRP.USGprojektnr & GCON.syKonstanten.gAZ & ", ?, ?)"

		cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGbenutzer, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(mBENUTZER_GRP.USGhgruppe, ""))
		If Not OleCommand(cmd, "BENUTZER_GRP") Then GoTo err_Exit
		Insert_BENUTZER_GRP = True

		Exit Function

		err_trap:
		' DupKeyError decides from the error's description text whether the failure was a
		' duplicate key.
		If GCON.syFunktionen.DupKeyError(Err.Description) Then
			MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_GRP")
			GoTo err_Exit
		Else
			MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_GRP")
			GoTo err_Exit
		End If

		err_Exit:
		Insert_BENUTZER_GRP = False
	End Function

	''' <summary>
	''' Looks up one row by its four key values. It returns a newly filled object, or Nothing when
	''' no row matches or an error occurs.
	''' </summary>
	Public Function Read_BENUTZER_GRP(ByVal nUSGbenutzer As String, ByVal nUSGprojektnr As Long, ByVal nUSGgruppe As String, ByVal nUSGhgruppe As String) As BENUTZER_GRP

		Dim cmd As OleDb.OleDbCommand
		Dim rsRead As OleDb.OleDbDataReader = Nothing
		Dim mBENUTZER_GRP As New BENUTZER_GRP
		Dim sql As String

		On Error GoTo err_trap

		sql = "SELECT * FROM BENUTZER_GRP WHERE USGbenutzer = ? AND USGprojektnr = " & nUSGprojektnr & " AND USGgruppe = ? AND USGhgruppe = ?"
		cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
		cmd.Parameters.AddWithValue("?", If(nUSGbenutzer, ""))
		cmd.Parameters.AddWithValue("?", If(nUSGgruppe, ""))
		cmd.Parameters.AddWithValue("?", If(nUSGhgruppe, ""))
		rsRead = cmd.ExecuteReader()

		' Only the first row is read; HasRows then picks between the filled object and Nothing.
		rsRead.Read()

		If rsRead.HasRows Then
            mBENUTZER_GRP.USGbenutzer = CheckDBNull(rsRead.Item("USGbenutzer"), enumObjectType.StrType)
            mBENUTZER_GRP.USGprojektnr = CheckDBNull(rsRead.Item("USGprojektnr"), enumObjectType.LngType)
            mBENUTZER_GRP.USGgruppe = CheckDBNull(rsRead.Item("USGgruppe"), enumObjectType.StrType)
            mBENUTZER_GRP.USGhgruppe = CheckDBNull(rsRead.Item("USGhgruppe"), enumObjectType.StrType)

            Read_BENUTZER_GRP = mBENUTZER_GRP
        Else
            Read_BENUTZER_GRP = Nothing
        End If
        rsRead.Close()

		Exit Function

		err_trap:
		' The reader may still be unset or already closed when the error happens, hence both
		' checks before closing.
		If rsRead IsNot Nothing AndAlso Not rsRead.IsClosed Then rsRead.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_GRP")
		Read_BENUTZER_GRP = Nothing

	End Function

	''' <summary>
	''' The parameter is typed Object, so its property access is late-bound. The object is changed
	''' in place and callers ignore the return value. Only USGbenutzer and USGgruppe get Chr(34)
	''' replaced by an apostrophe; USGhgruppe is left as is.
	''' </summary>
	Private Function Replace_Az(ByVal mBENUTZER_GRP As Object) As BENUTZER_GRP

        mBENUTZER_GRP.USGbenutzer = Replace(mBENUTZER_GRP.USGbenutzer, Chr(34), "'")
        mBENUTZER_GRP.USGgruppe = Replace(mBENUTZER_GRP.USGgruppe, Chr(34), "'")

        Replace_Az = mBENUTZER_GRP
	End Function

    Private mUSGbenutzer As String
    Private mUSGprojektnr As Long
    Private mUSGgruppe As String
    Private mUSGhgruppe As String
    Public Property USGbenutzer() As String
        Get
            USGbenutzer = mUSGbenutzer
        End Get
        Set(ByVal value As String)
            mUSGbenutzer = value
        End Set
    End Property
    Public Property USGprojektnr() As Long
        Get
            USGprojektnr = mUSGprojektnr
        End Get
        Set(ByVal value As Long)
            mUSGprojektnr = value
        End Set
    End Property
    Public Property USGgruppe() As String
        Get
            USGgruppe = mUSGgruppe
        End Get
        Set(ByVal value As String)
            mUSGgruppe = value
        End Set
    End Property
    Public Property USGhgruppe() As String
        Get
            USGhgruppe = mUSGhgruppe
        End Get
        Set(ByVal value As String)
            mUSGhgruppe = value
        End Set
    End Property
    ''' <summary>
    ''' This property and the next two are filled only by the list load from joined GRUPPE and
    ''' PROJEKT columns. The insert, update, delete and read methods here neither read nor write
    ''' them.
    ''' </summary>
    Private m_GRPbezeichnung As String
    Public Property _GRPbezeichnung() As String
        Get
            Return m_GRPbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GRPbezeichnung = Value
        End Set
    End Property
    Private m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
End Class
