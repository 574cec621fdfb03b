''' <summary>
''' Reads BENUTZER_OPT rows, left-joined to BENUTZER on the user column, into BENUTZER_OPT objects
''' held in a sorted list under 1-based Long keys. Load_BENUTZER_OPTListe fills the list, and
''' Get_BENUTZER_OPT and Count_BENUTZER_OPT then read it.
''' </summary>
Public Class BENUTZER_OPTListe

    Private lstBENUTZER_OPT As  SortedList = New SortedList

    ''' <summary>
    ''' Looks up by key, not position, so the first loaded row is index 1; any exception yields
    ''' Nothing.
    ''' </summary>
    Function Get_BENUTZER_OPT(ByVal mIndex As Long) As BENUTZER_OPT
        Try
            Return CType(lstBENUTZER_OPT.Item(mIndex), BENUTZER_OPT)
        Catch
            Return Nothing
        End Try
    End Function

    Public Sub Load_BENUTZER_OPTListe(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        ' The list is emptied first, so after a failed load it holds only the rows read before the
        ' error.
        lstBENUTZER_OPT.Clear()
        Try
            Dim gSQL As String
            ' gSQLlimit goes between SELECT and *, and gSQLwhere is appended unchanged after the
            ' join.
            gSQL = "SELECT " & gSQLlimit & " * FROM BENUTZER_OPT LEFT JOIN BENUTZER on BENUTZER_OPT.USObenutzer = BENUTZER.USRbenutzer " & gSQLwhere
            Dim cmd = new OleDb.OleDbCommand(gSQL, GCON.syKonstanten.gCnn)
            Using dr = cmd.ExecuteReader
            Dim itm As BENUTZER_OPT
            Dim l As Long
            Do While dr.Read
                itm = New BENUTZER_OPT
                itm.USObenutzer = GCON.syFunktionen.CheckDBNull(dr.Item("USObenutzer"))
                itm.USOout4 = GCON.syFunktionen.CheckDBNull(dr.Item("USOout4"))
                itm.USOcrm6 = GCON.syFunktionen.CheckDBNull(dr.Item("USOcrm6"))
                itm._USRcontactFolder = GCON.syFunktionen.CheckDBNull(dr.Item("USRcontactFolder"))
                itm._USRcontactSelect = GCON.syFunktionen.CheckDBNull(dr.Item("USRcontactSelect"))
                itm._USRemail = GCON.syFunktionen.CheckDBNull(dr.Item("USRemail"))
                ' l starts at 0 and is incremented before Add, so three rows get keys 1, 2, 3.
                l += 1
                lstBENUTZER_OPT.Add(l, itm)
            Loop
            dr.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_BENUTZER")
        End Try
    End Sub

    ''' <summary>
    ''' Equals the number of rows from the most recent load.
    ''' </summary>
    Public Property Count_BENUTZER_OPT() As Long
        Get
            Return lstBENUTZER_OPT.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
