Imports GCON.syFunktionen
Imports GCON.syKonstanten

''' <summary>
''' Holds one AD_CI row, keyed by the pair ACIadnr and ACIart, and carries insert, update, delete
''' and read on the shared connection gCnn; the record methods act on the object passed in, not on
''' Me.
''' </summary>
Public Class AD_CI
    Private mACIadnr As Long
    Private mACIart As String
    Private mACIkontakt As String
    Private mACIcti As String

    'eigene Rekord-Funktionen

    Public Function Delete_AD_CI(ByVal mAD_CI As AD_CI) As Boolean
        ' Any runtime error jumps to the label below, shows a message box and returns False, so
        ' callers see failure only as the return value, never as an exception.
        On Error GoTo errDelete_AD_CI
        Dim myCMD As OleDb.OleDbCommand
        ' ACIadnr is a Long and goes into the SQL text directly, while ACIart goes through the ?
        ' placeholder; Delete skips Replace_Az, so the key must be passed as stored, with double
        ' quotes already turned into apostrophes.
        Dim strSQL As String = "DELETE FROM AD_CI WHERE ACIadnr = " & mAD_CI.ACIadnr & " AND ACIart = ?"

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        myCMD.Parameters.AddWithValue("@ACIart", If(mAD_CI.ACIart, ""))
        If OleCommand(myCMD, "AD_CI") = False Then Return False
        Return True
errDelete_AD_CI:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_AD_CI")
        Return False
    End Function

    Public Function Update_AD_CI(ByVal mAD_CI As AD_CI) As Boolean
        Dim myUpdt As New AD_CI
        On Error GoTo errUpdate_AD_CI
        ' Runs before the SQL is built, so the WHERE key and the stored values both carry
        ' apostrophes in place of double quotes.
        Call Replace_Az(mAD_CI)
        ' The WHERE clause matches the same ACIadnr and ACIart that the SET list writes back, so
        ' only ACIkontakt and ACIcti actually change; a row cannot be moved to another key through
        ' this method.
        Dim strSQL As String = "UPDATE AD_CI set " & _
        "ACIadnr = ?, " & _
        "ACIart = ?, " & _
        "ACIkontakt = ?, " & _
        "ACIcti = ?" & _
        "  WHERE ACIadnr = " & mAD_CI.ACIadnr & " AND ACIart = ?"

        Dim myCMD As New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds ? marks by position, not by name, so these five adds must keep this order;
        ' the fifth feeds the ACIart in the WHERE clause, and If(…, "") sends Nothing as an empty
        ' string.
        myCMD.Parameters.AddWithValue("@ACIadnr", mAD_CI.ACIadnr)
        myCMD.Parameters.AddWithValue("@ACIart", If(mAD_CI.ACIart, ""))
        myCMD.Parameters.AddWithValue("@ACIkontakt", If(mAD_CI.ACIkontakt, ""))
        myCMD.Parameters.AddWithValue("@ACIcti", If(mAD_CI.ACIcti, ""))
        myCMD.Parameters.AddWithValue("@ACIartKey", If(mAD_CI.ACIart, ""))
        If OleCommand(myCMD, "AD_CI") = False Then Return False
        Return True
errUpdate_AD_CI:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AD_CI")
        Return False
    End Function

    Public Function Insert_AD_CI(ByVal mAD_CI As AD_CI) As Boolean
        On Error GoTo errInsert_AD_CI
        Call Replace_Az(mAD_CI)
        Dim myCMD As OleDb.OleDbCommand
        Dim strSQL As String = "INSERT INTO AD_CI (ACIadnr, ACIart, ACIkontakt, ACIcti) " & _
        "VALUES (?, ?, ?, ?)"

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        myCMD.Parameters.AddWithValue("@ACIadnr", mAD_CI.ACIadnr)
        myCMD.Parameters.AddWithValue("@ACIart", If(mAD_CI.ACIart, ""))
        myCMD.Parameters.AddWithValue("@ACIkontakt", If(mAD_CI.ACIkontakt, ""))
        myCMD.Parameters.AddWithValue("@ACIcti", If(mAD_CI.ACIcti, ""))
        If OleCommand(myCMD, "AD_CI") = False Then Return False
        Return True
errInsert_AD_CI:
        ' DupKeyError judges from the error text whether the (ACIadnr, ACIart) pair already
        ' exists; any other error gets the generic message.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert AD_CI")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert AD_CI")
        Return False
    End Function

    Public Function Read_AD_CI(ByVal nACIadnr As Long, ByVal nACIart As String) As AD_CI
        Dim myRead As New AD_CI
        On Error GoTo errRead_AD_CI
        Dim strSQL As String = "SELECT * FROM AD_CI WHERE ACIadnr = " & nACIadnr & " AND ACIart = ?"

        Dim myCMD As New OleDb.OleDbCommand(strSQL, gCnn)
        myCMD.Parameters.AddWithValue("@ACIart", If(nACIart, ""))
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        ' Only the first row is read; HasRows tells whether the key exists, and a missing key
        ' returns Nothing instead of an empty object.
        myDR.Read()
        If myDR.HasRows Then
            myRead.ACIadnr = CLng(CheckDBNull(myDR.Item("ACIadnr"), enumObjectType.LngType))
            myRead.ACIart = CStr(CheckDBNull(myDR.Item("ACIart"), enumObjectType.StrType))
            myRead.ACIkontakt = CStr(CheckDBNull(myDR.Item("ACIkontakt"), enumObjectType.StrType))
            myRead.ACIcti = CStr(CheckDBNull(myDR.Item("ACIcti"), enumObjectType.StrType))
        Else
            myRead = Nothing
        End If
        myDR.Close()
        Return myRead
errRead_AD_CI:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_AD_CI")
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns every double quote in the three string fields into an apostrophe on the caller's
    ''' object itself; the untyped parameter is reached by late binding.
    ''' </summary>
    Private Function Replace_Az(ByVal mAD_CI) As AD_CI
        mAD_CI.ACIart = Replace(mAD_CI.ACIart, """", "'")
        mAD_CI.ACIkontakt = Replace(mAD_CI.ACIkontakt, """", "'")
        mAD_CI.ACIcti = Replace(mAD_CI.ACIcti, """", "'")

        Return mAD_CI
    End Function
    'Eigenschaften

    Public Property ACIadnr() As Long
        Get
            Return mACIadnr
        End Get
        Set(ByVal Value As Long)
            mACIadnr = Value
        End Set
    End Property

    Public Property ACIart() As String
        Get
            Return mACIart
        End Get
        Set(ByVal Value As String)
            mACIart = Value
        End Set
    End Property

    Public Property ACIkontakt() As String
        Get
            Return mACIkontakt
        End Get
        Set(ByVal Value As String)
            mACIkontakt = Value
        End Set
    End Property

    Public Property ACIcti() As String
        Get
            Return mACIcti
        End Get
        Set(ByVal Value As String)
            mACIcti = Value
        End Set
    End Property

End Class
