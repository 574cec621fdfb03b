' Loads BENUTZER_AD rows joined with their ADRESSE rows into an in-memory list of BENUTZER_AD
' records and hands them out by position. Load_BENUTZER_AD_Liste must run first: it clears the
' list, runs the query on the given connection and stores each row under a running number starting
' at 1. Get_BENUTZER_AD and Count_BENUTZER_AD then only read that list.
Imports VB = Microsoft.VisualBasic
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class BENUTZER_ADListe
    ''' <summary>
    ''' Keys are the Long values 1, 2, 3 and so on, in the order the reader returns rows, so the
    ''' SortedList keeps the query order.
    ''' </summary>
    Private lstBENUTZER_AD As New SortedList
    Public Sub Load_BENUTZER_AD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnThread As OleDb.OleDbConnection)
        Dim aBENUTZER_AD As BENUTZER_AD
        Dim cmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader   'now read all entries
        Dim i As Long
        Dim gSQLcommand As String

        lstBENUTZER_AD.Clear()    'Eine Ladeaktion löscht immer die alte Liste.

        On Error GoTo L0

        ' gSQLlimit and gSQLwhere are pasted in as raw SQL text. With "TOP 10" and "WHERE USAadnr
        ' = 5" the command becomes SELECT TOP 10 * FROM (BENUTZER_AD INNER JOIN ADRESSE ...) WHERE
        ' USAadnr = 5. The inner join leaves out users whose USAadnr has no ADRESSE row.
        gSQLcommand = "SELECT " & gSQLlimit & " * FROM (BENUTZER_AD INNER JOIN ADRESSE on BENUTZER_AD.USAadnr = ADRESSE.ADadnr) " & gSQLwhere
        cmd = New OleDb.OleDbCommand(gSQLcommand, nCnnThread)   '2008.08.08
        myReader = cmd.ExecuteReader()

        'now fill lstBENUTZER_AD with all read BENUTZER_AD entries
        While myReader.Read()
            i = i + 1
            aBENUTZER_AD = New BENUTZER_AD
            aBENUTZER_AD.USAbenutzer = CheckDBNull(myReader.Item("USAbenutzer"), enumObjectType.StrType)
            aBENUTZER_AD.USAadnr = CheckDBNull(myReader.Item("USAadnr"), enumObjectType.LngType)
            aBENUTZER_AD.USAmanuell = CheckDBNull(myReader.Item("USAmanuell"), enumObjectType.StrType)
            aBENUTZER_AD._ADsube = CheckDBNull(myReader.Item("ADsube"), enumObjectType.StrType)

            lstBENUTZER_AD.Add(i, aBENUTZER_AD)
        End While
        myReader.Close()
        Exit Sub
' Rows read before the error stay in the list, so the count reflects a partial load.
L0:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_BENUTZER_AD")
    End Sub
    ''' <summary>
    ''' The argument is a list position, not a user name. Positions 1 to Count return a record, and
    ''' any other value gives Nothing.
    ''' </summary>
    Public Function Get_BENUTZER_AD(ByVal mUSAbenutzer As Long) As BENUTZER_AD
        Try
            Get_BENUTZER_AD = lstBENUTZER_AD.Item(mUSAbenutzer)     'get BENUTZER_AD object with given ID
        Catch
            Get_BENUTZER_AD = Nothing                 'if it doesn't exist return nothing
        End Try
    End Function
    ''' <summary>
    ''' Assigning a value has no effect; the count always comes from the loaded list.
    ''' </summary>
    Public Property Count_BENUTZER_AD() As Long
        Get
            Count_BENUTZER_AD = lstBENUTZER_AD.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
