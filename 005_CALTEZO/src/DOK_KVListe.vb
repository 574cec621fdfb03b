Imports System.Data.OleDb

Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_KVListe

    Private lstDOK_KV As New SortedList
    Public Sub Load_DOK_KV_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim nCount As Long
        lstDOK_KV.Clear()
        ' Fehlerbehandlung - Routine
        On Error GoTo L0
        '
        Dim mya As DOK_KV
        Dim mycmd As OleDbCommand
        Dim myReader As OleDbDataReader

        Dim sSelect As String
        nCount = 0
        sSelect = "SELECT " + gSQLlimit + " * FROM DOK_KV INNER JOIN SYSTORE ON DOK_KV.DVKstoreid = SYSTORE.STstoreid " & gSQLwhere
        mycmd = New OleDbCommand(sSelect, GCON.syKonstanten.gCnn)

        myReader = mycmd.ExecuteReader()
        While myReader.Read()
            nCount = nCount + 1
            mya = New DOK_KV
            mya.DVKvertragsnr = CheckDBNull(myReader("DVKvertragsnr"), enumObjectType.trNumericType)
            mya.DVKstoreid = CheckDBNull(myReader("DVKstoreid"), enumObjectType.trNumericType)
            mya.DVKloek = CheckDBNull(myReader("DVKloek"), enumObjectType.trStringType)
            mya.DVKaeda = CheckDBNull(myReader("DVKaeda"), enumObjectType.trDateType)
            mya.DVKaeuser = CheckDBNull(myReader("DVKaeuser"), enumObjectType.trStringType)
            mya.DVKerda = CheckDBNull(myReader("DVKerda"), enumObjectType.trDateType)
            mya.DVKeruser = CheckDBNull(myReader("DVKeruser"), enumObjectType.trStringType)

            mya._STtitel = CheckDBNull(myReader("STtitel"), enumObjectType.trStringType)
            mya._STdescription = CheckDBNull(myReader("STdescription"), enumObjectType.trStringType)
            lstDOK_KV.Add(nCount, mya)
        End While
        myReader.Close()
        '
        Exit Sub
        '
        ' Fehler - Behandlung
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_KV")
        '
    End Sub
    Public Function Get_DOK_KV(mDVKvertragsnr As Long) As DOK_KV
        Try
            Get_DOK_KV = lstDOK_KV(mDVKvertragsnr)
        Catch
            Get_DOK_KV = Nothing
        End Try
    End Function
    Public Property Count_DOK_KV As Long
        Get
            Count_DOK_KV = lstDOK_KV.Count
        End Get
        Set(value As Long)
        End Set
    End Property
End Class
