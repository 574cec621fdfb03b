Imports System.Data.OleDb

Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_KVListe

    ''' <summary>
    ''' Rows are keyed by their 1-based position in the last load (nCount), not by any column value.
    ''' </summary>
    Private lstDOK_KV As New SortedList
    Public Sub Load_DOK_KV_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim nCount As Long
        ' Clearing first means each call replaces the previous result instead of adding to it.
        lstDOK_KV.Clear()
        ' Fehlerbehandlung - Routine
        On Error GoTo L0
        '
        Dim myDOK_KV As DOK_KV
        Dim mycmd As OleDbCommand
        Dim myReader As OleDbDataReader

        Dim sSelect As String
        nCount = 0
        ' gSQLlimit goes straight after SELECT and gSQLwhere is appended after the join, so both
        ' must be valid SQL fragments or empty; only rows with a matching SYSTORE entry are
        ' returned.
        sSelect = "SELECT " + gSQLlimit + " * FROM DOK_KV INNER JOIN SYSTORE ON DOK_KV.DVKstoreid = SYSTORE.STstoreid " & gSQLwhere
        mycmd = New OleDbCommand(sSelect, GCON.syKonstanten.gCnn)

        myReader = mycmd.ExecuteReader()
        While myReader.Read()
            nCount = nCount + 1
            myDOK_KV = New DOK_KV
            myDOK_KV.DVKvertragsnr = CheckDBNull(myReader("DVKvertragsnr"), enumObjectType.trNumericType)
            myDOK_KV.DVKstoreid = CheckDBNull(myReader("DVKstoreid"), enumObjectType.trNumericType)
            myDOK_KV.DVKloek = CheckDBNull(myReader("DVKloek"), enumObjectType.trStringType)
            myDOK_KV.DVKaeda = CheckDBNull(myReader("DVKaeda"), enumObjectType.trDateType)
            myDOK_KV.DVKaeuser = CheckDBNull(myReader("DVKaeuser"), enumObjectType.trStringType)
            myDOK_KV.DVKerda = CheckDBNull(myReader("DVKerda"), enumObjectType.trDateType)
            myDOK_KV.DVKeruser = CheckDBNull(myReader("DVKeruser"), enumObjectType.trStringType)

            myDOK_KV._STtitel = CheckDBNull(myReader("STtitel"), enumObjectType.trStringType)
            myDOK_KV._STdescription = CheckDBNull(myReader("STdescription"), enumObjectType.trStringType)
            ' With three rows read, the keys are 1, 2 and 3 in read order.
            lstDOK_KV.Add(nCount, myDOK_KV)
        End While
        myReader.Close()
        '
        Exit Sub
        '
        ' Fehler - Behandlung
L0:
        ' On any error the reader is closed if still open; rows added before the error stay in the
        ' list.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_KV")
        '
    End Sub
    Public Function Get_DOK_KV(mDVKvertragsnr As Long) As DOK_KV
        Try
            ' The key is matched against the row positions from the load, so 1 returns the first
            ' row read; an unknown key gives Nothing.
            Get_DOK_KV = lstDOK_KV(mDVKvertragsnr)
        Catch
            Get_DOK_KV = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The setter ignores its value; the count always reflects the last load.
    ''' </summary>
    Public Property Count_DOK_KV As Long
        Get
            Count_DOK_KV = lstDOK_KV.Count
        End Get
        Set(value As Long)
        End Set
    End Property
End Class
