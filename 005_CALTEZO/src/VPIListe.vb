Option Strict Off
Option Explicit On

Imports System.Math
Imports System.String
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class VPIListe
    ''' <summary>
    ''' Keys are a 1-based row counter of type Long, not VPIguid, so entries stay in the order the
    ''' query returned them.
    ''' </summary>
    Private lstVPI As New SortedList

    ''' <summary>
    ''' The list is cleared before error handling starts, so a failed load leaves it empty or partly
    ''' filled. Both arguments are pasted into the SQL text; for example, "TOP 10" and "WHERE
    ''' VPIname = 'A'" give SELECT TOP 10 * FROM VPI WHERE VPIname = 'A'.
    ''' </summary>
    Sub Load_VPI_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim myVPI As VPI
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader
        Dim myI As Long

        lstVPI.Clear()

        On Error GoTo Meldung

        mySql = "SELECT " & gSQLlimit & " * " _
              & "FROM VPI " _
              & gSQLwhere

        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        myReader = myCmd.ExecuteReader
        Do While myReader.Read
            myI = myI + 1
            myVPI = New VPI


            myVPI.VPIguid = CheckDBNull(myReader("VPIguid"), enumObjectType.StrType)
            myVPI.VPIname = CheckDBNull(myReader("VPIname"), enumObjectType.StrType)
            myVPI.VPImatchcode = CheckDBNull(myReader("VPImatchcode"), enumObjectType.StrType)
            myVPI.VPIimportid = CheckDBNull(myReader("VPIimportid"), enumObjectType.StrType)


            ' The first row is stored under key 1, the second under 2, and so on.
            lstVPI.Add(myI, myVPI)
        Loop
        myReader.Close()

        Exit Sub

Meldung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_VPI")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Despite the parameter name, this looks up by row position. Long and Int64 are the same type,
    ''' so the key compares equal. A missing key yields Nothing from SortedList.Item, and Catch
    ''' turns any other failure into Nothing.
    ''' </summary>
    Function Get_VPI(mVPIguid As Int64) As VPI
        Try
            Get_VPI = DirectCast(lstVPI.Item(mVPIguid), VPI)
        Catch
            Get_VPI = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter is empty, so assigning a value has no effect.
    ''' </summary>
    Public Property Count_VPI() As Long
        Get
            Count_VPI = lstVPI.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
