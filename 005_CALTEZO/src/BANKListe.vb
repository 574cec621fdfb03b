Imports System.ComponentModel

Imports GCON
Imports GCON.syKonstanten
Imports System.Data.OleDb
Imports System.Collections.Generic

Public Class BANKListe
    Private lstBANK As New SortedList

    Public Sub Load_BANK_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim longzaehler As Long

        ' Clearing first means every call replaces the earlier contents, and if a later step fails
        ' the list holds only the rows read before the failure.
        lstBANK.Clear()

        On Error GoTo L0

        Dim mBANK As BANK

        Dim gSQL As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader

        ' For example, gSQLlimit "TOP 5" and gSQLwhere "WHERE BLZort = 'X'" give "SELECT TOP 5 *
        ' FROM BANK WHERE BLZort = 'X'"; empty strings select every row.
        gSQL = "SELECT " & gSQLlimit & " * FROM BANK " & gSQLwhere
        cmd = New OleDbCommand(gSQL, gCnn)

        rs = cmd.ExecuteReader()

        While rs.Read

            longzaehler = longzaehler + 1

            mBANK = New BANK

            mBANK.BLZblz = syFunktionen.CheckDBNull(rs.Item("BLZblz"), enumObjectType.StrType)
            mBANK.BLZBIC = syFunktionen.CheckDBNull(rs.Item("BLZBIC"), enumObjectType.StrType)
            mBANK.BLZname1 = syFunktionen.CheckDBNull(rs.Item("BLZname1"), enumObjectType.StrType)
            mBANK.BLZname2 = syFunktionen.CheckDBNull(rs.Item("BLZname2"), enumObjectType.StrType)
            mBANK.BLZland = syFunktionen.CheckDBNull(rs.Item("BLZland"), enumObjectType.StrType)
            mBANK.BLZplz = syFunktionen.CheckDBNull(rs.Item("BLZplz"), enumObjectType.StrType)
            mBANK.BLZort = syFunktionen.CheckDBNull(rs.Item("BLZort"), enumObjectType.StrType)

            ' Keys are 1, 2, 3 and so on in reader order, not bank codes.
            lstBANK.Add(longzaehler, mBANK)

        End While

        rs.Close()

        Exit Sub
L0:
        If rs IsNot Nothing Then rs.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_BANK")

    End Sub

    ''' <summary>
    ''' The argument is matched against those counter keys, so 2 returns the second row loaded;
    ''' Nothing comes back when no entry matches.
    ''' </summary>
    Public Function Get_BANK(mBLZblz As Long) As BANK
        Try
            Get_BANK = lstBANK.Item(mBLZblz)
        Catch
            Get_BANK = Nothing
        End Try
    End Function

    Public Property Count_BANK() As Long
        Get
            Return lstBANK.Count
        End Get
        Set(value As Long)
        End Set
    End Property

End Class
