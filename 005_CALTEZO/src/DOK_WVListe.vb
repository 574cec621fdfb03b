Imports System.Data.OleDb
Imports GCON

Public Class DOK_WVListe
    ''' <summary>
    ''' Holds the rows of the last load, keyed by a Long counter that starts at 1 and follows the
    ''' reader order, not any column value.
    ''' </summary>
    Private lstDOK_WV As New SortedList
    Sub New()

    End Sub
    ''' <summary>
    ''' Replaces the list with every DOK_WV row joined to its SYSTORE row. gSQLlimit goes between
    ''' SELECT and *, e.g. "TOP 10", and gSQLwhere is appended after the join, so it must carry its
    ''' own WHERE keyword.
    ''' </summary>
    Public Sub Load_DOK_WV_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim lcount As Long
        Dim gDOK_WV As DOK_WV

        ' Clearing first means a load that fails partway leaves only the rows read before the
        ' error.
        lstDOK_WV.Clear()
        On Error GoTo Fehler

        Dim gSQL As String
        gSQL = "SELECT " & gSQLlimit & " * FROM DOK_WV INNER JOIN SYSTORE ON DOK_WV.DWVstoreid = SYSTORE.STstoreid " & gSQLwhere
        Dim oCmd = New OleDbCommand(gSQL, syKonstanten.gCnn)
        Dim oRS As OleDbDataReader

        oRS = oCmd.ExecuteReader

        While oRS.Read()
            lcount = lcount + 1
            gDOK_WV = New DOK_WV()

            ' CheckDBNull turns database nulls into a value of the named type before each
            ' conversion.
            gDOK_WV.DWVwvnr = CLng(syFunktionen.CheckDBNull(oRS("DWVwvnr"), syKonstanten.enumObjectType.enmtLong))
            gDOK_WV.DWVstoreid = CLng(syFunktionen.CheckDBNull(oRS("DWVstoreid"), syKonstanten.enumObjectType.enmtLong))
            gDOK_WV.DWVloek = CStr(syFunktionen.CheckDBNull(oRS("DWVloek"), syKonstanten.enumObjectType.enmtString))
            gDOK_WV.DWVaeda = CDate(syFunktionen.CheckDBNull(oRS("DWVaeda"), syKonstanten.enumObjectType.enmtDate))
            gDOK_WV.DWVaeuser = CStr(syFunktionen.CheckDBNull(oRS("DWVaeuser"), syKonstanten.enumObjectType.enmtString))
            gDOK_WV.DWVerda = CDate(syFunktionen.CheckDBNull(oRS("DWVerda"), syKonstanten.enumObjectType.enmtDate))
            gDOK_WV.DWVeruser = CStr(syFunktionen.CheckDBNull(oRS("DWVeruser"), syKonstanten.enumObjectType.enmtString))
            gDOK_WV._STtitel = CStr(syFunktionen.CheckDBNull(oRS("STtitel"), syKonstanten.enumObjectType.enmtString))
            gDOK_WV._STdescription = CStr(syFunktionen.CheckDBNull(oRS("STdescription"), syKonstanten.enumObjectType.enmtString))
            lstDOK_WV.Add(lcount, gDOK_WV)
        End While

        oRS.Close()

        Exit Sub
' Errors are shown in a message box and not rethrown, so callers see a failed load like a short or
' empty one.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_WV")

    End Sub

    ''' <summary>
    ''' Looks up by the list key, the 1-based read position; a key not in the list gives Nothing.
    ''' </summary>
    Public Function Get_DOK_WV(ByVal mDWVwvnr As Long) As DOK_WV
        Try
            Get_DOK_WV = lstDOK_WV(mDWVwvnr)
        Catch
            Get_DOK_WV = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports how many rows the last load read.
    ''' </summary>
    Public Property Count_DOK_WV As Long
        Get
            Count_DOK_WV = lstDOK_WV.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property
End Class
