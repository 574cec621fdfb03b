Imports GCON

''' <summary>
''' Reads rows of the EINBEHALTE table through the shared connection gCnn into a SortedList of
''' EINBEHALTE objects and hands them back by position. Load_EINBEHALTE_Liste must run first. It
''' empties the list, then keys each row by the order in which it was read, starting at 1.
''' Get_EINBEHALTE therefore takes that running number, not a column value, and Count_EINBEHALTE
''' reports how many rows the last load kept.
''' </summary>
Public Class EINBEHALTEListe

    Private lstEINBEHALTE As SortedList = New SortedList()

    Public Sub Load_EINBEHALTE_Liste(gSQLlimit As String, gSQLwhere As String)

        ' Running row counter used as the list key. It starts at 0, so the first row read gets key
        ' 1.
        Dim i As Int64

        Dim objEinbehalte As EINBEHALTE

        'Clear this SortedList Collection before loading
        lstEINBEHALTE.Clear()

        On Error GoTo ERRORS

        Dim cmd As OleDb.OleDbCommand
        Dim rd As OleDb.OleDbDataReader
        Dim sSql As String


        ' The limit text goes right after SELECT and the where text after the table name, so
        ' callers pass whole clauses, keywords included.
        sSql = "SELECT " + gSQLlimit + " * FROM EINBEHALTE " + gSQLwhere
        cmd = New OleDb.OleDbCommand(sSql, gCnn)

        rd = cmd.ExecuteReader

        'Filling the SortedList Collection
        While rd.Read = True
            i = i + 1

            objEinbehalte = New EINBEHALTE

            objEinbehalte.EAKeavorlagenr = CheckDBNull(rd("EAKeavorlagenr"), enumObjectType.StrType)
            objEinbehalte.EAKbezeichnung = CheckDBNull(rd("EAKbezeichnung"), enumObjectType.StrType)
            objEinbehalte.EAKtext = CheckDBNull(rd("EAKtext"), enumObjectType.StrType)
            objEinbehalte.EAKsort = CheckDBNull(rd("EAKsort"), enumObjectType.LngType)
            objEinbehalte.EAKloek = CheckDBNull(rd("EAKloek"), enumObjectType.StrType)
            objEinbehalte.EAKaeda = CheckDBNull(rd("EAKaeda"), enumObjectType.DatType)
            objEinbehalte.EAKaeuser = CheckDBNull(rd("EAKaeuser"), enumObjectType.StrType)
            objEinbehalte.EAKerda = CheckDBNull(rd("EAKerda"), enumObjectType.DatType)
            objEinbehalte.EAKeruser = CheckDBNull(rd("EAKeruser"), enumObjectType.StrType)

            lstEINBEHALTE.Add(i, objEinbehalte)

        End While

        rd.Close()

        Exit Sub

' On any error the message is shown and the reader is closed if it is still open. Rows added
' before the failure stay in the list.
ERRORS:
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_EINBEHALTE")
        If rd IsNot Nothing AndAlso Not rd.IsClosed Then rd.Close()


    End Sub

    Public Function Get_EINBEHALTE(mEAKeavorlagenr As Long) As EINBEHALTE


        Try
            ' The key is the Int64 row number from loading, so 3 returns the third row read. Any
            ' exception here returns Nothing.
            Return lstEINBEHALTE(mEAKeavorlagenr)
        Catch ex As Exception
            Return Nothing

        End Try

    End Function

    Public Property Count_EINBEHALTE As Long
        Get
            Return lstEINBEHALTE.Count
        End Get
        Set(value As Long)

        End Set
    End Property


End Class
