Imports GCON
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class DOK_ADListe

    ''' <summary>
    ''' Rows from the last load, keyed by their 1-based read order (gCount), not by any column
    ''' value.
    ''' </summary>
    Private lstDOK_AD As New SortedList

    ''' <summary>
    ''' gSQLlimit is placed between SELECT and *, and gSQLwhere is appended after the join, both as
    ''' given, so an empty argument simply drops that part.
    ''' </summary>
    Public Sub Load_DOK_AD_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim TmpDOK_AD As DOK_AD

        Dim gC As OleDb.OleDbCommand
        Dim gR As OleDb.OleDbDataReader

        Dim gSQL As String

        Dim gCount As Long
        'clear List
        lstDOK_AD.Clear()

        On Error GoTo Load_DOK_AD_Liste_Error

        gSQL =
            "SELECT " & gSQLlimit & " * " &
            "FROM DOK_AD " &
            "INNER JOIN SYSTORE ON DOK_AD.DADstoreid = SYSTORE.STstoreid " &
            gSQLwhere

        gC = New OleDb.OleDbCommand(gSQL, syKonstanten.gCnn)
        gR = gC.ExecuteReader()

        Do While gR.Read
            gCount = gCount + 1

            TmpDOK_AD = New DOK_AD()

            TmpDOK_AD.DADadnr = CheckDBNull(gR("DADadnr"), enumObjectType.VTLng)
            TmpDOK_AD.DADstoreid = CheckDBNull(gR("DADstoreid"), enumObjectType.VTLng)
            TmpDOK_AD.DADloek = CheckDBNull(gR("DADloek"), enumObjectType.VTStr)

            TmpDOK_AD.DADaeda = CheckDBNull(gR("DADaeda"), enumObjectType.VTDate)
            TmpDOK_AD.DADaeuser = CheckDBNull(gR("DADaeuser"), enumObjectType.VTStr)
            TmpDOK_AD.DADerda = CheckDBNull(gR("DADerda"), enumObjectType.VTDate)
            TmpDOK_AD.DADeruser = CheckDBNull(gR("DADeruser"), enumObjectType.VTStr)

            ' The first row read gets key 1, the second key 2, and so on.
            lstDOK_AD.Add(gCount, TmpDOK_AD)

        Loop

        gR.Close()

        Exit Sub

Load_DOK_AD_Liste_Error:
        ' The reader is closed here too, so a failed read does not leave it open.
        If gR IsNot Nothing Then gR.Close()
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Load_DOK_AD")
        Exit Sub

    End Sub

    Public Function Get_DOK_AD(
            ByVal mDADadnr As Long) As DOK_AD

        Try
            ' The key matches the read-order number given at Add, so 1 returns the first loaded
            ' row; any exception yields Nothing.
            Return lstDOK_AD.Item(mDADadnr)
        Catch
            Return Nothing
        End Try

    End Function


    Public Property Count_DOK_AD() As Long

        Get
            ' Equals the number of rows read by the last load.
            Return lstDOK_AD.Count
        End Get
        Set(ByVal Value As Long)

        End Set

    End Property


End Class
