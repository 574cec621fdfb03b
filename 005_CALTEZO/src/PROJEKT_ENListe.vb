' Loads rows of the PROJEKT_EN table into an in-memory sorted list of PROJEKT_EN objects and hands
' them out by position. Load_PROJEKT_EN_Liste must run first, because Get_PROJEKT_EN and
' Count_PROJEKT_EN only read the list it fills. Each load discards the previous contents.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_ENListe
    Private lstPROJEKT_EN As New SortedList()

    Public Sub Load_PROJEKT_EN_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim ix As Long

        ' The list is cleared before the error handler is armed, so a failed load leaves only the
        ' rows read before the failure.
        lstPROJEKT_EN.Clear()

        On Error GoTo Err_Load_PROJEKT_EN_Liste

        ' gSQLlimit goes between SELECT and the column list, for example "TOP 50". gSQLwhere is
        ' appended as it is, so it must carry its own WHERE or ORDER BY keyword, and empty strings
        ' select every row.
        Dim strSQL As String = "SELECT " & gSQLlimit & " * " & _
            "FROM PROJEKT_EN " & gSQLwhere
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        Dim drgo As OleDbDataReader = cmdSQL.ExecuteReader()

        Do While drgo.Read()
            ix += 1
            Dim clsPROJEKT_EN As New PROJEKT_EN()

            clsPROJEKT_EN.PEid = CheckDBNull(drgo("PEid"), enumObjectType.eLong)
            clsPROJEKT_EN.PEprojektnr = CheckDBNull(drgo("PEprojektnr"), enumObjectType.eLong)
            clsPROJEKT_EN.PEdatum = CheckDBNull(drgo("PEdatum"), enumObjectType.eDate)
            clsPROJEKT_EN.PEbetrag = CheckDBNull(drgo("PEbetrag"), enumObjectType.eDecimal)
            clsPROJEKT_EN.PEbemerkung = CheckDBNull(drgo("PEbemerkung"), enumObjectType.eString)
            clsPROJEKT_EN.PEloek = CheckDBNull(drgo("PEloek"), enumObjectType.eString)
            clsPROJEKT_EN.PEaeda = CheckDBNull(drgo("PEaeda"), enumObjectType.eDate)
            clsPROJEKT_EN.PEaeuser = CheckDBNull(drgo("PEaeuser"), enumObjectType.eString)
            clsPROJEKT_EN.PEerda = CheckDBNull(drgo("PEerda"), enumObjectType.eDate)
            clsPROJEKT_EN.PEeruser = CheckDBNull(drgo("PEeruser"), enumObjectType.eString)

            lstPROJEKT_EN.Add(ix, clsPROJEKT_EN)
        Loop

        drgo.Close()

        Exit Sub

Err_Load_PROJEKT_EN_Liste:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PROJEKT_EN")
        If Not drgo Is Nothing AndAlso Not drgo.IsClosed Then drgo.Close()

    End Sub

    ''' <summary>
    ''' The argument is matched against the running counter used as key at load time, not against
    ''' PEid, so 1 returns the first row read and a position outside 1..Count gives Nothing.
    ''' </summary>
    Public Function Get_PROJEKT_EN(ByVal mPEid As Long) As PROJEKT_EN
        Try
            Return lstPROJEKT_EN(mPEid)
        Catch
            Return Nothing
        End Try
    End Function

    Public Property Count_PROJEKT_EN() As Long
        Get
            Return lstPROJEKT_EN.Count()
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
