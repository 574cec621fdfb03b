Imports GCON

Public Class ER_EINBEHALTEListe

    ''' <summary>
    ''' Holds the rows from the most recent load, keyed by their 1-based read position (a Long), not
    ''' by any column value.
    ''' </summary>
    Private lstER_EINBEHALTE As SortedList

    Public Sub New()

        lstER_EINBEHALTE = New SortedList

    End Sub

    ''' <summary>
    ''' Builds the query by text concatenation, with gSQLlimit placed between SELECT and the column
    ''' list and gSQLwhere appended after the table name. Each row read becomes one ER_EINBEHALTE
    ''' entry. On any error, a message box shows the error number and text, and the list keeps
    ''' whatever rows were added before the failure.
    ''' </summary>
    Public Sub Load_ER_EINBEHALTE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim i As Long

        ' Clearing happens before the error handler is active, so every call starts from an empty
        ' list rather than adding to the previous load.
        lstER_EINBEHALTE.Clear()

        On Error GoTo errLoadER_EINBEHALTE

        Dim cER_EINBEHALTE As ER_EINBEHALTE
        Dim cmd As OleDb.OleDbCommand
        Dim rst As OleDb.OleDbDataReader = Nothing

        Dim gSQLString As String = "SELECT " & gSQLlimit & " * FROM ER_EINBEHALTE " & gSQLwhere
        cmd = New OleDb.OleDbCommand(gSQLString, GCON.syKonstanten.gCnn)
        rst = cmd.ExecuteReader

        While rst.Read
            ' i starts at 0, so rows get keys 1, 2, 3 in reader order; three returned rows give
            ' keys 1 to 3.
            i = i + 1
            cER_EINBEHALTE = New ER_EINBEHALTE

            cER_EINBEHALTE.EREwvnr = syFunktionen.CheckDBNull(rst.Item("EREwvnr"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREposnr = syFunktionen.CheckDBNull(rst.Item("EREposnr"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREeavorlagenr = syFunktionen.CheckDBNull(rst.Item("EREeavorlagenr"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREeanr = syFunktionen.CheckDBNull(rst.Item("EREeanr"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREprojektnr = syFunktionen.CheckDBNull(rst.Item("EREprojektnr"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREadnr = syFunktionen.CheckDBNull(rst.Item("EREadnr"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREbezeichnung = syFunktionen.CheckDBNull(rst.Item("EREbezeichnung"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREabzugsart = syFunktionen.CheckDBNull(rst.Item("EREabzugsart"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREberbas = syFunktionen.CheckDBNull(rst.Item("EREberbas"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREtage = syFunktionen.CheckDBNull(rst.Item("EREtage"), syKonstanten.enumObjectType.clng)
            cER_EINBEHALTE.EREproz = syFunktionen.CheckDBNull(rst.Item("EREproz"), syKonstanten.enumObjectType.cdec)
            cER_EINBEHALTE.EREbetrag = syFunktionen.CheckDBNull(rst.Item("EREbetrag"), syKonstanten.enumObjectType.cdec)
            cER_EINBEHALTE.EREdatbezahlt = syFunktionen.CheckDBNull(rst.Item("EREdatbezahlt"), syKonstanten.enumObjectType.cdat)
            cER_EINBEHALTE.EREloek = syFunktionen.CheckDBNull(rst.Item("EREloek"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREstatus = syFunktionen.CheckDBNull(rst.Item("EREstatus"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREust = syFunktionen.CheckDBNull(rst.Item("EREust"), syKonstanten.enumObjectType.cdec)
            cER_EINBEHALTE.EREbrutto = syFunktionen.CheckDBNull(rst.Item("EREbrutto"), syKonstanten.enumObjectType.cdec)
            cER_EINBEHALTE.EREaeda = syFunktionen.CheckDBNull(rst.Item("EREaeda"), syKonstanten.enumObjectType.cdat)
            cER_EINBEHALTE.EREaeuser = syFunktionen.CheckDBNull(rst.Item("EREaeuser"), syKonstanten.enumObjectType.cstr)
            cER_EINBEHALTE.EREerda = syFunktionen.CheckDBNull(rst.Item("EREerda"), syKonstanten.enumObjectType.cdat)
            cER_EINBEHALTE.EREeruser = syFunktionen.CheckDBNull(rst.Item("EREeruser"), syKonstanten.enumObjectType.cstr)

            ' Because the counter only increases, keys never repeat and Add cannot fail on a
            ' duplicate key.
            lstER_EINBEHALTE.Add(i, cER_EINBEHALTE)
        End While
        rst.Close()

        Exit Sub
errLoadER_EINBEHALTE:
        ' rst is still Nothing if the failure happened before ExecuteReader, so both checks are
        ' needed before closing.
        If Not rst Is Nothing AndAlso Not rst.IsClosed Then rst.Close()

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER_EINBEHALTE")

    End Sub

    ''' <summary>
    ''' Looks up by the read-position key, so passing 2 returns the second row read, whatever its
    ''' EREwvnr is. A position with no row yields Nothing.
    ''' </summary>
    Public Function Get_ER_EINBEHALTE(ByVal mEREwvnr As Long) As ER_EINBEHALTE
        Try
            Get_ER_EINBEHALTE = lstER_EINBEHALTE.Item(mEREwvnr)
        Catch
            Get_ER_EINBEHALTE = Nothing
        End Try
    End Function


    ''' <summary>
    ''' After a load, the count equals the highest key, so positions 1 to Count are valid for
    ''' Get_ER_EINBEHALTE.
    ''' </summary>
    Public Property Count_ER_EINBEHALTE() As Long
        Get
            Count_ER_EINBEHALTE = lstER_EINBEHALTE.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property


End Class
