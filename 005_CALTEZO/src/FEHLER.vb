' Reads and writes single rows of the FEHLER table, which holds an id and a text, through the
' shared connection gCnn. The class is both the row object, with ERRid and ERRtext kept in private
' fields, and the set of methods that act on a row. Insert, update and delete take a row object
' and read its ERRid and ERRtext late-bound. Read_FEHLER builds a new instance from the database.
' Every method reports failures in a message box and returns False or Nothing instead of raising.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class FEHLER
    Private mERRid As Long
    Private mERRtext As String

    ''' <summary>
    ''' mFEHLER has no declared type, so it is an Object and ERRid is resolved at run time; the
    ''' delete removes every row with that id.
    ''' </summary>
    Public Function Delete_FEHLER(mFEHLER) As Boolean

        Dim strSQL As String
        Dim rstFEHLER As OleDb.OleDbCommand

        On Error GoTo Fehler_Delete_FEHLER

        strSQL = "DELETE FROM FEHLER WHERE ERRid = " & mFEHLER.ERRid

        rstFEHLER = New OleDb.OleDbCommand(strSQL, gCnn)
        rstFEHLER.ExecuteNonQuery()

        Delete_FEHLER = True
        Exit Function

Fehler_Delete_FEHLER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_FEHLER")
        Delete_FEHLER = False
    End Function

    Public Function Update_FEHLER(ByVal mFEHLER) As Boolean
        Dim rstFEHLER As OleDb.OleDbCommand
        Dim strSQL As String
        Dim chkFEHLER As New FEHLER

        On Error GoTo Fehler_Update_FEHLER

        ' ERRid is both the value set and the WHERE key, and both are taken from the same
        ' property, so the row keeps its id and effectively only ERRtext changes.
        strSQL = "UPDATE FEHLER" & _
                " set ERRid = ?, " & "ERRtext = ? " & _
                " WHERE ERRid = ?"

        rstFEHLER = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds the ? placeholders by the order in which parameters are added, not by these
        ' names, so the order must match set ERRid, ERRtext, then WHERE ERRid.
        rstFEHLER.Parameters.AddWithValue("@ERRid", mFEHLER.ERRid & "")
        rstFEHLER.Parameters.AddWithValue("@ERRtext", mFEHLER.ERRtext & "")
        rstFEHLER.Parameters.AddWithValue("@ERRidAlt", mFEHLER.ERRid)
        rstFEHLER.ExecuteNonQuery()

        Update_FEHLER = True
        Exit Function

Fehler_Update_FEHLER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update FEHLER")
        Update_FEHLER = False
    End Function

    ''' <summary>
    ''' Returns True only when the INSERT ran without error; nFEHLER is late-bound like in the other
    ''' write methods.
    ''' </summary>
    Public Function Insert_FEHLER(ByVal nFEHLER) As Boolean
        Dim rstFEHLER As OleDb.OleDbCommand
        Dim strSQL As String

        On Error GoTo Fehler_Insert_FEHLER

        strSQL = "INSERT INTO FEHLER (" & _
                    "ERRid, " & _
                    "ERRtext" & _
                    ") VALUES (" & _
                     "?, " & _
                     "?)"

        rstFEHLER = New OleDb.OleDbCommand(strSQL, gCnn)
        ' Appending an empty string turns each value into a string, so a missing ERRtext is stored
        ' as an empty string.
        rstFEHLER.Parameters.AddWithValue("@ERRid", nFEHLER.ERRid & "")
        rstFEHLER.Parameters.AddWithValue("@ERRtext", nFEHLER.ERRtext & "")
        rstFEHLER.ExecuteNonQuery()

        Insert_FEHLER = True
        Exit Function

Fehler_Insert_FEHLER:
        ' Error number 5 is reported to the user as an existing key; any other error shows its
        ' number and description.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert FEHLER")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert FEHLER")
        End If
        Insert_FEHLER = False
    End Function

    ''' <summary>
    ''' Returns a new FEHLER filled from the row with id nERRid, or Nothing when no such row exists
    ''' or an error occurs.
    ''' </summary>
    Public Function Read_FEHLER(ByVal nERRid As Long) As FEHLER
        Dim rstFEHLER As OleDb.OleDbCommand
        Dim rstREAD As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim chkFEHLER As New FEHLER


        On Error GoTo Fehler_read_FEHLER
        strSQL = "SELECT * FROM FEHLER WHERE ERRid = " & nERRid
        rstFEHLER = New OleDb.OleDbCommand(strSQL, gCnn)
        rstREAD = rstFEHLER.ExecuteReader
        ' Only the first row is advanced to; HasRows then decides between filling the object and
        ' returning Nothing, so for an id of 0 with no row the result is Nothing rather than an
        ' empty object.
        rstREAD.Read()
        If rstREAD.HasRows Then
            chkFEHLER.ERRid = CheckDBNull(rstREAD.Item("ERRid"), enumObjectType.TypeLong)
            chkFEHLER.ERRtext = CheckDBNull(rstREAD.Item("ERRtext"), enumObjectType.TypeString)
        Else
            chkFEHLER = Nothing
        End If
        rstREAD.Close()
        Read_FEHLER = chkFEHLER
        Exit Function

Fehler_read_FEHLER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_FEHLER")
        Read_FEHLER = Nothing
    End Function

    Public Property ERRid() As Long
        Get
            ERRid = mERRid
        End Get
        Set(ByVal Value As Long)
            mERRid = Value
        End Set
    End Property

    Public Property ERRtext() As String
        Get
            ERRtext = mERRtext
        End Get
        Set(ByVal Value As String)
            mERRtext = Value
        End Set
    End Property

End Class
