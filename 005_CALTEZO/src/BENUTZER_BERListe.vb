Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class BENUTZER_BERListe
    ''' <summary>
    ''' Rows are keyed by a running Long number (1, 2, 3 …) in the order the reader returns them,
    ''' not by any column value.
    ''' </summary>
    Private lstBENUTZER_BER As New System.Collections.SortedList

    Public Sub New()
    End Sub

    Public Sub Load_BENUTZER_BER_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim i As Long
        Dim BENUTZER_BER As BENUTZER_BER
        Dim gSQL As String
        Dim gDBcmd As System.Data.OleDb.OleDbCommand
        Dim gDBreader As System.Data.OleDb.OleDbDataReader

        ' The list is cleared before error handling starts, so an earlier result never mixes with
        ' a new one.
        lstBENUTZER_BER.Clear()

        On Error GoTo Err_Load_BENUTZER_BER

        ' Both arguments go in as raw SQL text. For example, "TOP 5" and "WHERE USBbereich = 2"
        ' give SELECT TOP 5 * FROM BENUTZER_BER WHERE USBbereich = 2. Two empty strings select
        ' every row.
        gSQL = "SELECT " & gSQLlimit & " " & "* FROM BENUTZER_BER " & gSQLwhere
        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBreader = gDBcmd.ExecuteReader

        Do While gDBreader.Read
            i = i + 1
            BENUTZER_BER = New BENUTZER_BER
            BENUTZER_BER.USBbenutzer = CheckDBNull(gDBreader.Item("USBbenutzer"), enumObjectType.StrTrim)
            BENUTZER_BER.USBbereich = CheckDBNull(gDBreader.Item("USBbereich"), enumObjectType.StrTrim)
            BENUTZER_BER.USBberechtigung = CheckDBNull(gDBreader.Item("USBberechtigung"), enumObjectType.StrTrim)

            lstBENUTZER_BER.Add(i, BENUTZER_BER)
        Loop
        gDBreader.Close()

        Exit Sub
Err_Load_BENUTZER_BER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_BENUTZER_BER")
        ' Rows added before the error stay in the list.
        If Not gDBreader Is Nothing Then gDBreader.Close()

    End Sub

    Public Function Get_BENUTZER_BER(ByVal mUSBbenutzer As Long) As BENUTZER_BER
        Dim rObj As BENUTZER_BER
        Try
            ' The key is the load position, not a user name. A missing position gives Nothing, and
            ' any exception from the lookup also ends as Nothing.
            rObj = lstBENUTZER_BER(mUSBbenutzer)
        Catch ex As Exception
            rObj = Nothing
        End Try
        Return rObj
    End Function

    Public Property Count_BENUTZER_BER() As Long
        Get
            Return lstBENUTZER_BER.Count ' Get the total count of objects in the collection.
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
