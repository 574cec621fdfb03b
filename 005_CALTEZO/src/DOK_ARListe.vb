Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_ARListe

    'Liste mit allen DOK_AR
    Private lstDOK_AR As New SortedList


    Public Sub Load_DOK_AR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim Life_Object As DOK_AR
        Dim LifeCMD As OleDb.OleDbCommand
        Dim LifeReader As OleDb.OleDbDataReader
        Dim iZ As Long
        Dim mySQL_AR As String

        ' Cleared before the query runs, so if the load fails, only the rows read before the error
        ' remain.
        lstDOK_AR.Clear()

        On Error GoTo ErrorLoad_DOK_AR

        ' gSQLlimit goes between SELECT and *, so "TOP 50" gives "SELECT TOP 50 * FROM DOK_AR
        ' ...", and gSQLwhere is appended after the join.
        mySQL_AR = "SELECT " & gSQLlimit & " * FROM DOK_AR" _
            & " INNER JOIN SYSTORE ON DOK_AR.DARstoreid = SYSTORE.STstoreid " _
              & gSQLwhere
        LifeCMD = New OleDb.OleDbCommand(mySQL_AR, gCnn)
        LifeReader = LifeCMD.ExecuteReader

        Do While LifeReader.Read

            ' Incremented before Add, so the keys run 1 to n in read order; the third row gets key
            ' 3.
            iZ = iZ + 1

            Life_Object = New DOK_AR

            Life_Object.DARrechnungsnr = CheckDBNull(LifeReader.Item("DARrechnungsnr"), enumObjectType.CLng)
            Life_Object.DARstoreid = CheckDBNull(LifeReader.Item("DARstoreid"), enumObjectType.CLng)
            Life_Object.DARloek = CheckDBNull(LifeReader.Item("DARloek"), enumObjectType.CStr)
            Life_Object.DARaeda = CheckDBNull(LifeReader.Item("DARaeda"), enumObjectType.CDat)
            Life_Object.DARaeuser = CheckDBNull(LifeReader.Item("DARaeuser"), enumObjectType.CStr)
            Life_Object.DARerda = CheckDBNull(LifeReader.Item("DARerda"), enumObjectType.CDat)
            Life_Object.DAReruser = CheckDBNull(LifeReader.Item("DAReruser"), enumObjectType.CStr)
            ' The underscore fields come from the joined SYSTORE row of the record's store.
            Life_Object._STtitel = CheckDBNull(LifeReader.Item("STtitel"), enumObjectType.CStr)
            Life_Object._STdescription = CheckDBNull(LifeReader.Item("STdescription"), enumObjectType.CStr)

            lstDOK_AR.Add(iZ, Life_Object)

        Loop
        LifeReader.Close()

        Exit Sub

ErrorLoad_DOK_AR:
        If LifeReader IsNot Nothing AndAlso Not LifeReader.IsClosed Then LifeReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_AR")

    End Sub
    Public Function Get_DOK_AR(ByVal mDARrechnungsnr As Long) As DOK_AR

        Try
            ' The argument is looked up as the read counter key, not matched against the
            ' DARrechnungsnr column.
            Get_DOK_AR = lstDOK_AR.Item(mDARrechnungsnr)
        Catch
            Get_DOK_AR = Nothing
        End Try
    End Function

    Public Property Count_DOK_AR() As Long
        Get
            Count_DOK_AR = lstDOK_AR.Count
        End Get
        Set(value As Long)
        End Set
    End Property

End Class
