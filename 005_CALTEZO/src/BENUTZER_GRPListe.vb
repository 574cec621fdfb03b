Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds BENUTZER_GRP objects keyed by a running counter 1, 2, 3 in the order the reader returned
''' the rows.
''' </summary>
Public Class BENUTZER_GRPListe
	' private collection lstBENUTZER_GRP 
    Private lstBENUTZER_GRP As System.Collections.SortedList

    ' Konstruktor
    Public Sub New()
        lstBENUTZER_GRP = New Collections.SortedList
    End Sub

    Public Sub Load_BENUTZER_GRP_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnthread As OleDb.OleDbConnection)
		Dim mBENUTZER_GRP As BENUTZER_GRP
		Dim cmd As OleDb.OleDbCommand
		Dim rsRead As OleDb.OleDbDataReader
		Dim zaehler As Long
		Dim sql As String

		' Clearing happens before error handling starts, so a failed load leaves only the rows
		' read before the error.
		lstBENUTZER_GRP.Clear()

		On Error GoTo err_trap

		' gSQLlimit is placed directly after SELECT, and gSQLwhere directly after the closing join
		' parenthesis. The left joins keep assignment rows that have no matching project or group,
		' and their joined columns come back as DBNull for CheckDBNull. GRUPPE is matched on
		' group, main group and project number together.
		sql = "SELECT " & gSQLlimit & " BENUTZER_GRP.*, GRUPPE.GRPbezeichnung, PROJEKT.PJname, PROJEKT.PJkurzzeichen " &
         "FROM  ((BENUTZER_GRP LEFT JOIN PROJEKT on BENUTZER_GRP.USGprojektnr = PROJEKT.PJprojektnr) " &
         "                LEFT JOIN GRUPPE on BENUTZER_GRP.USGgruppe = GRUPPE.GRPgruppe and BENUTZER_GRP.USGhgruppe = GRUPPE.GRPhgruppe and BENUTZER_GRP.USGprojektnr = GRUPPE.GRPprojektnr)" & gSQLwhere
        cmd = New OleDb.OleDbCommand(sql, nCnnthread)
        rsRead = cmd.ExecuteReader()

        While rsRead.Read()
            zaehler = zaehler + 1
            mBENUTZER_GRP = New BENUTZER_GRP
            mBENUTZER_GRP.USGbenutzer = CheckDBNull(rsRead.Item("USGbenutzer"), enumObjectType.StrType)
            mBENUTZER_GRP.USGprojektnr = CheckDBNull(rsRead.Item("USGprojektnr"), enumObjectType.LngType)
            mBENUTZER_GRP.USGgruppe = CheckDBNull(rsRead.Item("USGgruppe"), enumObjectType.StrType)
            mBENUTZER_GRP.USGhgruppe = CheckDBNull(rsRead.Item("USGhgruppe"), enumObjectType.StrType)
            mBENUTZER_GRP._GRPbezeichnung = CheckDBNull(rsRead.Item("GRPbezeichnung"), enumObjectType.StrType)
            mBENUTZER_GRP._PJname = CheckDBNull(rsRead.Item("PJname"), enumObjectType.StrType)
            mBENUTZER_GRP._PJkurzzeichen = CheckDBNull(rsRead.Item("PJkurzzeichen"), enumObjectType.StrType)

            ' For example, three rows read give keys 1, 2 and 3, so a key is a load position, not
            ' a user.
            lstBENUTZER_GRP.Add(zaehler, mBENUTZER_GRP)
        End While
        rsRead.Close()

        Exit Sub

		err_trap:
		If Not rsRead Is Nothing AndAlso Not rsRead.IsClosed Then rsRead.Close()
		MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_BENUTZER_GRP")
	End Sub

    ''' <summary>
    ''' Looks up by the counter key despite the parameter's name. A missing key or any exception
    ''' yields Nothing.
    ''' </summary>
    Public Function Get_BENUTZER_GRP(ByVal mUSGbenutzer As Long) As BENUTZER_GRP

        Try
            Get_BENUTZER_GRP = lstBENUTZER_GRP.Item(mUSGbenutzer)
        Catch
            Get_BENUTZER_GRP = Nothing
        End Try

	End Function

	''' <summary>
	''' The setter discards its value, so the count always comes from the list.
	''' </summary>
	Public Property Count_BENUTZER_GRP() As Long
		Get
			Return lstBENUTZER_GRP.Count
		End Get
		Set(ByVal Value As Long)
		End Set
	End Property

End Class
