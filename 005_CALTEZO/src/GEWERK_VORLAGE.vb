' Maps rows of the GEWERK_VORLAGE table, keyed by GWKgwvorlage, to instances of this class, and
' deletes, updates, inserts and reads them through OLE DB commands on the shared connection gCnn.
' Each write method builds a command with positional ? placeholders, binds values through
' AddParameter in placeholder order, and hands the command to OleCommand. Update first calls
' Read_GEWERK_VORLAGE and passes the stored and supplied GWKaeda values to CheckAEDA before
' writing. Update and Insert normalise GWKloek and run Replace_Az on the caller's object first.
' Errors are caught with On Error, shown in a message box and turned into False or Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class GEWERK_VORLAGE
    Private mGWKgwvorlage As String
    Private mGWKbezeichnung As String
    Private mGWKbemerkung As String
    Private mGWKland As String
    ''' <summary>
    ''' After Update or Insert this holds "*" or a single space, because any other value is replaced
    ''' by a space before writing.
    ''' </summary>
    Private mGWKloek As String
    ''' <summary>
    ''' Change timestamp, which Update passes, stored and supplied, to CheckAEDA; the update stops
    ''' with False when that check fails.
    ''' </summary>
    Private mGWKaeda As Date
    Private mGWKaeuser As String
    Private mGWKerda As Date
    Private mGWKeruser As String

    ''' <summary>
    ''' The argument is untyped, so the GWKgwvorlage lookup is late-bound; only the key is used,
    ''' bound to the single placeholder.
    ''' </summary>
    Public Function Delete_GEWERK_VORLAGE(ByVal mGEWERK_VORLAGE) As Boolean
        On Error GoTo Fehler
        Dim OleCmd As OleDb.OleDbCommand
        Dim SQL As String = "DELETE FROM GEWERK_VORLAGE WHERE GWKgwvorlage = ?"

        OleCmd = New OleDb.OleDbCommand(SQL, gCnn)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKgwvorlage)
        ' A False result from OleCommand is passed on without a message from this method.
        If OleCommand(OleCmd, "GEWERK_VORLAGE") = False Then Return False

        Return True

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GEWERK_VORLAGE")
        Return False

    End Function
    Public Function Update_GEWERK_VORLAGE(ByVal mGEWERK_VORLAGE) As Boolean
        Dim OleCmd As OleDb.OleDbCommand
        Dim SQL As String
        Dim mSatz As New GEWERK_VORLAGE

        On Error GoTo Fehler
        ' Reads the current row so its stored GWKaeda can be compared; if no row exists, Read
        ' returns Nothing, the field access raises an error, and the Fehler handler reports it and
        ' returns False.
        mSatz = mSatz.Read_GEWERK_VORLAGE(mGEWERK_VORLAGE.GWKgwvorlage)
        If CheckAEDA(mSatz.mGWKaeda, mGEWERK_VORLAGE.GWKaeda) = False Then Return False
        ' Example: "x" or "" becomes " ", while "*" stays as it is.
        If mGEWERK_VORLAGE.GWKloek <> "*" Then mGEWERK_VORLAGE.GWKloek = " "
        ' Changes the caller's object in place; the returned value is not used.
        Replace_Az(mGEWERK_VORLAGE)
        ' GWKaeda gets the current time and GWKerda the caller's value as text wrapped in gAZ
        ' rather than bound parameters; the eight ? placeholders are filled in the order of the
        ' AddParameter calls below, so the key appears first as the new value and last in WHERE.
        SQL = "UPDATE GEWERK_VORLAGE set GWKgwvorlage = ?, " _
         & "GWKbezeichnung = ?, " _
         & "GWKbemerkung = ?, " _
         & "GWKland = ?, " _
         & "GWKloek = ?, " _
         & "GWKaeda = " & gAZ & Now() & gAZ & ", " _
         & "GWKaeuser = ?, " _
         & "GWKerda = " & gAZ & mGEWERK_VORLAGE.GWKerda & gAZ & ", " _
         & "GWKeruser = ? " _
         & " WHERE GWKgwvorlage = ?"
        OleCmd = New OleDb.OleDbCommand(SQL, gCnn)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKgwvorlage)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKbezeichnung)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKbemerkung)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKland)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKloek)
        ' GWKaeuser is always written as the current gWinUser, whatever the object holds.
        AddParameter(OleCmd, gWinUser)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKeruser)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKgwvorlage)
        If OleCommand(OleCmd, "GEWERK_VORLAGE") = False Then Return False

        Return True

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERK_VORLAGE")
        Return False
    End Function
    Public Function Insert_GEWERK_VORLAGE(ByVal mGEWERK_VORLAGE) As Boolean
        On Error GoTo Fehler
        If mGEWERK_VORLAGE.GWKloek <> "*" Then mGEWERK_VORLAGE.GWKloek = " "
        Replace_Az(mGEWERK_VORLAGE)
        Dim OleCmd As OleDb.OleDbCommand
        Dim SQL As String

        ' Both timestamps use Now() inline; the seven placeholders take the five field values and
        ' then gWinUser twice, for GWKaeuser and GWKeruser.
        SQL = "INSERT INTO GEWERK_VORLAGE (GWKgwvorlage, GWKbezeichnung, GWKbemerkung, GWKland, GWKloek, GWKaeda, GWKaeuser, GWKerda, GWKeruser) " _
            & "VALUES (?, ?, ?, " _
            & "?, ?, " & gAZ & Now() & gAZ & ", ?, " _
            & gAZ & Now() & gAZ & ", ?)"

        OleCmd = New OleDb.OleDbCommand(SQL, gCnn)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKgwvorlage)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKbezeichnung)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKbemerkung)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKland)
        AddParameter(OleCmd, mGEWERK_VORLAGE.GWKloek)
        AddParameter(OleCmd, gWinUser)
        AddParameter(OleCmd, gWinUser)
        If OleCommand(OleCmd, "GEWERK_VORLAGE") = False Then Return False

        Return True

Fehler:
        ' A duplicate key gets its own message; any other error shows number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GEWERK_VORLAGE")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GEWERK_VORLAGE")
        Return False
    End Function
    Public Function Read_GEWERK_VORLAGE(ByVal nGWKgwvorlage As String) As GEWERK_VORLAGE
        Dim OleCmd As OleDb.OleDbCommand
        Dim OleRead As OleDb.OleDbDataReader
        Dim SQL As String
        Dim mGEWERK_VORLAGE As New GEWERK_VORLAGE

        On Error GoTo Fehler

        SQL = "SELECT * FROM GEWERK_VORLAGE WHERE GWKgwvorlage = ?"
        OleCmd = New OleDb.OleDbCommand(SQL, gCnn)
        AddParameter(OleCmd, nGWKgwvorlage)
        OleRead = OleCmd.ExecuteReader
        ' Read is called before HasRows is checked; with no matching row the method returns
        ' Nothing rather than an empty object.
        OleRead.Read()
        If OleRead.HasRows = True Then
            ' Each column goes through CheckDBNull with its expected type before it is assigned.
            mGEWERK_VORLAGE.GWKgwvorlage = CheckDBNull(OleRead.Item("GWKgwvorlage"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKbezeichnung = CheckDBNull(OleRead.Item("GWKbezeichnung"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKbemerkung = CheckDBNull(OleRead.Item("GWKbemerkung"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKland = CheckDBNull(OleRead.Item("GWKland"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKloek = CheckDBNull(OleRead.Item("GWKloek"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKaeda = CheckDBNull(OleRead.Item("GWKaeda"), enumObjectType.VT_DATE)
            mGEWERK_VORLAGE.GWKaeuser = CheckDBNull(OleRead.Item("GWKaeuser"), enumObjectType.VT_STRING)
            mGEWERK_VORLAGE.GWKerda = CheckDBNull(OleRead.Item("GWKerda"), enumObjectType.VT_DATE)
            mGEWERK_VORLAGE.GWKeruser = CheckDBNull(OleRead.Item("GWKeruser"), enumObjectType.VT_STRING)
        Else
            mGEWERK_VORLAGE = Nothing
        End If
        OleRead.Close()
        Return mGEWERK_VORLAGE

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GEWERK_VORLAGE")
        Return Nothing

    End Function
    ''' <summary>
    ''' Binds every value as a string, with Nothing sent as an empty string; OLE DB matches ?
    ''' placeholders by position, so the call order must follow the SQL text.
    ''' </summary>
    Private Sub AddParameter(ByVal OleCmd As OleDb.OleDbCommand, ByVal Value As Object)
        OleCmd.Parameters.AddWithValue("?", If(Value Is Nothing, "", CStr(Value)))
    End Sub
    ''' <summary>
    ''' Turns double quotes into single quotes in six text fields; GWKland is left unchanged.
    ''' </summary>
    Private Function Replace_Az(ByVal mGEWERK_VORLAGE) As GEWERK_VORLAGE
        mGEWERK_VORLAGE.GWKgwvorlage = Replace(mGEWERK_VORLAGE.GWKgwvorlage, """", "'")
        mGEWERK_VORLAGE.GWKbezeichnung = Replace(mGEWERK_VORLAGE.GWKbezeichnung, """", "'")
        mGEWERK_VORLAGE.GWKbemerkung = Replace(mGEWERK_VORLAGE.GWKbemerkung, """", "'")
        mGEWERK_VORLAGE.GWKloek = Replace(mGEWERK_VORLAGE.GWKloek, """", "'")
        mGEWERK_VORLAGE.GWKaeuser = Replace(mGEWERK_VORLAGE.GWKaeuser, """", "'")
        mGEWERK_VORLAGE.GWKeruser = Replace(mGEWERK_VORLAGE.GWKeruser, """", "'")
        Return mGEWERK_VORLAGE
    End Function
#Region "Properties"
    ''' <summary>
    ''' Plain get/set wrappers over the private fields; the SQL methods reach them through late
    ''' binding on their untyped arguments.
    ''' </summary>
    Public Property GWKgwvorlage() As String
        Set(ByVal value As String)
            Me.mGWKgwvorlage = value
        End Set
        Get
            GWKgwvorlage = Me.mGWKgwvorlage
        End Get
    End Property
    Public Property GWKbezeichnung() As String
        Set(ByVal value As String)
            Me.mGWKbezeichnung = value
        End Set
        Get
            GWKbezeichnung = Me.mGWKbezeichnung
        End Get
    End Property
    Public Property GWKbemerkung() As String
        Set(ByVal value As String)
            Me.mGWKbemerkung = value
        End Set
        Get
            GWKbemerkung = Me.mGWKbemerkung
        End Get
    End Property
    Public Property GWKland() As String
        Set(ByVal value As String)
            Me.mGWKland = value
        End Set
        Get
            GWKland = Me.mGWKland
        End Get
    End Property
    Public Property GWKloek() As String
        Set(ByVal value As String)
            Me.mGWKloek = value
        End Set
        Get
            GWKloek = Me.mGWKloek
        End Get
    End Property
    Public Property GWKaeda() As Date
        Set(ByVal value As Date)
            Me.mGWKaeda = value
        End Set
        Get
            GWKaeda = Me.mGWKaeda
        End Get
    End Property
    Public Property GWKaeuser() As String
        Set(ByVal value As String)
            Me.mGWKaeuser = value
        End Set
        Get
            GWKaeuser = Me.mGWKaeuser
        End Get
    End Property
    Public Property GWKerda() As Date
        Set(ByVal value As Date)
            Me.mGWKerda = value
        End Set
        Get
            GWKerda = Me.mGWKerda
        End Get
    End Property
    Public Property GWKeruser() As String
        Set(ByVal value As String)
            Me.mGWKeruser = value
        End Set
        Get
            GWKeruser = Me.mGWKeruser
        End Get
    End Property
#End Region
End Class
