Option Strict Off
Option Explicit On

Imports System.Math
Imports System.String
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZVPIListe
    ''' <summary>
    ''' Keyed by a 1-based row counter of type Long in query order, not by GUID.
    ''' </summary>
    Private lstZVPI As New SortedList

    ''' <summary>
    ''' Clears the list first, then pastes gSQLlimit and gSQLwhere into the SELECT text. For
    ''' example, "TOP 5" and "WHERE Start &gt; 0" give SELECT TOP 5 * FROM ZVPI WHERE Start &gt; 0.
    ''' On error the list keeps whatever rows were added before the failure.
    ''' </summary>
    Sub Load_ZVPI_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim myZVPI As ZVPI
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader
        Dim myI As Long

        lstZVPI.Clear()

        On Error GoTo Meldung

        mySql = "SELECT " & gSQLlimit & " * " _
              & "FROM ZVPI " _
              & gSQLwhere

        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        myReader = myCmd.ExecuteReader
        Do While myReader.Read
            myI = myI + 1
            myZVPI = New ZVPI

            myZVPI.GUID = CheckDBNull(myReader("GUID"), enumObjectType.StrType)
            myZVPI.Name = CheckDBNull(myReader("Name"), enumObjectType.StrType)
            ' Start is read with LngType rather than StrType to match its Long property.
            myZVPI.Start = CheckDBNull(myReader("Start"), enumObjectType.LngType)
            myZVPI.ImportID = CheckDBNull(myReader("ImportID"), enumObjectType.StrType)
            myZVPI.Matchcode = CheckDBNull(myReader("Matchcode"), enumObjectType.StrType)

            lstZVPI.Add(myI, myZVPI)
        Loop
        myReader.Close()

        Exit Sub

Meldung:
        ' The reader may still be Nothing if the failure came before ExecuteReader returned, so it
        ' is checked before being closed.
        If Not myReader Is Nothing Then
            If Not myReader.IsClosed Then myReader.Close()
        End If
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_ZVPI")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Looks up by row position: 1 is the first row loaded. A missing key gives Nothing, and any
    ''' exception also returns Nothing.
    ''' </summary>
    Function Get_ZVPI(mGUID As Int64) As ZVPI
        Try
            Get_ZVPI = DirectCast(lstZVPI.Item(mGUID), ZVPI)
        Catch
            Get_ZVPI = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Count of rows loaded by the last Load_ZVPI_Liste call. The setter is empty and ignores
    ''' assigned values.
    ''' </summary>
    Public Property Count_ZVPI() As Long
        Get
            Count_ZVPI = lstZVPI.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
