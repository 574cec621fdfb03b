Option Strict Off
Option Explicit On


Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class MVERTRAG_ZAListe

    ''' <summary>
    ''' Keys are the running row numbers 1, 2, 3… assigned in Load. The SortedList therefore keeps
    ''' the rows in the order the reader returned them.
    ''' </summary>
    Private lstMVERTRAG_ZA As New SortedList

    ''' <summary>
    ''' gSQLlimit goes between SELECT and *, and gSQLwhere goes after the table name. For example,
    ''' "TOP 10" and "WHERE MVZvertragsnr = 5" give SELECT TOP 10 * FROM MVERTRAG_ZA WHERE
    ''' MVZvertragsnr = 5.
    ''' </summary>
    Sub Load_MVERTRAG_ZA_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim SetCnt As Long
        Dim cClass As MVERTRAG_ZA
        Dim cmdl As OleDb.OleDbCommand
        Dim Rdr As OleDb.OleDbDataReader

        ' The list is cleared before the query runs. After a failed load it holds only the rows
        ' read before the error.
        lstMVERTRAG_ZA.Clear()

        On Error GoTo ErrTrap

        Dim strSQL As String

        strSQL = "SELECT " & gSQLlimit & " * FROM MVERTRAG_ZA " & gSQLwhere

        cmdl = New OleDb.OleDbCommand(strSQL, gCnn)
        Rdr = cmdl.ExecuteReader

        Do While Rdr.Read
            SetCnt += 1

            cClass = New MVERTRAG_ZA
            cClass.MVZvertragsnr = CheckDBNull(Rdr("MVZvertragsnr"), enumObjectType.TypeLong)
            cClass.MVZmonat = CheckDBNull(Rdr("MVZmonat"), enumObjectType.TypeDate)
            cClass.MVZposnr = CheckDBNull(Rdr("MVZposnr"), enumObjectType.TypeLong)
            cClass.MVZdatum = CheckDBNull(Rdr("MVZdatum"), enumObjectType.TypeDate)
            cClass.MVZbetrag = CheckDBNull(Rdr("MVZbetrag"), enumObjectType.TypeDecimal)
            cClass.MVZbeleg = CheckDBNull(Rdr("MVZbeleg"), enumObjectType.StrTrim)
            cClass.MVZbemerkungen = CheckDBNull(Rdr("MVZbemerkungen"), enumObjectType.StrTrim)
            cClass.MVZausbuchkz = CheckDBNull(Rdr("MVZausbuchkz"), enumObjectType.TypeLong)
            cClass.MVZaeda = CheckDBNull(Rdr("MVZaeda"), enumObjectType.TypeDate)
            cClass.MVZaeuser = CheckDBNull(Rdr("MVZaeuser"), enumObjectType.StrTrim)
            cClass.MVZerda = CheckDBNull(Rdr("MVZerda"), enumObjectType.TypeDate)
            cClass.MVZeruser = CheckDBNull(Rdr("MVZeruser"), enumObjectType.StrTrim)
            ' The key is SetCnt, the row position, not any column value.
            lstMVERTRAG_ZA.Add(SetCnt, cClass)
        Loop

        Rdr.Close()

        Exit Sub

ErrTrap:
        ' Closing the reader frees gCnn for later commands. The error is then shown, and the rows
        ' loaded so far stay in the list.
        If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_ZA")

    End Sub

    ''' <summary>
    ''' The argument is looked up as a row position key, not as a contract number. For example,
    ''' passing 1 returns the first row loaded. A non-generic SortedList returns Nothing for a
    ''' missing key.
    ''' </summary>
    Function Get_MVERTRAG_ZA(ByVal mMVZvertragsnr As Long) As MVERTRAG_ZA
        Try
            Get_MVERTRAG_ZA = CType(lstMVERTRAG_ZA.Item(mMVZvertragsnr), MVERTRAG_ZA)
        Catch
            Get_MVERTRAG_ZA = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter does nothing, so the count always reflects the loaded list.
    ''' </summary>
    Public Property Count_MVERTRAG_ZA() As Long
        Get
            Count_MVERTRAG_ZA = lstMVERTRAG_ZA.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
