Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb

''' <summary>
''' Each instance serves both as one EMLlog row and as the gateway for that row's SQL. The Delete,
''' Update and Insert methods take the row to act on as an argument and ignore the fields of the
''' instance they are called on.
''' </summary>
Public Class EMLlog

    ''' <summary>
    ''' Deletes by EMLid alone, and a Nothing id is sent as an empty string. It returns False if
    ''' OleCommand reports failure or an exception reaches the handler.
    ''' </summary>
    Public Function Delete_EMLlog(ByVal mEMLlog As EMLlog) As Boolean
        On Error GoTo Fehlerbehandlung

        Dim cmd_String As String
        Dim cmd As OleDbCommand

        cmd_String = "DELETE FROM EMLlog WHERE EMLid = ?"
        cmd = New OleDbCommand(cmd_String, gCnn)
        cmd.Parameters.AddWithValue("@EMLid", If(mEMLlog.EMLid, ""))
        If OleCommand(cmd, "EMLlog") = False Then Delete_EMLlog = False : Exit Function

        cmd = Nothing

        Delete_EMLlog = True
        Exit Function

Fehlerbehandlung:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_EMLlog")
        Delete_EMLlog = False
        Exit Function
    End Function

    ''' <summary>
    ''' OleDb binds the ? markers by position, so the order of the AddWithValue calls must match the
    ''' order of the markers. The parameter names are not used for binding.
    ''' </summary>
    Public Function Update_EMLlog(ByVal mEMLlog As EMLlog) As Boolean
        Dim nEMLlog As New EMLlog
        On Error GoTo Fehlerbehandlung

        Dim cmd_String As String
        Dim cmd As OleDbCommand

        ' Replace_Az changes the caller's object itself, so after this call the caller's EMLid and
        ' EMLfolder already have their double quotes replaced.
        mEMLlog = Replace_Az(mEMLlog)

        cmd_String = "UPDATE EMLlog set " & _
            "EMLid = ?, " & _
            "EMLprojektnr = ?, " & _
            "EMLfolder = ?, " & _
            "EMLgfnummer = ?  " & _
"WHERE EMLid = ?"
        cmd = New OleDbCommand(cmd_String, gCnn)
        ' EMLid fills both the SET value and the WHERE value, so this method rewrites a row under
        ' the same key and cannot change a row's key.
        cmd.Parameters.AddWithValue("@EMLid", If(mEMLlog.EMLid, ""))
        ' The Long project and number fields are sent as text through CStr.
        cmd.Parameters.AddWithValue("@EMLprojektnr", CStr(mEMLlog.EMLprojektnr))
        cmd.Parameters.AddWithValue("@EMLfolder", If(mEMLlog.EMLfolder, ""))
        cmd.Parameters.AddWithValue("@EMLgfnummer", CStr(mEMLlog.EMLgfnummer))
        cmd.Parameters.AddWithValue("@EMLidAlt", If(mEMLlog.EMLid, ""))
        If OleCommand(cmd, "EMLlog") = False Then Update_EMLlog = False : Exit Function

        cmd = Nothing

        Update_EMLlog = True
        Exit Function

Fehlerbehandlung:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update EMLlog")
        Update_EMLlog = False
        Exit Function

    End Function

    ''' <summary>
    ''' Adds a new row after the same quote replacement as Update_EMLlog. The four parameters follow
    ''' the column list in order.
    ''' </summary>
    Public Function Insert_EMLlog(ByVal mEMLlog As EMLlog) As Boolean
        On Error GoTo Fehlerbehandlung

        Dim cmd_String As String
        Dim cmd As OleDbCommand

        mEMLlog = Replace_Az(mEMLlog)

        cmd_String = "INSERT INTO EMLlog (EMLid, EMLprojektnr, EMLfolder, EMLgfnummer) VALUES " & _
        "(?, ?, ?, ?)"

        cmd = New OleDbCommand(cmd_String, gCnn)
        cmd.Parameters.AddWithValue("@EMLid", If(mEMLlog.EMLid, ""))
        cmd.Parameters.AddWithValue("@EMLprojektnr", CStr(mEMLlog.EMLprojektnr))
        cmd.Parameters.AddWithValue("@EMLfolder", If(mEMLlog.EMLfolder, ""))
        cmd.Parameters.AddWithValue("@EMLgfnummer", CStr(mEMLlog.EMLgfnummer))
        If OleCommand(cmd, "EMLlog") = False Then Insert_EMLlog = False : Exit Function

        cmd = Nothing

        Insert_EMLlog = True
        Exit Function

Fehlerbehandlung:
        ' If the key already exists, the user is told and the function still returns True, so
        ' callers treat the insert as successful.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert EMLlog")
            Insert_EMLlog = True
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert EMLlog")
            Insert_EMLlog = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Reads one row by EMLid, left-joined to BENUTZER_FLR on the folder, so the _USF fields come
    ''' through CheckDBNull even when no folder matches. Only the first joined row is used.
    ''' </summary>
    Public Function Read_EMLlog(ByVal nEMLid As String) As EMLlog
        Dim nEMLlog As New EMLlog
        On Error GoTo Fehlerbehandlung
        Dim cmd_String As String
        Dim rs As OleDbDataReader = Nothing
        Dim cmd As OleDbCommand

        cmd_String = "SELECT * FROM EMLlog LEFT JOIN BENUTZER_FLR on EMLfolder = USFfolder WHERE EMLid = ?"
        cmd = New OleDbCommand(cmd_String, gCnn)
        cmd.Parameters.AddWithValue("@EMLid", If(nEMLid, ""))

        rs = cmd.ExecuteReader

        ' Read is called before HasRows is checked; when no row matches, the method returns
        ' Nothing.
        rs.Read()
        If rs.HasRows Then
            nEMLlog.EMLid = CheckDBNull(rs("EMLid"), enumObjectType.StrType)
            nEMLlog.EMLprojektnr = CheckDBNull(rs("EMLprojektnr"), enumObjectType.StrType)
            nEMLlog.EMLfolder = CheckDBNull(rs("EMLfolder"), enumObjectType.StrType)
            nEMLlog.EMLgfnummer = CheckDBNull(rs("EMLgfnummer"), enumObjectType.StrType)

            ' The two _USF properties are filled only here; Insert_EMLlog and Update_EMLlog never
            ' write them.
            nEMLlog._USFprojektnr = CheckDBNull(rs("USFprojektnr"), enumObjectType.LngType)
            nEMLlog._USFfolder = CheckDBNull(rs("USFfolder"), enumObjectType.StrType)
        Else
            nEMLlog = Nothing
        End If
        rs.Close()
        rs = Nothing
        cmd = Nothing

        Read_EMLlog = nEMLlog
        Exit Function

Fehlerbehandlung:
        If rs IsNot Nothing AndAlso Not rs.IsClosed Then rs.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_EMLlog")
        Read_EMLlog = Nothing
        Exit Function

    End Function

    ''' <summary>
    ''' The parameter has no declared type, so member access is late-bound. A double quote in the id
    ''' or folder becomes a single quote, for example ab"c becomes ab'c.
    ''' </summary>
    Private Function Replace_Az(ByVal mEMLlog) As EMLlog
        mEMLlog.EMLid = Replace(mEMLlog.EMLid, Chr(34), "'")
        mEMLlog.EMLfolder = Replace(mEMLlog.EMLfolder, Chr(34), "'")

        Replace_Az = mEMLlog
    End Function

    Dim mEMLid As String
    Public Property EMLid() As String
        Get
            EMLid = mEMLid
        End Get
        Set(ByVal Value As String)
            mEMLid = Value
        End Set
    End Property

    ''' <summary>
    ''' The readers fill this Long from a value read as text, so the column must convert to a
    ''' number.
    ''' </summary>
    Dim mEMLprojektnr As Long
    Public Property EMLprojektnr() As Long
        Get
            EMLprojektnr = mEMLprojektnr
        End Get
        Set(ByVal Value As Long)
            mEMLprojektnr = Value
        End Set
    End Property

    Dim mEMLfolder As String
    Public Property EMLfolder() As String
        Get
            EMLfolder = mEMLfolder
        End Get
        Set(ByVal Value As String)
            mEMLfolder = Value
        End Set
    End Property

    Dim mEMLgfnummer As Long
    Public Property EMLgfnummer() As Long
        Get
            EMLgfnummer = mEMLgfnummer
        End Get
        Set(ByVal Value As Long)
            mEMLgfnummer = Value
        End Set
    End Property

    ''' <summary>
    ''' This field and m_USFfolder hold values from the joined BENUTZER_FLR row, not from EMLlog.
    ''' </summary>
    Dim m_USFprojektnr As Long
    Public Property _USFprojektnr() As Long
        Get
            _USFprojektnr = m_USFprojektnr
        End Get
        Set(ByVal Value As Long)
            m_USFprojektnr = Value
        End Set
    End Property
    Dim m_USFfolder As String
    Public Property _USFfolder() As String
        Get
            _USFfolder = m_USFfolder
        End Get
        Set(ByVal Value As String)
            m_USFfolder = Value
        End Set
    End Property
End Class
