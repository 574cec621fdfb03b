Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports System.Data.OleDb

Public Class DOK_MNGListe
    ''' <summary>
    ''' Holds the rows of the last load, keyed by their position in the result set; each load
    ''' replaces the whole contents.
    ''' </summary>
    Private lstDOK_MNG As SortedList = New SortedList

    Public Sub Load_DOK_MNG_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim i As Long

        ' Clearing first means that after this call the list holds only rows read by this query,
        ' or nothing if it returns no rows.
        lstDOK_MNG.Clear()

        ' Any error from here on jumps to errLoad, where the message box is shown; rows added
        ' before the failure stay in the list.
        On Error GoTo errLoad

        Dim DOK_MNG As DOK_MNG
        Dim strSQL As String

        ' Both arguments are inserted verbatim, so "TOP 10" and "ORDER BY DMGmngid" give "SELECT
        ' TOP 10 * FROM DOK_MNG INNER JOIN SYSTORE ON ... ORDER BY DMGmngid"; passing empty
        ' strings selects every joined row.
        strSQL = "SELECT " & gSQLlimit & " * FROM DOK_MNG INNER JOIN SYSTORE ON DOK_MNG.DMGstoreid = SYSTORE.STstoreid " &
            gSQLwhere
        Dim cmd As New OleDbCommand(strSQL, gCnn)

        Dim aReader As OleDbDataReader = cmd.ExecuteReader()

        Do While aReader.Read()
            i = i + 1
            DOK_MNG = New DOK_MNG
            DOK_MNG.DMGmngid = CheckDBNull(aReader.Item("DMGmngid"), enumObjectType.clnglng)
            DOK_MNG.DMGstoreid = CheckDBNull(aReader.Item("DMGstoreid"), enumObjectType.clnglng)
            DOK_MNG.DMGloek = CheckDBNull(aReader.Item("DMGloek"), enumObjectType.cclstring)
            DOK_MNG.DMGaeda = CheckDBNull(aReader.Item("DMGaeda"), enumObjectType.clngdate)
            DOK_MNG.DMGaeuser = CheckDBNull(aReader.Item("DMGaeuser"), enumObjectType.cclstring)
            DOK_MNG.DMGerda = CheckDBNull(aReader.Item("DMGerda"), enumObjectType.clngdate)
            DOK_MNG.DMGeruser = CheckDBNull(aReader.Item("DMGeruser"), enumObjectType.cclstring)

            ' These underscore fields are filled from the joined SYSTORE row, not from DOK_MNG.
            DOK_MNG._STtitel = CheckDBNull(aReader.Item("STtitel"), enumObjectType.cclstring)
            DOK_MNG._STdescription = CheckDBNull(aReader.Item("STdescription"), enumObjectType.cclstring)
            DOK_MNG._STfilename = CheckDBNull(aReader.Item("STfilename"), enumObjectType.cclstring)

            ' The key is the row counter, so the first row read gets key 1, the second key 2, and
            ' so on.
            lstDOK_MNG.Add(i, DOK_MNG)
            DOK_MNG = Nothing
        Loop
        aReader.Close()

        Exit Sub
errLoad:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_MNG")
    End Sub

    Public Function Get_DOK_MNG(mDMGmngid As Long) As DOK_MNG
        Try
            ' The non-generic SortedList returns Nothing for a key it does not hold, and the Catch
            ' turns any exception into Nothing as well.
            Get_DOK_MNG = CType((lstDOK_MNG.Item(mDMGmngid)), DOK_MNG)
        Catch
            Get_DOK_MNG = Nothing
        End Try
    End Function

    Public Property Count_DOK_MNG() As Long
        Get
            Count_DOK_MNG = lstDOK_MNG.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
