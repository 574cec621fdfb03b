Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class BENUTZER_BER

    '-------------------------------------------------------------------------
    ' Class   : BENUTZER_BER
    ' Remarks : Definition der Objekt-Eigenschaften zu BENUTZER_BER
    '-------------------------------------------------------------------------
#Region "   private BENUTZER_BER-Property-Variablen"

    ''' <summary>
    ''' The three fields hold one BENUTZER_BER row as strings. USBbenutzer and USBbereich together
    ''' form the key that Read, Delete and Update match on in their WHERE clauses.
    ''' </summary>
    Private mUSBbenutzer As String
    Private mUSBbereich As String
    Private mUSBberechtigung As String

#End Region

#Region "   BENUTZER_BER-Properties"
    Public Property USBbenutzer() As String
        Get
            Return mUSBbenutzer
        End Get
        Set(ByVal Value As String)
            mUSBbenutzer = Value
        End Set
    End Property

    Public Property USBbereich() As String
        Get
            Return mUSBbereich
        End Get
        Set(ByVal Value As String)
            mUSBbereich = Value
        End Set
    End Property
    Public Property USBberechtigung() As String
        Get
            Return mUSBberechtigung
        End Get
        Set(ByVal Value As String)
            mUSBberechtigung = Value
        End Set
    End Property

#End Region

#Region "   BENUTZER_BER Methoden"
    '-------------------------------------------------------------------------
    ' Function: Delete_BENUTZER_BER
    ' Params  : mBENUTZER_BER
    ' Return  : Success (Boolean)
    '-------------------------------------------------------------------------
    Public Function Delete_BENUTZER_BER(ByVal mBENUTZER_BER As BENUTZER_BER) As Boolean

        Dim gSQL As String
        Dim gDBcmd As System.Data.OleDb.OleDbCommand

        ' Any runtime error jumps to the handler, which shows a message box and returns False
        ' instead of raising. This includes a failed CLng below.
        On Error GoTo Err_Delete_BENUTZER_BER

        ' OleDb binds each ? placeholder by position, not by the name given to AddWithValue, so
        ' parameters must be added in the same order as the placeholders.
        gSQL = "DELETE FROM BENUTZER_BER WHERE USBbenutzer = ? AND USBbereich = ?"
        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBcmd.Parameters.AddWithValue("@USBbenutzer", If(mBENUTZER_BER.USBbenutzer, ""))
        ' USBbereich is stored as a string but compared as a number here: "12" becomes 12. An
        ' empty or non-numeric value makes CLng raise, and the method returns False through the
        ' handler.
        gDBcmd.Parameters.AddWithValue("@USBbereich", CLng(mBENUTZER_BER.USBbereich))

        ' The return value comes only from what OleCommand reports for the command. The number of
        ' rows removed is not looked at.
        If OleCommand(gDBcmd, "BENUTZER_BER") = False Then
            Return False
        Else
            Return True
        End If

' This label is reached only through On Error, because both branches above return first.
Err_Delete_BENUTZER_BER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER_BER")
        Return False
    End Function


    '-------------------------------------------------------------------------
    ' Function: Update_BENUTZER_BER
    ' Params  : mBENUTZER_BER
    ' Return  : Boolean (True/False)
    '-------------------------------------------------------------------------
    Public Function Update_BENUTZER_BER(ByVal mBENUTZER_BER As BENUTZER_BER) As Boolean

        Dim gDBcmd As System.Data.OleDb.OleDbCommand
        Dim gSQL As String
        Dim BENUTZER_BER As New BENUTZER_BER

        On Error GoTo Err_Update_BENUTZER_BER

        'Hochkommas ersetzen
        Replace_Az(mBENUTZER_BER)

        'Update-SQL zusammenstellen
        gSQL = "UPDATE BENUTZER_BER set USBbenutzer = ?" &
                                        ", USBbereich = ?" &
                                        ", USBberechtigung = ?" &
               "  WHERE USBbenutzer = ? AND USBbereich = ?"

        ' Parameters one to three fill the SET list and four and five fill the WHERE clause, all
        ' from the same object. The key columns are therefore written back with the values they
        ' are matched on, and only USBberechtigung really changes. For example, user "abc" and
        ' area "3" rewrite the row abc/3.
        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBcmd.Parameters.AddWithValue("@USBbenutzer", If(mBENUTZER_BER.USBbenutzer, ""))
        gDBcmd.Parameters.AddWithValue("@USBbereich", If(mBENUTZER_BER.USBbereich, ""))
        gDBcmd.Parameters.AddWithValue("@USBberechtigung", If(mBENUTZER_BER.USBberechtigung, ""))
        gDBcmd.Parameters.AddWithValue("@WhereUSBbenutzer", If(mBENUTZER_BER.USBbenutzer, ""))
        ' The SET value for USBbereich goes in as a string, while this WHERE value goes in as a
        ' Long. As in Delete, a non-numeric area ends in the handler.
        gDBcmd.Parameters.AddWithValue("@WhereUSBbereich", CLng(mBENUTZER_BER.USBbereich))

        ' As in Delete, success is whatever OleCommand reports.
        If OleCommand(gDBcmd, "BENUTZER_BER") = False Then
            Return False
        Else
            Return True
        End If

Err_Update_BENUTZER_BER:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_BER")

        Return False
    End Function

    '-------------------------------------------------------------------------
    ' Function: Insert_BENUTZER_BER
    ' Params  : mBENUTZER_BER
    ' Return  : Boolean (True/False)
    '-------------------------------------------------------------------------
    Public Function Insert_BENUTZER_BER(ByVal mBENUTZER_BER As BENUTZER_BER) As Boolean

        Dim gSQL As String
        Dim gDBcmd As System.Data.OleDb.OleDbCommand

        On Error GoTo Err_Insert_BENUTZER_BER

        'Hochkommas ersetzen
        Replace_Az(mBENUTZER_BER)


        ' Replace_Az has already changed double quotes in USBbenutzer on the object the caller
        ' passed in, so the caller sees the changed name as well.
        gSQL = "INSERT INTO BENUTZER_BER (USBbenutzer, USBbereich, USBberechtigung) VALUES (?, ?, ?)"
        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBcmd.Parameters.AddWithValue("@USBbenutzer", If(mBENUTZER_BER.USBbenutzer, ""))
        gDBcmd.Parameters.AddWithValue("@USBbereich", If(mBENUTZER_BER.USBbereich, ""))
        gDBcmd.Parameters.AddWithValue("@USBberechtigung", If(mBENUTZER_BER.USBberechtigung, ""))
        ' The command runs directly instead of through OleCommand, so any database error comes
        ' straight to the handler below.
        gDBcmd.ExecuteNonQuery()

        Return True

Err_Insert_BENUTZER_BER:
        ' An error that DupKeyError recognises from its description counts as success, so
        ' inserting a row that already exists returns True without a message. Any other error
        ' shows a message box and returns False.
        If DupKeyError(Err.Description) = True Then
            Return True
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_BER")
        End If
        Return False
    End Function

    '-------------------------------------------------------------------------
    ' Function: Read_BENUTZER_BER
    ' Remarks : BENUTZER_BER aus DB lesen....
    ' Params  : nUSBbenutzer, nUSBbereich
    ' Return  : BENUTZER_BER
    '-------------------------------------------------------------------------
    Public Function Read_BENUTZER_BER(ByVal nUSBbenutzer As String, ByVal nUSBbereich As Long) As BENUTZER_BER
        Dim gSQL As String
        Dim gDBcmd As System.Data.OleDb.OleDbCommand
        Dim gDBreader As System.Data.OleDb.OleDbDataReader
        Dim mBENUTZER_BER As New BENUTZER_BER

        On Error GoTo Err_Read_BENUTZER_BER

        gSQL = "SELECT * FROM BENUTZER_BER WHERE USBbenutzer = ? AND USBbereich = ?"
        gDBcmd = New System.Data.OleDb.OleDbCommand(gSQL, gCnn)
        gDBcmd.Parameters.AddWithValue("@USBbenutzer", If(nUSBbenutzer, ""))
        ' nUSBbereich is already a Long here, so no conversion is needed, unlike in Delete and
        ' Update.
        gDBcmd.Parameters.AddWithValue("@USBbereich", nUSBbereich)

        gDBreader = gDBcmd.ExecuteReader
        ' Read moves to the first matching row, and HasRows then tells whether the query returned
        ' anything. Only that first row is mapped, even if more would match.
        gDBreader.Read()

        If gDBreader.HasRows Then
            ' Each column is passed through CheckDBNull with the StrTrim option before it is
            ' stored as a string on the new object.
            mBENUTZER_BER.USBbenutzer = CheckDBNull(gDBreader.Item("USBbenutzer"), enumObjectType.StrTrim)
            mBENUTZER_BER.USBbereich = CheckDBNull(gDBreader.Item("USBbereich"), enumObjectType.StrTrim)
            mBENUTZER_BER.USBberechtigung = CheckDBNull(gDBreader.Item("USBberechtigung"), enumObjectType.StrTrim)
        Else
            ' When no row matches, the result is Nothing, so callers must test for Nothing before
            ' using it.
            mBENUTZER_BER = Nothing
        End If

        gDBreader.Close()

        Return (mBENUTZER_BER)

Err_Read_BENUTZER_BER:
        ' When the error struck, the reader may be unassigned, or it may still be open. It is
        ' therefore closed only if it exists and is not already closed. The caller then gets
        ' Nothing, just as for a missing row.
        If gDBreader IsNot Nothing AndAlso Not gDBreader.IsClosed Then gDBreader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_BER")
        Return Nothing
    End Function

    '-------------------------------------------------------------------------
    ' Function: Replace_Az
    ' Remarks : Ersetzt beim Benutzer-Textfeld Anführungszeichen durch Hochkommas
    ' Params  : mBENUTZER_BER
    ' Return  : BENUTZER_BER
    '-------------------------------------------------------------------------
    Private Function Replace_Az(ByVal mBENUTZER_BER As Object) As BENUTZER_BER

        'Anführungszeichen ersetzen
        mBENUTZER_BER.USBbenutzer = Replace(mBENUTZER_BER.USBbenutzer, Chr(34), "'")
        ' Only USBbenutzer is changed: A"B becomes A'B. Both callers ignore the returned object
        ' and rely on the change made to the object they passed in.
        Return mBENUTZER_BER

    End Function
#End Region

End Class
