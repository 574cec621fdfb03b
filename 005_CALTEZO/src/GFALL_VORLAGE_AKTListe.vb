''' <summary>
''' Loads rows of the GFALL_VORLAGE_AKT table into an in-memory SortedList of GFALL_VORLAGE_AKT
''' objects and hands them back by key. Load_GFALL_VORLAGE_AKT_Liste must run first, because it
''' fills the list that Get_GFALL_VORLAGE_AKT and Count_GFALL_VORLAGE_AKT read. Keys are the running
''' read position, and each load rebuilds the list from scratch.
''' </summary>
Public Class GFALL_VORLAGE_AKTListe
    Private lstGFALL_VORLAGE_AKT As New SortedList

    Public Sub Load_GFALL_VORLAGE_AKT_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim lngI As Long

        ' Each load replaces the earlier contents instead of appending to them.
        lstGFALL_VORLAGE_AKT.Clear()

        On Error GoTo fehlerhaft
        Dim neu As GFALL_VORLAGE_AKT
        Dim myCmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader
        Dim mySQL As String
        ' gSQLlimit goes between SELECT and the column star, and gSQLwhere goes after the table
        ' name, so both are raw SQL fragments that must combine into valid SQL.
        mySQL = "SELECT " & gSQLlimit & " * FROM GFALL_VORLAGE_AKT " & gSQLwhere

        'lstGFALL_VORLAGE_AKT anlegen und mit Daten aus DB fuellen
        myCmd = New OleDb.OleDbCommand(mySQL, GCON.syKonstanten.gCnn)
        myReader = myCmd.ExecuteReader()
        While myReader.Read() = True
            ' The counter rises before Add, so keys start at 1: three rows read give keys 1, 2 and
            ' 3 in read order.
            lngI += 1
            neu = New GFALL_VORLAGE_AKT
            neu.GVAgfvorlagenr = GCON.syFunktionen.CheckDBNull(myReader("GVAgfvorlagenr"), GCON.syKonstanten.enumObjectType.ot_Long)
            neu.GVApos = GCON.syFunktionen.CheckDBNull(myReader("GVApos"), GCON.syKonstanten.enumObjectType.ot_Long)
            neu.GVAbezeichnung = GCON.syFunktionen.CheckDBNull(myReader("GVAbezeichnung"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAart = GCON.syFunktionen.CheckDBNull(myReader("GVAart"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAvorlagedok = GCON.syFunktionen.CheckDBNull(myReader("GVAvorlagedok"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAsubdir_dokabl = GCON.syFunktionen.CheckDBNull(myReader("GVAsubdir_dokabl"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVApgm = GCON.syFunktionen.CheckDBNull(myReader("GVApgm"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAjournal = GCON.syFunktionen.CheckDBNull(myReader("GVAjournal"), GCON.syKonstanten.enumObjectType.ot_Integer)
            neu.GVAloek = GCON.syFunktionen.CheckDBNull(myReader("GVAloek"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAaeda = GCON.syFunktionen.CheckDBNull(myReader("GVAaeda"), GCON.syKonstanten.enumObjectType.ot_Date)
            neu.GVAaeuser = GCON.syFunktionen.CheckDBNull(myReader("GVAaeuser"), GCON.syKonstanten.enumObjectType.ot_String)
            neu.GVAerda = GCON.syFunktionen.CheckDBNull(myReader("GVAerda"), GCON.syKonstanten.enumObjectType.ot_Date)
            neu.GVAeruser = GCON.syFunktionen.CheckDBNull(myReader("GVAeruser"), GCON.syKonstanten.enumObjectType.ot_String)
            lstGFALL_VORLAGE_AKT.Add(lngI, neu)
        End While
        myReader.Close()
        Exit Sub

fehlerhaft:
        ' On any failure the reader is closed if still open and the error is shown, and rows added
        ' before the failure stay in the list.
        If Not myReader Is Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_VORLAGE_AKT")
    End Sub

    Function Get_GFALL_VORLAGE_AKT(ByVal mGVAgfvorlagenr As Long) As GFALL_VORLAGE_AKT
        Try 'fehlerhaft
            ' The argument is used as the list key, so it matches the read position set by Load.
            ' An absent key or any error returns Nothing.
            Get_GFALL_VORLAGE_AKT = CType(lstGFALL_VORLAGE_AKT(mGVAgfvorlagenr), GFALL_VORLAGE_AKT)
        Catch
            Get_GFALL_VORLAGE_AKT = Nothing
        End Try
    End Function

    Public Property Count_GFALL_VORLAGE_AKT() As Long
        Get
            ' Gives how many rows the last load added.
            Count_GFALL_VORLAGE_AKT = lstGFALL_VORLAGE_AKT.Count()
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property


End Class
