''' <summary>
''' Loads rows of the BAULOS table over the shared OleDb connection and keeps them in memory as
''' BAULOS objects for later lookup. Load_BAULOS_Liste must run first: it empties the list, builds
''' the query from the caller's fragments, and maps each row's columns onto a new BAULOS. Entries
''' are keyed by their load order (1, 2, 3, …), not by a column value. Get_BAULOS and Count_BAULOS
''' only read the list that the last load filled.
''' </summary>
Public Class BAULOSListe

    ''' <summary>
    ''' Holds the loaded records. The keys are Long sequence numbers, so iterating the list returns
    ''' the rows in the order the reader returned them.
    ''' </summary>
    Private lstBAULOS As New System.Collections.SortedList

'----------------------------------------------------------------

    'Sub        : Load_BAULOS_Liste
    'Purpose    : load all BAULOS values listet by key
    Public Sub Load_BAULOS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim your_CMD As System.Data.OleDb.OleDbCommand
        Dim your_Reader As System.Data.OleDb.OleDbDataReader
        Dim gSQLstring As String
        Dim aBAULOS As BAULOS
        ' Counts rows and serves as the list key. As a local Long it starts at 0 on every call, so
        ' the first row gets key 1.
        Dim aKundennummer As Long

        ' The list is cleared before the query runs. If the load fails, the list is left empty or
        ' holds only the rows read before the error.
        lstBAULOS.Clear()
        ' Any error from here on jumps to Err_Error. There the reader is closed and the error is
        ' shown, and the caller gets no exception.
        On Error GoTo Err_Error

        'set select from db
        gSQLstring = "SELECT " & gSQLlimit & " * FROM BAULOS " & gSQLwhere
        'create new object of command and connection
        your_CMD = New System.Data.OleDb.OleDbCommand(gSQLstring, GCON.syKonstanten.gCnn)
        'create new object of datareader and get data
        your_Reader = your_CMD.ExecuteReader()
        'read all datasets from your_reader
        Do While your_Reader.Read()
            'add counter equal some as some table entries
            aKundennummer = aKundennummer + 1
            aBAULOS = New BAULOS
            'set values of new class to actual values from your_reader
            aBAULOS.BLprojektnr = GCON.syFunktionen.CheckDBNull(your_Reader("BLprojektnr"), GCON.syKonstanten.enumObjectType.gFRMTlng)
            aBAULOS.BLbaulos = GCON.syFunktionen.CheckDBNull(your_Reader("BLbaulos"), GCON.syKonstanten.enumObjectType.gFRMTstr)
            aBAULOS.BLbemerkung = GCON.syFunktionen.CheckDBNull(your_Reader("BLbemerkung"), GCON.syKonstanten.enumObjectType.gFRMTstr)
            aBAULOS.BLanschrift = GCON.syFunktionen.CheckDBNull(your_Reader("BLanschrift"), GCON.syKonstanten.enumObjectType.gFRMTstr)

            aBAULOS.BLbaubeginn = GCON.syFunktionen.CheckDBNull(your_Reader("BLbaubeginn"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLrohbau = GCON.syFunktionen.CheckDBNull(your_Reader("BLrohbau"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLfenster = GCON.syFunktionen.CheckDBNull(your_Reader("BLfenster"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLinstall = GCON.syFunktionen.CheckDBNull(your_Reader("BLinstall"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLdach = GCON.syFunktionen.CheckDBNull(your_Reader("BLdach"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLfliesen = GCON.syFunktionen.CheckDBNull(your_Reader("BLfliesen"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLfertigdat = GCON.syFunktionen.CheckDBNull(your_Reader("BLfertigdat"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLbezug = GCON.syFunktionen.CheckDBNull(your_Reader("BLbezug"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLgarantie = GCON.syFunktionen.CheckDBNull(your_Reader("BLgarantie"), GCON.syKonstanten.enumObjectType.gFRMTdate)

            aBAULOS.BLgrundkosten = GCON.syFunktionen.CheckDBNull(your_Reader("BLgrundkosten"), GCON.syKonstanten.enumObjectType.gFRMTdec)
            aBAULOS.BLwbf = GCON.syFunktionen.CheckDBNull(your_Reader("BLwbf"), GCON.syKonstanten.enumObjectType.gFRMTdec)
            aBAULOS.BLwbffix = GCON.syFunktionen.CheckDBNull(your_Reader("BLwbffix"), GCON.syKonstanten.enumObjectType.gFRMTdec)
            aBAULOS.BLhwbwert = GCON.syFunktionen.CheckDBNull(your_Reader("BLhwbwert"), GCON.syKonstanten.enumObjectType.gFRMTdec)
            aBAULOS.BLhwbklasse = GCON.syFunktionen.CheckDBNull(your_Reader("BLhwbklasse"), GCON.syKonstanten.enumObjectType.gFRMTstr)

            aBAULOS.BLbaubeginnVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLbaubeginnVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLrohbauVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLrohbauVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLfensterVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLfensterVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLinstallVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLinstallVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLdachVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLdachVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLfliesenVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLfliesenVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLfertigdatVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLfertigdatVS"), GCON.syKonstanten.enumObjectType.gFRMTint)
            aBAULOS.BLbezugVS = GCON.syFunktionen.CheckDBNull(your_Reader("BLbezugVS"), GCON.syKonstanten.enumObjectType.gFRMTint)

            aBAULOS.BLsort = GCON.syFunktionen.CheckDBNull(your_Reader("BLsort"), GCON.syKonstanten.enumObjectType.gFRMTlng)
            aBAULOS.BLloek = GCON.syFunktionen.CheckDBNull(your_Reader("BLloek"), GCON.syKonstanten.enumObjectType.gFRMTstr)

            aBAULOS.BLaeda = GCON.syFunktionen.CheckDBNull(your_Reader("BLaeda"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLaeuser = GCON.syFunktionen.CheckDBNull(your_Reader("BLaeuser"), GCON.syKonstanten.enumObjectType.gFRMTstr)
            aBAULOS.BLerda = GCON.syFunktionen.CheckDBNull(your_Reader("BLerda"), GCON.syKonstanten.enumObjectType.gFRMTdate)
            aBAULOS.BLeruser = GCON.syFunktionen.CheckDBNull(your_Reader("BLeruser"), GCON.syKonstanten.enumObjectType.gFRMTstr)

            'add new item to BAULOS
            lstBAULOS.Add(aKundennummer, aBAULOS)
        Loop
        'close reader
        your_Reader.Close()
        ' Leaves before the label so that a successful load does not run the error handler.
        Exit Sub
Err_Error:
        ' The reader is Nothing if the failure happened before ExecuteReader returned, so it is
        ' checked before Close is called.
        If Not your_Reader Is Nothing AndAlso Not your_Reader.IsClosed Then your_Reader.Close()
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_BAULOS")

    End Sub

    ''' <summary>
    ''' Returns the record stored under the given key, which is the row's 1-based position in the
    ''' last load. It returns Nothing if no entry has that key or the lookup throws.
    ''' </summary>
    Public Function Get_BAULOS(ByVal mBLprojektnr As Long) As BAULOS

        Try
            Get_BAULOS = lstBAULOS.Item(mBLprojektnr)
        Catch
            Get_BAULOS = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Get reports how many rows the last load stored.
    ''' </summary>
    Public Property Count_BAULOS() As Long
        Get
            Return lstBAULOS.Count
        End Get
        Set(ByVal value As Long)
        End Set
    End Property
End Class
