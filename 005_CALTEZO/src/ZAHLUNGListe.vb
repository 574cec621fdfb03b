Imports GCON

Public Class ZAHLUNGListe
    ''' <summary>
    ''' Holds the loaded payments, keyed by a Long running counter (1, 2, 3, …) in the order rows
    ''' are read, not by any column value.
    ''' </summary>
    Private lstZAHLUNG As New SortedList
    Public Sub Load_ZAHLUNG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim l As Long

        ' Each load first empties the list, so it replaces earlier contents; if an error stops the
        ' load, rows read before the failure stay in the list.
        lstZAHLUNG.Clear()
        On Error GoTo Fehler
        ' gSQLlimit goes between SELECT and the column list (e.g. a row limit), and gSQLwhere
        ' follows the join. The left join keeps payments with no KONTOAZ match, and a payment
        ' matching several KONTOAZ rows appears once per match.
        Dim gSQL As String = String.Format("SELECT {0} ZAHLUNG.*, KONTOAZ.KTAibanDbt FROM ZAHLUNG left JOIN KONTOAZ on ZLGzahlungsnr = KTAzahlungsnr {1}",
                                           gSQLlimit, gSQLwhere)
        Dim cmd As New OleDb.OleDbCommand(gSQL, gCnn)

        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader

        While dr.Read
            ' l starts at 0, so the first row gets key 1.
            l = l + 1
            Dim mZAHLUNG As New ZAHLUNG

            mZAHLUNG.ZLGzahlungsnr = CheckDBNull(dr("ZLGzahlungsnr"), enumObjectType.LngType)
            mZAHLUNG.ZLGarechnungsnr = CheckDBNull(dr("ZLGarechnungsnr"), enumObjectType.LngType)
            mZAHLUNG.ZLGvertragsnr = CheckDBNull(dr("ZLGvertragsnr"), enumObjectType.LngType)
            mZAHLUNG.ZLGprojektnr = CheckDBNull(dr("ZLGprojektnr"), enumObjectType.LngType)
            mZAHLUNG.ZLGadnr = CheckDBNull(dr("ZLGadnr"), enumObjectType.LngType)
            mZAHLUNG.ZLGadnr2 = CheckDBNull(dr("ZLGadnr2"), enumObjectType.LngType)
            mZAHLUNG.ZLGdatum = CheckDBNull(dr("ZLGdatum"), enumObjectType.DatTimType)
            mZAHLUNG.ZLGtext = CheckDBNull(dr("ZLGtext"), enumObjectType.StrType)
            mZAHLUNG.ZLGbetrag = CheckDBNull(dr("ZLGbetrag"), enumObjectType.CurType)
            mZAHLUNG.ZLGart = CheckDBNull(dr("ZLGart"), enumObjectType.StrType)
            mZAHLUNG.ZLGloek = CheckDBNull(dr("ZLGloek"), enumObjectType.StrType)
            mZAHLUNG.ZLGaeda = CheckDBNull(dr("ZLGaeda"), enumObjectType.DatTimType)
            mZAHLUNG.ZLGaeuser = CheckDBNull(dr("ZLGaeuser"), enumObjectType.StrType)
            mZAHLUNG.ZLGerda = CheckDBNull(dr("ZLGerda"), enumObjectType.DatTimType)
            mZAHLUNG.ZLGeruser = CheckDBNull(dr("ZLGeruser"), enumObjectType.StrType)
            mZAHLUNG._KTAibanDbt = CheckDBNull(dr("KTAibanDbt"), enumObjectType.StrType)

            lstZAHLUNG.Add(l, mZAHLUNG)
        End While
        dr.Close()
        Exit Sub
Fehler:
        ' dr is Nothing if the error came before ExecuteReader returned. The error is shown to the
        ' user and not passed to the caller.
        If Not dr Is Nothing Then dr.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZAHLUNG")
    End Sub

    ''' <summary>
    ''' The argument is matched against the counter keys from Load_ZAHLUNG_Liste. An absent key or a
    ''' failing lookup gives Nothing.
    ''' </summary>
    Public Function Get_ZAHLUNG(ByVal mZLGzahlungsnr As Long) As ZAHLUNG
        Try
            Get_ZAHLUNG = lstZAHLUNG.Item(mZLGzahlungsnr)
        Catch
            Get_ZAHLUNG = Nothing
        End Try
    End Function

    Public Sub Clear_ZAHLUNG()
        lstZAHLUNG.Clear()
    End Sub

    ''' <summary>
    ''' The setter ignores its value, so the count always reflects the list.
    ''' </summary>
    Public Property Count_ZAHLUNG() As Long
        Get
            Count_ZAHLUNG = lstZAHLUNG.Count
        End Get
        Set(ByVal value As Long)
        End Set
    End Property

End Class
