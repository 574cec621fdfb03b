Imports GCON

Public Class DOK_MV

    ''' <summary>
    ''' Backing fields for the seven DOK_MV columns; the pair mDMVvertragsnr and mDMVstoreid is the
    ''' key every statement in this class uses in its WHERE clause.
    ''' </summary>
    Dim mDMVvertragsnr As Long
    Dim mDMVstoreid As Long
    Dim mDMVloek As String
    ''' <summary>
    ''' Holds the last-change timestamp as read from the table; Update_DOK_MV compares it against
    ''' the caller's copy to detect a change made in between.
    ''' </summary>
    Dim mDMVaeda As Date
    Dim mDMVaeuser As String
    Dim mDMVerda As Date
    Dim mDMVeruser As String

    ''' <summary>
    ''' These two values are not written or read by any of the SQL in this class, so they live only
    ''' on the object.
    ''' </summary>
    Dim m_STtitel As String
    Dim m_STdescription As String
    ''' <summary>
    ''' Deletes the row matching the object's contract number and store id; the parameter is
    ''' untyped, so its members are resolved at run time. Any error shows a message box and returns
    ''' False.
    ''' </summary>
    Function Delete_DOK_MV(ByVal mDOK_MV) As Boolean

        On Error GoTo L0

        Dim cmd As OleDb.OleDbCommand
        Dim cmdstr As String

        ' Both key values are concatenated unquoted, as numbers.
        cmdstr = "DELETE FROM DOK_MV WHERE DMVvertragsnr = " & mDOK_MV.DMVvertragsnr & " AND DMVstoreid = " & mDOK_MV.DMVstoreid

        cmd = New OleDb.OleDbCommand(cmdstr, syKonstanten.gCnn)
        If syFunktionen.OleCommand(cmd, "DOK_MV") = False Then Return False

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_MV")

        Return False


    End Function
    Function Update_DOK_MV(ByVal mDOK_MV As DOK_MV) As Boolean

        Dim cmd As OleDb.OleDbCommand
        Dim cmdstr As String
        Dim m_DOK_MV As New DOK_MV

        On Error GoTo L0

        ' Re-reads the stored row first; Read_DOK_MV returns Nothing both when no row exists and
        ' after its own error, and either case lands in the deleted-by-another-user message below.
        m_DOK_MV = m_DOK_MV.Read_DOK_MV(mDOK_MV.DMVvertragsnr, mDOK_MV.DMVstoreid)

        If m_DOK_MV Is Nothing Then
            MsgBox("Satz wurde zwischenzeitlich von einem anderen Benutzer gelöscht", MsgBoxStyle.Critical, "Fehler in Update DOK_MV")
            Return False
        End If

        ' The stored DMVaeda is checked against the one the caller loaded; if CheckAEDA returns
        ' False the update is abandoned.
        If syFunktionen.CheckAEDA(m_DOK_MV.mDMVaeda, mDOK_MV.DMVaeda) = False Then Return False

        ' Normalises the delete flag so the column holds either "*" or a single space; for example
        ' "x" or an empty string becomes " ".
        If mDOK_MV.DMVloek <> "*" Then
            mDOK_MV.DMVloek = " "
        End If

        ' Rewrites the caller's object in place, because the object is passed by reference value;
        ' the returned object is not used.
        Replace_Az(mDOK_MV)

        cmdstr = "UPDATE DOK_MV set " &
        "DMVvertragsnr = " & syKonstanten.gAZ & mDOK_MV.DMVvertragsnr & syKonstanten.gAZ &
        ", DMVstoreid = " & syKonstanten.gAZ & mDOK_MV.DMVstoreid & syKonstanten.gAZ &
        ", DMVloek = " & syKonstanten.gAZ & mDOK_MV.DMVloek & syKonstanten.gAZ &
        ", DMVaeda = " & syKonstanten.gAZ & Now() & syKonstanten.gAZ &
        ", DMVaeuser = " & syKonstanten.gAZ & syKonstanten.gWinUser & syKonstanten.gAZ &
        ", DMVerda = " & syKonstanten.gAZ & mDOK_MV.DMVerda & syKonstanten.gAZ &
        ", DMVeruser = " & syKonstanten.gAZ & mDOK_MV.DMVeruser & syKonstanten.gAZ &
        "  WHERE " & "DMVvertragsnr = " & mDOK_MV.DMVvertragsnr & " AND " & "DMVstoreid = " & mDOK_MV.DMVstoreid


        cmd = New OleDb.OleDbCommand(cmdstr, syKonstanten.gCnn)
        If syFunktionen.OleCommand(cmd, "DOK_MV") = False Then Return False

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_MV")
        Return False


    End Function
    ''' <summary>
    ''' Inserts a new row built from the object's key and delete flag; the caller's timestamp and
    ''' user fields are ignored.
    ''' </summary>
    Function Insert_DOK_MV(ByVal mDOK_MV) As Boolean

        On Error GoTo L0

        If mDOK_MV.DMVloek <> "*" Then
            mDOK_MV.DMVloek = " "
        End If

        Replace_Az(mDOK_MV)

        Dim cmd As OleDb.OleDbCommand
        Dim cmdstr As String

        cmdstr = "INSERT INTO DOK_MV (DMVvertragsnr, DMVstoreid, DMVloek, DMVaeda, DMVaeuser, DMVerda, DMVeruser) VALUES (" &
        syKonstanten.gAZ & mDOK_MV.DMVvertragsnr & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & mDOK_MV.DMVstoreid & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & mDOK_MV.DMVloek & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & Now() & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & syKonstanten.gWinUser & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & Now() & syKonstanten.gAZ & ", " &
        syKonstanten.gAZ & syKonstanten.gWinUser & syKonstanten.gAZ & ")"

        cmd = New OleDb.OleDbCommand(cmdstr, syKonstanten.gCnn)
        If syFunktionen.OleCommand(cmd, "DOK_MV") = False Then Return False

        Return True

L0:
        ' A duplicate key, as recognised by DupKeyError from the error text, gets its own message;
        ' every other error shows its number and description.
        If syFunktionen.DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden",
            MsgBoxStyle.Critical, "Fehler in Insert DOK_MV")
        Else
            MsgBox("Fehler: " & Err.Number &
            " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_MV")
        End If

        Return False

    End Function
    ''' <summary>
    ''' Loads one row by key and returns it as a new DOK_MV, or Nothing when no row matches or an
    ''' error occurs.
    ''' </summary>
    Function Read_DOK_MV(ByVal nDMVvertragsnr As Long, ByVal nDMVstoreid As Long) As DOK_MV

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim cmdstr As String

        Dim mDOK_MV As New DOK_MV

        On Error GoTo L0

        cmdstr = "SELECT * FROM DOK_MV" &
        " WHERE DMVvertragsnr = " & nDMVvertragsnr & " AND DMVstoreid = " & nDMVstoreid

        cmd = New OleDb.OleDbCommand(cmdstr, syKonstanten.gCnn)

        dr = cmd.ExecuteReader

        ' Read is called once before HasRows is tested, so only the first matching row is taken.
        dr.Read()

        If dr.HasRows Then

            ' Each column passes through CheckDBNull together with its expected type before it is
            ' assigned.
            mDOK_MV.DMVvertragsnr = syFunktionen.CheckDBNull(dr("DMVvertragsnr"), syKonstanten.enumObjectType.myLong)
            mDOK_MV.DMVstoreid = syFunktionen.CheckDBNull(dr("DMVstoreid"), syKonstanten.enumObjectType.myLong)
            mDOK_MV.DMVloek = syFunktionen.CheckDBNull(dr("DMVloek"), syKonstanten.enumObjectType.myString)
            mDOK_MV.DMVaeda = syFunktionen.CheckDBNull(dr("DMVaeda"), syKonstanten.enumObjectType.myDate)
            mDOK_MV.DMVaeuser = syFunktionen.CheckDBNull(dr("DMVaeuser"), syKonstanten.enumObjectType.myString)
            mDOK_MV.DMVerda = syFunktionen.CheckDBNull(dr("DMVerda"), syKonstanten.enumObjectType.myDate)
            mDOK_MV.DMVeruser = syFunktionen.CheckDBNull(dr("DMVeruser"), syKonstanten.enumObjectType.myString)

        Else
            mDOK_MV = Nothing
        End If

        dr.Close()

        Return mDOK_MV

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_MV")

        Return Nothing

    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in the three text fields, which are later
    ''' wrapped in gAZ inside the SQL strings.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOK_MV) As DOK_MV

        mDOK_MV.DMVloek = Replace(mDOK_MV.DMVloek, Chr(34), "'")
        mDOK_MV.DMVaeuser = Replace(mDOK_MV.DMVaeuser, Chr(34), "'")
        mDOK_MV.DMVeruser = Replace(mDOK_MV.DMVeruser, Chr(34), "'")
        Return mDOK_MV

    End Function

    ''' <summary>
    ''' Contract number; together with DMVstoreid it identifies the row in the Read, Update and
    ''' Delete statements.
    ''' </summary>
    Public Property DMVvertragsnr() As Long
        Get

            Return mDMVvertragsnr
        End Get
        Set(ByVal Value As Long)


            mDMVvertragsnr = Value
        End Set
    End Property
    Public Property DMVstoreid() As Long
        Get

            Return mDMVstoreid
        End Get
        Set(ByVal Value As Long)


            mDMVstoreid = Value
        End Set
    End Property
    Public Property DMVloek() As String
        Get

            Return mDMVloek
        End Get
        Set(ByVal Value As String)


            mDMVloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Change timestamp; it must keep the value loaded by Read_DOK_MV for Update_DOK_MV to pass its
    ''' comparison.
    ''' </summary>
    Public Property DMVaeda() As Date
        Get

            Return mDMVaeda
        End Get
        Set(ByVal Value As Date)


            mDMVaeda = Value
        End Set
    End Property
    Public Property DMVaeuser() As String
        Get

            Return mDMVaeuser
        End Get
        Set(ByVal Value As String)


            mDMVaeuser = Value
        End Set
    End Property
    Public Property DMVerda() As Date
        Get

            Return mDMVerda
        End Get
        Set(ByVal Value As Date)


            mDMVerda = Value
        End Set
    End Property
    Public Property DMVeruser() As String
        Get

            Return mDMVeruser
        End Get
        Set(ByVal Value As String)


            mDMVeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' Title and description values that are held only on this object and are not stored by this
    ''' class.
    ''' </summary>
    Public Property _STtitel() As String
        Get

            Return m_STtitel
        End Get
        Set(ByVal Value As String)

            m_STtitel = Value
        End Set
    End Property
    Public Property _STdescription() As String
        Get

            Return m_STdescription
        End Get
        Set(ByVal Value As String)

            m_STdescription = Value
        End Set
    End Property
End Class
