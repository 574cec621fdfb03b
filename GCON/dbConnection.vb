''' <summary>
''' Opens the company database into gCnn: mode "S" the catalog db on SQL Server gSQLserver, mode
''' "A" the Access file db. gCnn is always set, also when it cannot be opened, because callers
''' read gCnn.State and gCnn.ConnectionString next.
''' </summary>
Public Class dbConnection

    Public Sub Connect(ByVal db As String, ByVal mode As String)
        Dim cs As String
        If mode = "S" Then
            cs = "Provider=SQLOLEDB;Data Source=" & gSQLserver & ";Initial Catalog=" & db & ";Integrated Security=SSPI;"
            gUnicode = "N"
        Else
            cs = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db & ";"
            gUnicode = ""
        End If
        gDBsql = mode
        gCnn = New OleDbConnection(cs)
        Try
            gCnn.Open()
        Catch ex As Exception
            Trace.WriteLine("Datenbank " & db & " kann nicht geöffnet werden: " & ex.Message)
        End Try
    End Sub

    Public Sub DisConnect()
        If gCnn Is Nothing Then Exit Sub
        Try
            gCnn.Close()
            gCnn.Dispose()
        Catch
        End Try
    End Sub

End Class

''' <summary>
''' Opens the company directory (PelvetorMain.mdb, table FIRMA) into gCnnM; gCnnM is always set,
''' also when it cannot be opened.
''' </summary>
Public Class dbConnectionM

    Public Sub Connect(ByVal nDatei As String)
        gCnnM = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & nDatei & ";")
        Try
            gCnnM.Open()
        Catch ex As Exception
            Trace.WriteLine("Datenbank " & nDatei & " kann nicht geöffnet werden: " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>Collects the parts of a primary key.</summary>
Public Class clsPrimarykeyarray

    Private mWerte As New List(Of Object)

    Public Function Add(ByVal nWert As Object) As Boolean
        mWerte.Add(nWert)
        Return True
    End Function

End Class

''' <summary>
''' Colours of a screen part (stands in for the Infragistics Appearance that the user's colour
''' settings are written into; no screen here reads them).
''' </summary>
Public Class Appearance
    Public Property BackColor As Color
    Public Property BackColor2 As Color
End Class
