' Loads a filtered set of DOKVL rows into an in-memory SortedList and hands them out by their
' 1-based position in read order. Load_DOKVL_Liste must run before Get_DOKVL or Count_DOKVL return
' anything.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class DOKVLListe
    Private lstDOKVL As SortedList
    Public Sub New()
        lstDOKVL = New SortedList
    End Sub
    ''' <summary>
    ''' gSQLlimit is placed between SELECT and *, and gSQLwhere after the table name, both exactly
    ''' as passed.
    ''' </summary>
    Public Sub Load_DOKVL_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim mDOKVL As DOKVL
        Dim mlfdnr As Long
        Dim gsqlCommand As OleDbCommand, gSQLstring As String
        Dim myReader As OleDbDataReader

        ' Clearing happens before the error trap, so after a failure the list keeps only the rows
        ' read before the error.
        lstDOKVL.Clear()
        On Error GoTo L0
        gSQLstring = "SELECT " & gSQLlimit & " * FROM DOKVL " & gSQLwhere
        gsqlCommand = New OleDbCommand(gSQLstring, gCnn)
        myReader = gsqlCommand.ExecuteReader()
        While myReader.Read = True
            mlfdnr = mlfdnr + 1

            mDOKVL = New DOKVL()
            mDOKVL.DVLprojektnr = CheckDBNull(myReader("DVLprojektnr"), enumObjectType.trmLong)
            mDOKVL.DVLlfdnr = CheckDBNull(myReader("DVLlfdnr"), enumObjectType.trmLong)
            mDOKVL.DVLbereich = CheckDBNull(myReader("DVLbereich"), enumObjectType.trmStr)
            mDOKVL.DVLbezeichnung = CheckDBNull(myReader("DVLbezeichnung"), enumObjectType.trmStr)
            mDOKVL.DVLfile = CheckDBNull(myReader("DVLfile"), enumObjectType.trmStr)
            mDOKVL.DVLloekz = CheckDBNull(myReader("DVLloekz"), enumObjectType.trmStr)
            mDOKVL.DVLaeda = CheckDBNull(myReader("DVLaeda"), enumObjectType.trmDat)
            mDOKVL.DVLaeuser = CheckDBNull(myReader("DVLaeuser"), enumObjectType.trmStr)
            mDOKVL.DVLerda = CheckDBNull(myReader("DVLerda"), enumObjectType.trmDat)
            mDOKVL.DVLeruser = CheckDBNull(myReader("DVLeruser"), enumObjectType.trmStr)

            ' The key is the running counter, e.g. three rows get the keys 1, 2 and 3.
            lstDOKVL.Add(mlfdnr, mDOKVL)

        End While
        myReader.Close()

        Exit Sub

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOKVL")
        If Not myReader Is Nothing Then myReader.Close()
        Exit Sub


    End Sub
    ''' <summary>
    ''' Despite the parameter name, the key is the load counter; a key that is not present yields
    ''' Nothing.
    ''' </summary>
    Public Function Get_DOKVL(ByVal mDVLprojektnr As Long) As DOKVL
        Try
            Get_DOKVL = lstDOKVL.Item(mDVLprojektnr)
        Catch
            Get_DOKVL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counts the rows from the last load; values assigned to this property are discarded.
    ''' </summary>
    Public Property Count_DOKVL() As Long
        Get
            Count_DOKVL = lstDOKVL.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
