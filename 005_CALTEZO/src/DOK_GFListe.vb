Option Explicit On

Imports System.Data.OleDb
Imports GCON

''' <summary>
''' Loads document records joined with their store's title and description into an in-memory sorted
''' list, then serves lookups and a count from it. Load_DOK_GF_Liste must run first, because
''' Get_DOK_GF and Count_DOK_GF only read the list that it fills.
''' </summary>
Public Class DOK_GFListe
    ''' <summary>
    ''' Keys are the Long load positions 1, 2, 3 and so on, and the values are DOK_GF objects.
    ''' </summary>
    Private lstDOK_GF As SortedList

    Public Sub New()
        Me.lstDOK_GF = New SortedList
    End Sub

    Public Sub Load_DOK_GF_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim aa As Long

        ' Clearing first means each call replaces the previous load instead of adding to it.
        Me.lstDOK_GF.Clear()

        On Error GoTo Load_DOK_GF_Error

        Dim cGF As DOK_GF
        Dim DOK_cmd As OleDbCommand
        Dim DOK_rdr As OleDbDataReader

        ' Both arguments are pasted into the SQL as they are, so gSQLlimit has to fit between
        ' SELECT and * and gSQLwhere has to follow the join.
        Dim cmdString As String = "SELECT " & gSQLlimit & " * FROM DOK_GF" & _
                                  " INNER JOIN SYSTORE ON DOK_GF.DGFstoreid = SYSTORE.STstoreid " & _
                                  gSQLwhere

        DOK_cmd = New OleDbCommand(cmdString, syKonstanten.gCnn)

        DOK_rdr = DOK_cmd.ExecuteReader()
        While DOK_rdr.Read()
            ' The counter starts at 0, so the first row gets key 1 and the third row gets key 3.
            aa = aa + 1

            cGF = New DOK_GF

            cGF.DGFgfnummer = syFunktionen.CheckDBNull(DOK_rdr("DGFgfnummer"), syKonstanten.enumObjectType.VTlong)
            cGF.DGFstoreid = syFunktionen.CheckDBNull(DOK_rdr("DGFstoreid"), syKonstanten.enumObjectType.VTlong)
            cGF.DGFloek = syFunktionen.CheckDBNull(DOK_rdr("DGFloek"), syKonstanten.enumObjectType.VTString)
            cGF.DGFaeda = syFunktionen.CheckDBNull(DOK_rdr("DGFaeda"), syKonstanten.enumObjectType.VTDate)
            cGF.DGFaeuser = syFunktionen.CheckDBNull(DOK_rdr("DGFaeuser"), syKonstanten.enumObjectType.VTString)
            cGF.DGFerda = syFunktionen.CheckDBNull(DOK_rdr("DGFerda"), syKonstanten.enumObjectType.VTDate)
            cGF.DGFeruser = syFunktionen.CheckDBNull(DOK_rdr("DGFeruser"), syKonstanten.enumObjectType.VTString)

            cGF._STtitel = syFunktionen.CheckDBNull(DOK_rdr("STtitel"), syKonstanten.enumObjectType.VTString)
            cGF._STdescription = syFunktionen.CheckDBNull(DOK_rdr("STdescription"), syKonstanten.enumObjectType.VTString)

            Me.lstDOK_GF.Add(aa, cGF)
        End While

        DOK_rdr.Close()

        Exit Sub

' On an error the reader stays open, and rows added before the failure remain in the list.
Load_DOK_GF_Error:

        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_DOK_GF")

    End Sub

    ''' <summary>
    ''' The lookup uses the load position and not the DGFgfnummer value, so asking for 2 returns the
    ''' second row read.
    ''' </summary>
    Public Function Get_DOK_GF(ByVal mDGFgfnummer As Long) As DOK_GF
        Try
            Get_DOK_GF = CType(lstDOK_GF(mDGFgfnummer), DOK_GF)
        Catch
            Get_DOK_GF = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter ignores its value, so the count always comes from the list.
    ''' </summary>
    Public Property Count_DOK_GF() As Long
        Get
            Count_DOK_GF = lstDOK_GF.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
