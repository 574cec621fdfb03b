' Loads groups from the GRUPPE table, together with their project's name and short code, into an
' in-memory sorted list and hands them out by position. Load_GRUPPE_Liste must run before
' Get_GRUPPE or Count_GRUPPE return anything, and each load replaces the earlier contents. It
' reads through the shared connection gCnn and checks each row against the shared gProjektListe
' table.
Imports GCON.syKonstanten
Imports GCON.syFunktionen


Public Class GRUPPEListe
    ''' <summary>
    ''' Keyed by a running counter that starts at 1 in load order, not by any database column.
    ''' </summary>
    Private lstGRUPPE As New SortedList

    Public Sub New()
    End Sub

    Public Sub Load_GRUPPE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim oGRUPPE As GRUPPE
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dc As OleDb.OleDbDataReader
        Dim sSQL As String
        Dim iCounter As Long
        Dim dr() As DataRow

        'In neue Liste laden ...........................................
        lstGRUPPE.Clear()

        On Error GoTo Fehler

        ' Daten aus DB in neue Liste einlesen
        sSQL = "SELECT  GRUPPE.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen FROM GRUPPE LEFT JOIN PROJEKT on GRUPPE.GRPprojektnr = PROJEKT.PJprojektnr " & gSQLwhere
        cmd = New OleDb.OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        dc = cmd.ExecuteReader

        Do While dc.Read
            oGRUPPE = New GRUPPE
            oGRUPPE.GRPprojektnr = CheckDBNull(dc("GRPprojektnr"), enumObjectType.TypeLong)

            'Prüfen ob Grp zum Projekt gehört 
            dr = gProjektListe.Select("Projekt = " & oGRUPPE.GRPprojektnr)
            ' A group with project number 0 is always kept; for example, project 17 is kept only
            ' when gProjektListe has a row with Projekt = 17.
            If oGRUPPE.GRPprojektnr = 0 Or dr.Length > 0 Then

                ' The counter moves only for kept rows, so keys stay gapless.
                iCounter += 1
                oGRUPPE.GRPhgruppe = CheckDBNull(dc("GRPhgruppe"), enumObjectType.TypeString)
                oGRUPPE.GRPgruppe = CheckDBNull(dc("GRPgruppe"), enumObjectType.TypeString)
                oGRUPPE.GRPart = CheckDBNull(dc("GRPart"), enumObjectType.TypeString)
                oGRUPPE.GRPbezeichnung = CheckDBNull(dc("GRPbezeichnung"), enumObjectType.TypeString)
                oGRUPPE.GRPauto = CheckDBNull(dc("GRPauto"), enumObjectType.TypeString)
                oGRUPPE.GRPloek = CheckDBNull(dc("GRPloek"), enumObjectType.TypeString)
                oGRUPPE.GRPaeda = CheckDBNull(dc("GRPaeda"), enumObjectType.TypeDate)
                oGRUPPE.GRPaeuser = CheckDBNull(dc("GRPaeuser"), enumObjectType.TypeString)
                oGRUPPE.GRPerda = CheckDBNull(dc("GRPerda"), enumObjectType.TypeDate)
                oGRUPPE.GRPeruser = CheckDBNull(dc("GRPeruser"), enumObjectType.TypeString)

                oGRUPPE._PJname = CheckDBNull(dc("PJname"), enumObjectType.TypeString)
                oGRUPPE._PJkurzzeichen = CheckDBNull(dc("PJkurzzeichen"), enumObjectType.TypeString)

                lstGRUPPE.Add(iCounter, oGRUPPE)
            End If
        Loop
        dc.Close()
        Exit Sub

' Rows added before the failure stay in the list.
Fehler:
        If Not dc Is Nothing AndAlso Not dc.IsClosed Then dc.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GRUPPE")
    End Sub

    ''' <summary>
    ''' mGRPgruppe is the 1-based load position, not the group code.
    ''' </summary>
    Public Function Get_GRUPPE(ByVal mGRPgruppe As Long) As GRUPPE
        Try
            Get_GRUPPE = lstGRUPPE.Item(mGRPgruppe)

        Catch
            Get_GRUPPE = Nothing
        End Try

    End Function

    Public Property Count_GRUPPE() As Long
        Get
            Count_GRUPPE = lstGRUPPE.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

End Class
