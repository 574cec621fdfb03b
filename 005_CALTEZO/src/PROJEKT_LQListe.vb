' Loads rows into a SortedList keyed by a running counter (1, 2, 3, ...) and then serves lookups,
' replacements and a count from that list. Load_PROJEKT_LQ_Liste reads full PROJEKT_LQ rows, and
' Load_PROJEKT_LQ_Liste_Auswertung reads only project numbers from PROJEKT. Both clear the list
' first, so each load replaces what an earlier one left. SumEH_PROJEKT_LQ queries the database
' directly and does not touch the list. All queries run on gCnn, and errors end in a message box
' rather than an exception.
Option Strict Off
Option Explicit On

Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_LQListe
    Private lstPROJEKT_LQ As SortedList
    Public Sub Load_PROJEKT_LQ_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim nRecCount As Long
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim SQLstring As String
        Dim A1 As PROJEKT_LQ

        ' The clear happens before error handling starts, so a load that fails partway leaves only
        ' the rows read before the error.
        lstPROJEKT_LQ.Clear()
        On Error GoTo L0

        ' Both arguments are pasted into the SQL text unchanged, so gSQLwhere must carry its own
        ' WHERE keyword. With no ORDER BY here, any ordering must also come from gSQLwhere.
        SQLstring = "SELECT " & gSQLlimit & " *" &
                    " FROM PROJEKT_LQ " &
                     gSQLwhere

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)
        rdr = cmd.ExecuteReader()
        Do While rdr.Read()
            ' nRecCount starts at 0, so the first row gets key 1. The key is a Long, and
            ' Set_PROJEKT_LQ keeps new keys Long to match.
            nRecCount = nRecCount + 1
            A1 = New PROJEKT_LQ
            A1.PQlfd = CheckDBNull(rdr.Item("PQlfd"), enumObjectType.StrucTypeLong)
            A1.PQprojektnr = CheckDBNull(rdr.Item("PQprojektnr"), enumObjectType.StrucTypeLong)
            A1.PQquartal = CheckDBNull(rdr.Item("PQquartal"), enumObjectType.StrucTypeDate)
            A1.PQbtvg = CheckDBNull(rdr.Item("PQbtvg"), enumObjectType.StrucTypeDecimal)
            A1.PQplaneinnproz = CheckDBNull(rdr.Item("PQplaneinnproz"), enumObjectType.StrucTypeDecimal)
            A1.PQplaneinn = CheckDBNull(rdr.Item("PQplaneinn"), enumObjectType.StrucTypeDecimal)
            A1.PQplankostproz = CheckDBNull(rdr.Item("PQplankostproz"), enumObjectType.StrucTypeDecimal)
            A1.PQplankost = CheckDBNull(rdr.Item("PQplankost"), enumObjectType.StrucTypeDecimal)
            A1.PQplankostManuell = CheckDBNull(rdr.Item("PQplankostManuell"), enumObjectType.StrucTypeDecimal)
            A1.PQistverkauft = CheckDBNull(rdr.Item("PQistverkauft"), enumObjectType.StrucTypeDecimal)
            A1.PQisteinnproz = CheckDBNull(rdr.Item("PQisteinnproz"), enumObjectType.StrucTypeDecimal)
            A1.PQisteinn = CheckDBNull(rdr.Item("PQisteinn"), enumObjectType.StrucTypeDecimal)
            A1.PQistkostproz = CheckDBNull(rdr.Item("PQistkostproz"), enumObjectType.StrucTypeDecimal)
            A1.PQistkost = CheckDBNull(rdr.Item("PQistkost"), enumObjectType.StrucTypeDecimal)
            A1.PQplanEH = CheckDBNull(rdr.Item("PQplanEH"), enumObjectType.StrucTypeLong)
            A1.PQistEH = CheckDBNull(rdr.Item("PQistEH"), enumObjectType.StrucTypeLong)
            ' The key is the read position, not PQlfd, so the same row can get a different key
            ' after a reload with another filter.
            lstPROJEKT_LQ.Add(nRecCount, A1)
        Loop
        rdr.Close()
        Exit Sub
L0:
        ' rdr is still Nothing if the error came before ExecuteReader, which is why the check is
        ' needed.
        If rdr IsNot Nothing Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT_LQ")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Each project whose PJrohliste is not 'N' gets one entry with only PQprojektnr set. The alias
    ''' makes the column name match the one CheckDBNull reads.
    ''' </summary>
    Public Sub Load_PROJEKT_LQ_Liste_Auswertung(xFirst As Date, xLast As Date)
        Dim nRecCount As Long
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim SQLstring As String
        Dim A1 As PROJEKT_LQ

        lstPROJEKT_LQ.Clear()
        On Error GoTo L0

        SQLstring = "SELECT PJprojektnr as PQprojektnr" &
                    " FROM PROJEKT where PJrohliste <> 'N'"

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)
        rdr = cmd.ExecuteReader()
        Do While rdr.Read()
            nRecCount = nRecCount + 1
            A1 = New PROJEKT_LQ
            A1.PQprojektnr = CheckDBNull(rdr.Item("PQprojektnr"), enumObjectType.StrucTypeLong)
            lstPROJEKT_LQ.Add(nRecCount, A1)
        Loop
        rdr.Close()
        Exit Sub
L0:
        If rdr IsNot Nothing Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT_LQ")
        Exit Sub

    End Sub

    ''' <summary>
    ''' If an error occurs, the function exits without assigning a result, so the caller receives 0.
    ''' </summary>
    Public Function SumEH_PROJEKT_LQ(nProjektnr As Long) As Long
        On Error GoTo L0
        Dim nStueckzahl As Long = 0
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim SQLstring As String

        ' Adds the planned and actual units. For example, planned 10 and 20 with actual 5
        ' gives 35. Each column sum goes through CheckDBNull on its own, so a NULL sum, as when
        ' no rows match, counts as 0.
        SQLstring = "SELECT sum(PQplanEH) as AnzahlPlan, sum(PQistEH) as AnzahlIst" &
                    " from PROJEKT_LQ" &
                    " where PQprojektnr = " & nProjektnr

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        rdr = cmd.ExecuteReader()
        ' An aggregate without GROUP BY returns exactly one row, so this loop body runs once.
        Do While rdr.Read()
            nStueckzahl = CLng(CheckDBNull(rdr.Item("AnzahlPlan"), enumObjectType.StrucTypeLong)) +
                          CLng(CheckDBNull(rdr.Item("AnzahlIst"), enumObjectType.StrucTypeLong))
        Loop
        rdr.Close()
        SumEH_PROJEKT_LQ = nStueckzahl

        Exit Function
L0:
        If rdr IsNot Nothing Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in SumEH_PROJEKT_LQ")
        Exit Function

    End Function
    ''' <summary>
    ''' Keys are the load counter 1..n. An unknown key returns Nothing.
    ''' </summary>
    Public Function Get_PROJEKT_LQ(mPQlfd As Long) As PROJEKT_LQ
        Try
            Get_PROJEKT_LQ = lstPROJEKT_LQ.Item(mPQlfd)
        Catch
            Get_PROJEKT_LQ = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the entry with the same PQlfd in its place, under its load counter; with no such
    ''' entry, adds it under the next counter. Errors are swallowed, so the caller gets no sign
    ''' of failure.
    ''' </summary>
    Public Sub Set_PROJEKT_LQ(mPQneu As PROJEKT_LQ)
        Try
            For i As Integer = 0 To lstPROJEKT_LQ.Count - 1
                ' The search compares PQlfd values, not keys, through a late-bound call on the
                ' Object that GetByIndex returns, which Option Strict Off allows.
                If lstPROJEKT_LQ.GetByIndex(i).PQlfd = mPQneu.PQlfd Then
                    lstPROJEKT_LQ.SetByIndex(i, mPQneu)
                    Exit Sub
                End If
            Next
            ' CLng matters because the default SortedList comparer throws when an Integer key is
            ' compared with the existing Long keys. With keys 1..3, the new entry gets key 4, but
            ' only while keys are still contiguous from 1.
            lstPROJEKT_LQ.Add(CLng(lstPROJEKT_LQ.Count + 1), mPQneu)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Both load methods call Clear on this list, so it must exist before any load.
    ''' </summary>
    Public Sub New()
        lstPROJEKT_LQ = New SortedList
    End Sub

    ''' <summary>
    ''' Assigning to this property has no effect; the value always follows the list.
    ''' </summary>
    Public Property Count_PROJEKT_LQ() As Long
        Get
            Count_PROJEKT_LQ = lstPROJEKT_LQ.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
