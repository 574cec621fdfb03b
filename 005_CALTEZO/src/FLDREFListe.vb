Imports System.Data.OleDb
Imports GCON

Public Class FLDREFListe
    ''' <summary>
    ''' Holds the loaded rows, keyed by a 1-based Long row counter in reader order, not by any
    ''' column value.
    ''' </summary>
    Dim lstFLDREF As SortedList

    Public Sub New()
        lstFLDREF = New SortedList

    End Sub

    ''' <summary>
    ''' Clears the list and then fills it from FLDREF. gSQLlimit is placed between SELECT and *, and
    ''' gSQLwhere is appended after the table name. If an error occurs, the list keeps only the rows
    ''' read before the failure.
    ''' </summary>
    Sub Load_FLDREF_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim myOBJECT As FLDREF
        Dim counter As Long
        Dim myCommand As System.Data.OleDb.OleDbCommand
        Dim myReader As System.Data.OleDb.OleDbDataReader
        Dim SqlString As String

        lstFLDREF.Clear()

        On Error GoTo PROC_ERR
        SqlString = "SELECT " & gSQLlimit & " * FROM FLDREF " & gSQLwhere
        myCommand = New System.Data.OleDb.OleDbCommand(SqlString, gCnn)
        myReader = myCommand.ExecuteReader()
        While myReader.Read
            counter = counter + 1

            myOBJECT = New FLDREF

            ' Each column passes through CheckDBNull with a type hint, which converts database
            ' nulls before they are assigned to the object.
            myOBJECT.FLDnr = CheckDBNull(myReader("FLDnr"), enumObjectType.Number)
            myOBJECT.FLDname = CheckDBNull(myReader("FLDname"), enumObjectType.CALTEZOText)
            myOBJECT.FLDsort = CheckDBNull(myReader("FLDsort"), enumObjectType.Number)
            myOBJECT.FLDtyp = CheckDBNull(myReader("FLDtyp"), enumObjectType.CALTEZOText)
            myOBJECT.FLDcodeart = CheckDBNull(myReader("FLDcodeart"), enumObjectType.CALTEZOText)
            myOBJECT.FLDformat = CheckDBNull(myReader("FLDformat"), enumObjectType.CALTEZOText)
            myOBJECT.FLDlaenge = CheckDBNull(myReader("FLDlaenge"), enumObjectType.Number)
            myOBJECT.FLDdez = CheckDBNull(myReader("FLDdez"), enumObjectType.Number)
            myOBJECT.FLDloek = CheckDBNull(myReader("FLDloek"), enumObjectType.CALTEZOText)
            myOBJECT.FLDaeda = CheckDBNull(myReader("FLDaeda"), enumObjectType.FixDatum)
            myOBJECT.FLDaeuser = CheckDBNull(myReader("FLDaeuser"), enumObjectType.CALTEZOText)
            myOBJECT.FLDerda = CheckDBNull(myReader("FLDerda"), enumObjectType.FixDatum)
            myOBJECT.FLDeruser = CheckDBNull(myReader("FLDeruser"), enumObjectType.CALTEZOText)


            ' The key is the counter. For example, the third row read gets key 3 whatever its
            ' FLDnr, so Get_FLDREF looks rows up by load position.
            lstFLDREF.Add(counter, myOBJECT)

        End While
        myReader.Close()

        Exit Sub

        '-----------------------------------------------------------------------
        ' die Fehlerbehandlung
PROC_ERR:
        ' Closes the reader first so the connection is not left busy, then reports the error and
        ' returns without rethrowing.
        If Not myReader Is Nothing Then myReader.Close()

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_FLDREF")
        Exit Sub
        '-----------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Returns the row stored under the given counter key, or Nothing if the lookup fails. The key
    ''' must be a Long to compare with the stored keys.
    ''' </summary>
    Public Function Get_FLDREF(ByVal mFLDnr As Long) As FLDREF
        Dim myFLDREF As FLDREF

        Try
            myFLDREF = lstFLDREF.Item(mFLDnr)
        Catch
            myFLDREF = Nothing
        End Try

        Return myFLDREF

    End Function

    ''' <summary>
    ''' Reflects the last load; the setter discards the assigned value.
    ''' </summary>
    Public Property Count_FLDREF() As Long
        Get
            Count_FLDREF = lstFLDREF.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property


End Class
