Imports GCON

Public Class ZAHLUNGListe
    Private lstZAHLUNG As New SortedList
    Public Sub Load_ZAHLUNG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim l As Long

        lstZAHLUNG.Clear()
        On Error GoTo Fehler
        Dim gSQL As String = String.Format("SELECT {0} ZAHLUNG.*, KONTOAZ.KTAibanDbt FROM ZAHLUNG left JOIN KONTOAZ on ZLGzahlungsnr = KTAzahlungsnr {1}",
                                           gSQLlimit, gSQLwhere)
        Dim cmd As New OleDb.OleDbCommand(gSQL, gCnn)

        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader

        While dr.Read
            l = l + 1
            Dim Dummy As New ZAHLUNG

            Dummy.ZLGzahlungsnr = CheckDBNull(dr("ZLGzahlungsnr"), enumObjectType.LngType)
            Dummy.ZLGarechnungsnr = CheckDBNull(dr("ZLGarechnungsnr"), enumObjectType.LngType)
            Dummy.ZLGvertragsnr = CheckDBNull(dr("ZLGvertragsnr"), enumObjectType.LngType)
            Dummy.ZLGprojektnr = CheckDBNull(dr("ZLGprojektnr"), enumObjectType.LngType)
            Dummy.ZLGadnr = CheckDBNull(dr("ZLGadnr"), enumObjectType.LngType)
            Dummy.ZLGadnr2 = CheckDBNull(dr("ZLGadnr2"), enumObjectType.LngType)
            Dummy.ZLGdatum = CheckDBNull(dr("ZLGdatum"), enumObjectType.DatTimType)
            Dummy.ZLGtext = CheckDBNull(dr("ZLGtext"), enumObjectType.StrType)
            Dummy.ZLGbetrag = CheckDBNull(dr("ZLGbetrag"), enumObjectType.CurType)
            Dummy.ZLGart = CheckDBNull(dr("ZLGart"), enumObjectType.StrType)
            Dummy.ZLGloek = CheckDBNull(dr("ZLGloek"), enumObjectType.StrType)
            Dummy.ZLGaeda = CheckDBNull(dr("ZLGaeda"), enumObjectType.DatTimType)
            Dummy.ZLGaeuser = CheckDBNull(dr("ZLGaeuser"), enumObjectType.StrType)
            Dummy.ZLGerda = CheckDBNull(dr("ZLGerda"), enumObjectType.DatTimType)
            Dummy.ZLGeruser = CheckDBNull(dr("ZLGeruser"), enumObjectType.StrType)
            Dummy._KTAibanDbt = CheckDBNull(dr("KTAibanDbt"), enumObjectType.StrType)

            lstZAHLUNG.Add(l, Dummy)
        End While
        dr.Close()
        Exit Sub
Fehler:
        If Not dr Is Nothing Then dr.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZAHLUNG")
    End Sub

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

    Public Property Count_ZAHLUNG() As Long
        Get
            Count_ZAHLUNG = lstZAHLUNG.Count
        End Get
        Set(ByVal value As Long)
        End Set
    End Property

End Class
