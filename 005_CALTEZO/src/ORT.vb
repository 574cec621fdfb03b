Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ORT
    Private mORTland As String
    Private mORTplz As String
    Private mORTort As String
    Public Function Delete_ORT(ByVal mORT As Object) As Boolean
        ' Any runtime error jumps to syErr, which shows the error number and text in a message box
        ' and returns False.
        On Error GoTo syErr
        Dim syCmd As OleDb.OleDbCommand
        Dim syStmt As String
        ' Both key columns are matched, so this deletes every row with that land/plz pair, and a
        ' pair with no row is not treated as a failure here.
        syStmt = "DELETE FROM ORT WHERE ORTland = ? AND ORTplz = ?"
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        ' mORT is late bound, so any object exposing ORTland and ORTplz works. If(..., "") sends
        ' an empty string where the property is Nothing.
        syCmd.Parameters.AddWithValue("@ORTland", If(CStr(mORT.ORTland), ""))
        syCmd.Parameters.AddWithValue("@ORTplz", If(CStr(mORT.ORTplz), ""))
        ' The delete succeeds only when OleCommand reports success. Its False result is passed
        ' straight through to the caller.
        If Not OleCommand(syCmd, "ORT") Then
            Return False
        End If
        Return True
syErr:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ORT")
        Delete_ORT = False
    End Function
    Public Function Update_ORT(ByVal mORT As Object) As Boolean
        Dim syCmd As OleDb.OleDbCommand
        Dim syStmt As String
        Dim syORT As New ORT

        On Error GoTo syErr
        ' Quotes are normalised on the caller's object itself before its values are read into the
        ' parameters.
        Call Replace_Az(mORT)
        ' The WHERE clause reuses the new land/plz values. As a result, this finds the row by its
        ' current key and effectively changes only ORTort; it can never move a row to another key.
        syStmt = "UPDATE ORT set ORTland = ?, " & _
                 "ORTplz = ?, " & _
                 "ORTort = ? " & _
                 " WHERE ORTland = ? AND ORTplz = ?"
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        ' OleDb binds ? placeholders by position, not by name, so these five additions must stay
        ' in the same order as the placeholders in the statement.
        syCmd.Parameters.AddWithValue("@ORTland", If(CStr(mORT.ORTland), ""))
        syCmd.Parameters.AddWithValue("@ORTplz", If(CStr(mORT.ORTplz), ""))
        syCmd.Parameters.AddWithValue("@ORTort", If(CStr(mORT.ORTort), ""))
        syCmd.Parameters.AddWithValue("@WhereORTland", If(CStr(mORT.ORTland), ""))
        syCmd.Parameters.AddWithValue("@WhereORTplz", If(CStr(mORT.ORTplz), ""))
        If Not OleCommand(syCmd, "ORT") Then
            Return False
        End If
        Return True
syErr:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ORT")
        Update_ORT = False
    End Function
    Public Function Insert_ORT(ByVal mORT As Object) As Boolean
        Dim syCmd As OleDb.OleDbCommand
        Dim syStmt As String

        On Error GoTo syErr
        ' Double quotes are turned into single quotes before insertion, so the stored text can
        ' differ from what the caller typed.
        Call Replace_Az(mORT)
        syStmt = "INSERT INTO ORT (ORTland, ORTplz, ORTort) VALUES (?, ?, ?)"
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        syCmd.Parameters.AddWithValue("@ORTland", If(CStr(mORT.ORTland), ""))
        syCmd.Parameters.AddWithValue("@ORTplz", If(CStr(mORT.ORTplz), ""))
        syCmd.Parameters.AddWithValue("@ORTort", If(CStr(mORT.ORTort), ""))
        If Not OleCommand(syCmd, "ORT") Then
            Return False
        End If
        Return True
syErr:
        ' DupKeyError inspects the error text. A clash on an existing land/plz key gets its own
        ' message, and every other error shows its number and description. Both paths return
        ' False.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ORT")
            Insert_ORT = False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ORT")
            Insert_ORT = False
        End If
    End Function
    ''' <summary>
    ''' Returns a new ORT filled from the first matching row, or Nothing when no row matches or an
    ''' error occurs.
    ''' </summary>
    Public Function Read_ORT(nORTland As String, nORTplz As String) As ORT
        Dim syCmd As OleDb.OleDbCommand
        Dim syRead As OleDb.OleDbDataReader
        Dim syStmt As String
        Dim syORT As New ORT

        On Error GoTo syErr
        syStmt = "SELECT * FROM ORT WHERE ORTland = ? AND ORTplz = ?"
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        syCmd.Parameters.AddWithValue("@ORTland", If(nORTland, ""))
        syCmd.Parameters.AddWithValue("@ORTplz", If(nORTplz, ""))
        syRead = syCmd.ExecuteReader()
        ' Read() moves to the first row. HasRows then tells whether the query matched anything,
        ' and any further matching rows are ignored.
        syRead.Read()
        If syRead.HasRows = True Then
            syORT.ORTland = CheckDBNull(syRead("ORTland"), enumObjectType.objString)
            syORT.ORTplz = CheckDBNull(syRead("ORTplz"), enumObjectType.objString)
            syORT.ORTort = CheckDBNull(syRead("ORTort"), enumObjectType.objString)
        Else
            syORT = Nothing
        End If
        syRead.Close()
        Return syORT
syErr:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ORT")
        Read_ORT = Nothing
    End Function
    ''' <summary>
    ''' mORT is a reference object, so these assignments change the caller's instance. The return
    ''' value repeats that same object and is not used by the callers here.
    ''' </summary>
    Private Function Replace_Az(ByVal mORT As Object) As ORT
        mORT.ORTland = Replace(mORT.ORTland, """", "'")
        mORT.ORTplz = Replace(mORT.ORTplz, """", "'")
        mORT.ORTort = Replace(mORT.ORTort, """", "'")

        Replace_Az = mORT
    End Function
    Public Property ORTland As String
        Get
            Return mORTland
        End Get
        Set(value As String)
            mORTland = value
        End Set
    End Property

    Public Property ORTplz As String
        Get
            Return mORTplz
        End Get
        Set(value As String)
            mORTplz = value
        End Set
    End Property
    Public Property ORTort As String
        Get
            Return mORTort
        End Get
        Set(value As String)
            mORTort = value
        End Set
    End Property
    ''' <summary>
    ''' Shared lookup of a place name that needs no ORT instance. The result is the ORTort of the
    ''' first matching row.
    ''' </summary>
    Public Shared Function GetF_ORTort(nORTland As String, nORTplz As String) As String

        Dim syFunction As String
        Dim sySatz As OleDb.OleDbDataReader
        Dim syCmd As OleDb.OleDbCommand
        Dim syStmt As String

        On Error GoTo syErr
        ' With an empty land, the search uses only plz. For example, ("", "X") returns the place
        ' name of whichever row with plz "X" the reader yields first.
        If nORTland <> "" Then
            syStmt = "Select * from ORT " &
                "WHERE ORTland = ? AND ORTplz = ?"
        Else
            syStmt = "Select * from ORT WHERE ORTplz = ?"
        End If
        syCmd = New OleDb.OleDbCommand(syStmt, gCnn)
        ' The land parameter is added only when its placeholder exists, so the parameter count
        ' matches the chosen statement.
        If nORTland <> "" Then
            syCmd.Parameters.AddWithValue("@ORTland", nORTland)
        End If
        syCmd.Parameters.AddWithValue("@ORTplz", If(nORTplz, ""))
        sySatz = syCmd.ExecuteReader()
        ' The loop body runs at most once and returns on the first row. With no rows, syFunction
        ' is never assigned and Nothing is returned.
        While sySatz.Read()
            syFunction = CheckDBNull(sySatz("ORTort"), enumObjectType.objString)
            sySatz.Close()
            Return syFunction
        End While
        sySatz.Close()
        Return syFunction
syErr:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetF_ORTort")
        Return ""
    End Function
End Class
