''' <summary>
''' Loads rows of the PGMUPDATE table into an in-memory list of PGMUPDATE objects and hands them out
''' by position. Either load method empties the list, runs SELECT * with a caller-supplied tail, and
''' stores each row under a running number 1, 2, 3 … in reader order. Get_PGMUPDATE and
''' Count_PGMUPDATE only read that list, so a load must run first; until then Count is 0 and every
''' lookup returns Nothing. Errors never reach the caller: they end the load with a message box and
''' leave whatever rows were read.
''' </summary>
Public Class PGMUPDATEListe
    ''' <summary>
    ''' Keys are Long counters, so the sorted order equals the order the reader returned the rows.
    ''' </summary>
    Private lstPGMUPDATE As New SortedList

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Reads from the main connection; gSQLwhere follows the table name after a space, so it must
    ''' be empty (all rows) or a full clause such as "WHERE …" or "ORDER BY …".
    ''' </summary>
    Public Sub Load_PGMUPDATE_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim i As Long
        Dim clsPGMUPDATE As PGMUPDATE
        Dim cmACCESS As OleDb.OleDbCommand
        Dim rsACCESS As OleDb.OleDbDataReader
        Dim gSQL As String

        ' Clearing happens before error handling starts, so a failed load keeps the rows added
        ' before the failure, e.g. 3 entries if the fourth row fails.
        lstPGMUPDATE.Clear()

        On Error GoTo errHNDL
        gSQL = "SELECT * FROM PGMUPDATE " & gSQLwhere
        cmACCESS = New OleDb.OleDbCommand(gSQL, GCON.syKonstanten.gCnn)
        rsACCESS = cmACCESS.ExecuteReader

        While rsACCESS.Read() = True
            ' i starts at 0 each call because it is a local, so the first row gets key 1.
            i = i + 1
            clsPGMUPDATE = New PGMUPDATE

            ' Every column, including UPDindex, goes through CheckDBNull as a string.
            clsPGMUPDATE.UPDart = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDart"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDversion = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDversion"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfile = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfile"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDaction = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDaction"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDcode = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDcode"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield1 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield1"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDindex = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDindex"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield2 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield2"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield3 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield3"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield4 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield4"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield5 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield5"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield6 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield6"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDmemo = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDmemo"), GCON.syKonstanten.enumObjectType.IsString)

            ' Add throws on a duplicate key, which cannot happen here because i only grows.
            lstPGMUPDATE.Add(i, clsPGMUPDATE)
        End While
        rsACCESS.Close()

        Exit Sub
errHNDL:
        ' rsACCESS is Nothing when ExecuteReader itself failed, so the guard avoids closing a
        ' reader that never opened.
        If Not rsACCESS Is Nothing Then rsACCESS.Close()
        Call MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PGMUPDATE")
    End Sub
    ''' <summary>
    ''' Same mapping as Load_PGMUPDATE_Liste, but uses the template connection and qualifies the
    ''' table with the template database name.
    ''' </summary>
    Public Sub Load_PGMUPDATE_Liste_NEU(ByVal gSQLwhere As String)
        Dim i As Long
        Dim clsPGMUPDATE As PGMUPDATE
        Dim cmACCESS As OleDb.OleDbCommand
        Dim rsACCESS As OleDb.OleDbDataReader
        Dim gSQL As String

        lstPGMUPDATE.Clear()

        On Error GoTo errHNDL
        ' The backticks quote the database name, so names with unusual characters still form a
        ' valid table reference.
        gSQL = "SELECT * FROM `" & GCON.syKonstanten.gDBtemplate & "`.PGMUPDATE " & gSQLwhere
        cmACCESS = New OleDb.OleDbCommand(gSQL, GCON.syKonstanten.gCnnTemplate)
        rsACCESS = cmACCESS.ExecuteReader

        While rsACCESS.Read() = True
            i = i + 1
            clsPGMUPDATE = New PGMUPDATE

            clsPGMUPDATE.UPDart = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDart"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDversion = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDversion"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfile = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfile"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDaction = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDaction"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDcode = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDcode"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield1 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield1"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDindex = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDindex"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield2 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield2"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield3 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield3"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield4 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield4"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield5 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield5"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDfield6 = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDfield6"), GCON.syKonstanten.enumObjectType.IsString)
            clsPGMUPDATE.UPDmemo = GCON.syFunktionen.CheckDBNull(rsACCESS("UPDmemo"), GCON.syKonstanten.enumObjectType.IsString)

            lstPGMUPDATE.Add(i, clsPGMUPDATE)
        End While
        rsACCESS.Close()

        Exit Sub
errHNDL:
        If Not rsACCESS Is Nothing Then rsACCESS.Close()
        Call MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PGMUPDATE")
    End Sub
    ''' <summary>
    ''' The argument is the position key 1..Count from the last load, not a file value; any other
    ''' number returns Nothing.
    ''' </summary>
    Public Function Get_PGMUPDATE(ByVal mUPDfile As Long) As PGMUPDATE
        Try
            Return lstPGMUPDATE.Item(mUPDfile)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' The setter ignores the value, so the count only changes by loading.
    ''' </summary>
    Public Property Count_PGMUPDATE() As Long
        Get
            Return lstPGMUPDATE.Count
        End Get
        Set(value As Long)
            'keine Action
        End Set
    End Property
End Class
