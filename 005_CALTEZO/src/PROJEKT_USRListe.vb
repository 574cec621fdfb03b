' Loads PROJEKT_USR rows together with each project's name and short sign into an in-memory sorted
' list and hands them out by position. Load_PROJEKT_USR_Liste must run first, and each load clears
' the earlier contents.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_USRListe
    Private lstPROJEKT_USR As New SortedList()

    Public Sub Load_PROJEKT_USR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim ix As Long

        lstPROJEKT_USR.Clear()

        On Error GoTo Err_Load_PROJEKT_USR_Liste

        ' The LEFT JOIN keeps rights rows without a matching PROJEKT row, such as a project-0 row,
        ' with PJname and PJkurzzeichen read from NULL. gSQLwhere follows the join, so it may also
        ' filter on PROJEKT columns.
        Dim strSQL As String = "SELECT " & gSQLlimit & " PROJEKT_USR.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen " & _
            "FROM PROJEKT_USR " & _
            " LEFT JOIN PROJEKT on PROJEKT_USR.PJUprojektnr = PROJEKT.PJprojektnr " & gSQLwhere
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        Dim drgo As OleDbDataReader = cmdSQL.ExecuteReader()

        Do While drgo.Read()
            ix += 1
            Dim clsPROJEKT_USR As New PROJEKT_USR()

            clsPROJEKT_USR.PJUprojektnr = CheckDBNull(drgo("PJUprojektnr"), enumObjectType.eLong)
            clsPROJEKT_USR.PJUbenutzer = CheckDBNull(drgo("PJUbenutzer"), enumObjectType.eString)
            clsPROJEKT_USR.PJUberechtigung = CheckDBNull(drgo("PJUberechtigung"), enumObjectType.eString)
            clsPROJEKT_USR._PJname = CheckDBNull(drgo("PJname"), enumObjectType.eString) 'Join -> PROJEKT
            clsPROJEKT_USR._PJkurzzeichen = CheckDBNull(drgo("PJkurzzeichen"), enumObjectType.eString) 'Join -> PROJEKT

            lstPROJEKT_USR.Add(ix, clsPROJEKT_USR)
        Loop

        drgo.Close()

        Exit Sub

Err_Load_PROJEKT_USR_Liste:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT_USR")

    End Sub

    Public Function Get_PROJEKT_USR(ByVal mPJUprojektnr As Long) As PROJEKT_USR
        Try
            ' Looks up by load position, with 1 for the first row read, not by project number; a
            ' missing position yields Nothing.
            Return lstPROJEKT_USR(mPJUprojektnr)
        Catch
            Return Nothing
        End Try
    End Function

    Public Property Count_PROJEKT_USR() As Long
        Get
            Return lstPROJEKT_USR.Count()
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
