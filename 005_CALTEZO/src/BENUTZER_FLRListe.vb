' Loads BENUTZER_FLR rows, together with the name and short code of their project, into an
' in-memory list and returns them by position. Load_BENUTZER_FLR_Liste has to be called first: it
' clears the list, runs the query on the passed connection and numbers the rows from 1 in reader
' order. Get_BENUTZER_FLR and Count_BENUTZER_FLR only read that list.
Imports VB = Microsoft.VisualBasic
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class BENUTZER_FLRListe
    Private lstBENUTZER_FLR As New SortedList
    Public Sub Load_BENUTZER_FLR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnthread As OleDb.OleDbConnection)
        Dim aBENUTZER_FLR As BENUTZER_FLR
        Dim cmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader   'now read all entries
        Dim i As Long
        Dim gSQLcommand As String

        lstBENUTZER_FLR.Clear()   'Eine Ladeaktion löscht immer die alte Liste.

        On Error GoTo L0

        ' The LEFT JOIN keeps folder entries whose USFprojektnr matches no PROJEKT row; for those
        ' rows PJname and PJkurzzeichen arrive as DBNull and go through CheckDBNull. gSQLlimit and
        ' gSQLwhere are raw SQL, for example "TOP 5" and "WHERE BENUTZER_FLR.USFprojektnr = 3".
        gSQLcommand = "SELECT " & gSQLlimit & " BENUTZER_FLR.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen FROM " & _
                      " BENUTZER_FLR LEFT JOIN PROJEKT on BENUTZER_FLR.USFprojektnr = PROJEKT.PJprojektnr " & gSQLwhere
        cmd = New OleDb.OleDbCommand(gSQLcommand, nCnnthread)   '2008.08.08
        myReader = cmd.ExecuteReader()

        'now fill lstBENUTZER_FLR with all read BENUTZER_FLR entries
        While myReader.Read()
            ' The running number becomes the list key, so the first row read is stored under 1.
            i = i + 1
            aBENUTZER_FLR = New BENUTZER_FLR
            aBENUTZER_FLR.USFbenutzer = CheckDBNull(myReader.Item("USFbenutzer"), enumObjectType.StrType)
            aBENUTZER_FLR.USFprojektnr = CheckDBNull(myReader.Item("USFprojektnr"), enumObjectType.LngType)
            aBENUTZER_FLR.USFfolder = CheckDBNull(myReader.Item("USFfolder"), enumObjectType.StrType)
            aBENUTZER_FLR._PJname = CheckDBNull(myReader.Item("PJname"), enumObjectType.StrType)
            aBENUTZER_FLR._PJkurzzeichen = CheckDBNull(myReader.Item("PJkurzzeichen"), enumObjectType.StrType)

            lstBENUTZER_FLR.Add(i, aBENUTZER_FLR)
        End While
        myReader.Close()
        Exit Sub
' Rows added before the error stay in the list, and the reader is closed so the connection can be
' used again.
L0:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_BENUTZER_FLR")
    End Sub
    ''' <summary>
    ''' Takes a list position from 1 to Count despite the parameter name; any other value gives
    ''' Nothing.
    ''' </summary>
    Public Function Get_BENUTZER_FLR(ByVal mUSFbenutzer As Long) As BENUTZER_FLR
        Try
            Get_BENUTZER_FLR = lstBENUTZER_FLR.Item(mUSFbenutzer)     'get BENUTZER_FLR object with given ID
        Catch
            Get_BENUTZER_FLR = Nothing                 'if it doesn't exist return nothing
        End Try
    End Function
    ''' <summary>
    ''' Assigning a value has no effect; the count always comes from the loaded list.
    ''' </summary>
    Public Property Count_BENUTZER_FLR() As Long
        Get
            Count_BENUTZER_FLR = lstBENUTZER_FLR.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
