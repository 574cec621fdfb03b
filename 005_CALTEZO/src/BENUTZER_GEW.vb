''' <summary>
''' Stores one row of the BENUTZER_GEW table and moves it to and from the database over the shared
''' OleDb connection GCON.syKonstanten.gCnn. A row is keyed by a project number and a user name and
''' carries twelve on/off flags. Insert, Update and Delete each take a filled instance and build one
''' SQL statement. In that statement only the user name travels as a positional ? parameter, while
''' the numbers and flags are concatenated into the text, and the command is then handed to
''' GCON.syFunktionen.OleCommand. Read builds a new instance from the first matching row and, when
''' asked for defaults, falls back to wildcard rows. The flags are held as Boolean but exposed
''' through Integer properties, so the SQL text sees -1 for set and 0 for cleared, and runtime
''' errors end in a message box and a False or Nothing result.
''' </summary>
Public Class BENUTZER_GEW

    ''' <summary>
    ''' Project number half of the row key; every method writes it into the SQL as concatenated text
    ''' rather than as a parameter.
    ''' </summary>
    Private mUSGprojektnr As Long
    ''' <summary>
    ''' User name half of the row key; it is the value each statement binds to a ? parameter, with
    ''' Nothing replaced by an empty string.
    ''' </summary>
    Private mUSGbenutzer As String
    ''' <summary>
    ''' These twelve Boolean flags map one-to-one onto same-named columns; their public properties
    ''' convert them to and from Integer.
    ''' </summary>
    Private mUSGnetto As Boolean
    Private mUSGust As Boolean
    Private mUSGbrutto As Boolean
    Private mUSGka As Boolean
    Private mUSGps As Boolean
    Private mUSGks As Boolean
    Private mUSGpr As Boolean
    Private mUSGvs As Boolean
    Private mUSGre As Boolean
    Private mUSGza As Boolean
    Private mUSGdiff As Boolean
    Private mUSGproz As Boolean

    ''' <summary>
    ''' Removes the row whose key matches the passed instance; Me is not read. Returns True when
    ''' OleCommand reports success, and False when it reports failure or a runtime error occurs.
    ''' </summary>
    Public Function Delete_BENUTZER_GEW(ByVal mBENUTZER_GEW As BENUTZER_GEW) As Boolean

        On Error GoTo Error_BENUTZER_GEW_Delete

        Dim sql As String
        Dim cmd As OleDb.OleDbCommand

        ' The user name is bound to the placeholder while the project number is appended as text.
        ' For example, project 42 and user "anna" give WHERE USGbenutzer = ? AND USGprojektnr =
        ' 42, with "anna" bound to the ?.
        sql = "DELETE FROM BENUTZER_GEW " &
                "WHERE USGbenutzer = ? AND " &
                "USGprojektnr = " & mBENUTZER_GEW.USGprojektnr
        cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
        ' Nothing becomes an empty string so the parameter always has a value; OleDb matches
        ' parameters by position, so the name @USGbenutzer is only a label.
        cmd.Parameters.AddWithValue("@USGbenutzer", If(mBENUTZER_GEW.USGbenutzer, ""))
        If Not GCON.syFunktionen.OleCommand(cmd, "BENUTZER_GEW") Then
            Return False
        End If
        Return True

' Reached only through On Error, because both normal paths return earlier; the error number and
' text are shown and the call reports False.
Error_BENUTZER_GEW_Delete:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER_GEW")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column of the row identified by the passed instance's project number and user
    ''' name. The same instance supplies both the new values and the key, and Me is not read.
    ''' </summary>
    Public Function Update_BENUTZER_GEW(ByVal mBENUTZER_GEW As BENUTZER_GEW) As Boolean
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand


        Dim curold As New BENUTZER_GEW

        On Error GoTo Error_BENUTZER_GEW_Update

        ' Flags are Integer properties, so each concatenates as -1 or 0; for example, USGnetto
        ' True gives USGnetto = -1. The project number in SET is wrapped in gAZ on both sides,
        ' while in WHERE it stands bare.
        sql = "UPDATE BENUTZER_GEW set " &
                "USGprojektnr = " & GCON.syKonstanten.gAZ & mBENUTZER_GEW.USGprojektnr & GCON.syKonstanten.gAZ & ", " &
                "USGbenutzer = ?, " &
                "USGnetto = " & mBENUTZER_GEW.USGnetto & ", " &
                "USGust = " & mBENUTZER_GEW.USGust & ", " &
                "USGbrutto = " & mBENUTZER_GEW.USGbrutto & ", " &
                "USGka = " & mBENUTZER_GEW.USGka & ", " &
                "USGps = " & mBENUTZER_GEW.USGps & ", " &
                "USGks = " & mBENUTZER_GEW.USGks & ", " &
                "USGpr = " & mBENUTZER_GEW.USGpr & ", " &
                "USGvs = " & mBENUTZER_GEW.USGvs & ", " &
                "USGre = " & mBENUTZER_GEW.USGre & ", " &
                "USGza = " & mBENUTZER_GEW.USGza & ", " &
                "USGdiff = " & mBENUTZER_GEW.USGdiff & ", " &
                "USGproz = " & mBENUTZER_GEW.USGproz & "  " &
                "WHERE USGprojektnr = " & mBENUTZER_GEW.USGprojektnr & " AND USGbenutzer = ?"
        cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
        ' The SQL holds two ? placeholders, first in SET and then in WHERE, and OleDb binds them
        ' in the order they are added. This parameter therefore feeds SET and the next one feeds
        ' WHERE; both carry the same value, so the user name column keeps its value.
        cmd.Parameters.AddWithValue("@USGbenutzerNeu", If(mBENUTZER_GEW.USGbenutzer, ""))
        cmd.Parameters.AddWithValue("@USGbenutzer", If(mBENUTZER_GEW.USGbenutzer, ""))
        If Not GCON.syFunktionen.OleCommand(cmd, "BENUTZER_GEW") Then
            Return False
        End If
        Return True

Error_BENUTZER_GEW_Update:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_GEW")
        Return False
    End Function

    ''' <summary>
    ''' Adds a new row from the passed instance; a key collision surfaces as a runtime error and is
    ''' handled at the label below.
    ''' </summary>
    Public Function Insert_BENUTZER_GEW(ByVal mBENUTZER_GEW As BENUTZER_GEW) As Boolean

        On Error GoTo Error_BENUTZER_GEW_Insert

        Dim sql As String
        Dim cmd As OleDb.OleDbCommand

        ' Column list and VALUES list must keep the same order of fourteen entries. Only the
        ' second value, the user name, is a ? parameter; the flags concatenate as -1 or 0, and the
        ' project number is wrapped in gAZ.
        sql = "INSERT INTO BENUTZER_GEW " &
              "(USGprojektnr, USGbenutzer, USGnetto, " &
            " USGust, USGbrutto, USGka, USGps, USGks, USGpr, USGvs, USGre, USGza, USGdiff, USGproz) " &
              "VALUES " &
              "(" & GCON.syKonstanten.gAZ & mBENUTZER_GEW.USGprojektnr & GCON.syKonstanten.gAZ & ", " &
              "?, " &
             "" & mBENUTZER_GEW.USGnetto & ", " &
             "" & mBENUTZER_GEW.USGust & ", " &
             "" & mBENUTZER_GEW.USGbrutto & ", " &
             "" & mBENUTZER_GEW.USGka & ", " &
             "" & mBENUTZER_GEW.USGps & ", " &
             "" & mBENUTZER_GEW.USGks & ", " &
             "" & mBENUTZER_GEW.USGpr & ", " &
             "" & mBENUTZER_GEW.USGvs & ", " &
            "" & mBENUTZER_GEW.USGre & ", " &
            "" & mBENUTZER_GEW.USGza & ", " &
            "" & mBENUTZER_GEW.USGdiff & ", " &
            "" & mBENUTZER_GEW.USGproz & ")"
        cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
        cmd.Parameters.AddWithValue("@USGbenutzer", If(mBENUTZER_GEW.USGbenutzer, ""))
        If Not GCON.syFunktionen.OleCommand(cmd, "BENUTZER_GEW") Then
            Return False
        End If
        Return True

Error_BENUTZER_GEW_Insert:
        ' DupKeyError inspects the error text to choose between the duplicate-key message and the
        ' generic one; both paths return False.
        If GCON.syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_GEW")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER_GEW")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a new instance filled from the first row for the given project and user, or Nothing.
    ''' With nDefault True and no exact row, it tries the project's '*' row and then the '*' row of
    ''' project 0. For example, Read(42, "anna", True) checks (42, anna), then (42, *), then (0, *).
    ''' </summary>
    Public Function Read_BENUTZER_GEW(ByVal nUSGprojektnr As Long, ByVal nUSGbenutzer As String,
                                    ByVal nDefault As Boolean) As BENUTZER_GEW

        Dim sql As String
        Dim cmd As OleDb.OleDbCommand
        Dim rsSet As OleDb.OleDbDataReader

        Dim mBENUTZER_GEW As New BENUTZER_GEW

        On Error GoTo Error_BENUTZER_GEW_Read

        sql = "SELECT * FROM BENUTZER_GEW " &
              "WHERE USGprojektnr = " & nUSGprojektnr & " AND USGbenutzer = ?"
        ' ExecuteReader is called directly on gCnn, so the connection must already be open when
        ' Read is called.
        cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
        cmd.Parameters.AddWithValue("@USGbenutzer", If(nUSGbenutzer, ""))
        rsSet = cmd.ExecuteReader
        ' Moves to the first row, and only that row is used even if several match; HasRows then
        ' tells whether the query returned anything.
        rsSet.Read()
        If rsSet.HasRows Then
            With mBENUTZER_GEW
                ' Each column passes through CheckDBNull with its expected type; the flag values
                ' go through the Integer properties and are stored as Boolean.
                .USGprojektnr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGprojektnr"), GCON.syKonstanten.enumObjectType.LngType)
                .USGbenutzer = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbenutzer"), GCON.syKonstanten.enumObjectType.StrType)
                .USGnetto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGnetto"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGust = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGust"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGbrutto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbrutto"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGka = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGka"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGps = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGps"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGks = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGks"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGpr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGpr"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGvs = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGvs"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGre = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGre"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGza = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGza"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGdiff = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGdiff"), GCON.syKonstanten.enumObjectType.BoolType)
                .USGproz = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGproz"), GCON.syKonstanten.enumObjectType.BoolType)

            End With
        Else
            ' Nothing marks a miss so the fallback steps below can test for it; with nDefault
            ' False it is also the value returned.
            mBENUTZER_GEW = Nothing
        End If
        ' The reader is closed before any further ExecuteReader, because an OleDb connection
        ' allows only one open reader at a time.
        rsSet.Close()


        ' First fallback: a fresh instance is filled from the row for the same project whose user
        ' name is the literal '*', and it is set back to Nothing if that row is missing too.
        If nDefault And mBENUTZER_GEW Is Nothing Then
            mBENUTZER_GEW = New BENUTZER_GEW
            sql = "SELECT * FROM BENUTZER_GEW " &
                  "WHERE USGprojektnr = " & nUSGprojektnr & " AND USGbenutzer = '*'"
            cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
            rsSet = cmd.ExecuteReader
            rsSet.Read()
            If rsSet.HasRows Then
                With mBENUTZER_GEW
                    ' Same mapping as the exact read; a new column must be added to all three
                    ' mapping blocks in this method.
                    .USGprojektnr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGprojektnr"), GCON.syKonstanten.enumObjectType.LngType)
                    .USGbenutzer = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbenutzer"), GCON.syKonstanten.enumObjectType.StrType)
                    .USGnetto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGnetto"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGust = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGust"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGbrutto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbrutto"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGka = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGka"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGps = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGps"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGks = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGks"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGpr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGpr"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGvs = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGvs"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGre = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGre"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGza = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGza"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGdiff = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGdiff"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGproz = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGproz"), GCON.syKonstanten.enumObjectType.BoolType)
                End With
            Else
                mBENUTZER_GEW = Nothing
            End If
            rsSet.Close()
        End If

        ' Second fallback runs only when the project's '*' row was also missing, and it reads the
        ' '*' row of project 0. If that row is absent as well, Nothing is returned.
        If nDefault And mBENUTZER_GEW Is Nothing Then
            mBENUTZER_GEW = New BENUTZER_GEW
            sql = "SELECT * FROM BENUTZER_GEW " &
                  "WHERE USGprojektnr = " & 0 & " AND USGbenutzer = '*'"
            cmd = New OleDb.OleDbCommand(sql, GCON.syKonstanten.gCnn)
            rsSet = cmd.ExecuteReader
            rsSet.Read()
            If rsSet.HasRows Then
                With mBENUTZER_GEW
                    .USGprojektnr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGprojektnr"), GCON.syKonstanten.enumObjectType.LngType)
                    .USGbenutzer = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbenutzer"), GCON.syKonstanten.enumObjectType.StrType)
                    .USGnetto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGnetto"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGust = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGust"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGbrutto = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGbrutto"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGka = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGka"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGps = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGps"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGks = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGks"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGpr = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGpr"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGvs = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGvs"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGre = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGre"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGza = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGza"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGdiff = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGdiff"), GCON.syKonstanten.enumObjectType.BoolType)
                    .USGproz = GCON.syFunktionen.CheckDBNull(rsSet.Item("USGproz"), GCON.syKonstanten.enumObjectType.BoolType)
                End With
            Else
                mBENUTZER_GEW = Nothing
            End If
            rsSet.Close()
        End If

        ' The instance carries the key of the row actually found. After a fallback, USGbenutzer is
        ' '*' and USGprojektnr may be 0 instead of the requested values.
        Return mBENUTZER_GEW

' On error the message is shown and Nothing is returned, which the caller cannot tell apart from a
' row not being found.
Error_BENUTZER_GEW_Read:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER_GEW")
        Return Nothing
    End Function

    Public Property USGprojektnr() As Long
        Get
            Return mUSGprojektnr
        End Get
        Set(ByVal value As Long)
            mUSGprojektnr = value
        End Set
    End Property

    Public Property USGbenutzer() As String
        Get
            Return mUSGbenutzer
        End Get
        Set(ByVal value As String)
            mUSGbenutzer = value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the Boolean field to Integer, giving -1 for True and 0 for False. The
    ''' setter converts back, so any nonzero value such as 1 or -1 stores True; the other flag
    ''' properties follow the same rule.
    ''' </summary>
    Public Property USGnetto() As Integer
        Get
            Return mUSGnetto
        End Get
        Set(ByVal value As Integer)
            mUSGnetto = value
        End Set
    End Property

    Public Property USGust() As Integer
        Get
            Return mUSGust
        End Get
        Set(ByVal value As Integer)
            mUSGust = value
        End Set
    End Property

    Public Property USGbrutto() As Integer
        Get
            Return mUSGbrutto
        End Get
        Set(ByVal value As Integer)
            mUSGbrutto = value
        End Set
    End Property

    Public Property USGka() As Integer
        Get
            Return mUSGka
        End Get
        Set(ByVal value As Integer)
            mUSGka = value
        End Set
    End Property

    Public Property USGps() As Integer
        Get
            Return mUSGps
        End Get
        Set(ByVal value As Integer)
            mUSGps = value
        End Set
    End Property

    Public Property USGks() As Integer
        Get
            Return mUSGks
        End Get
        Set(ByVal value As Integer)
            mUSGks = value
        End Set
    End Property

    Public Property USGpr() As Integer
        Get
            Return mUSGpr
        End Get
        Set(ByVal value As Integer)
            mUSGpr = value
        End Set
    End Property

    Public Property USGvs() As Integer
        Get
            Return mUSGvs
        End Get
        Set(ByVal value As Integer)
            mUSGvs = value
        End Set
    End Property

    Public Property USGre() As Integer
        Get
            Return mUSGre
        End Get
        Set(ByVal value As Integer)
            mUSGre = value
        End Set
    End Property

    Public Property USGza() As Integer
        Get
            Return mUSGza
        End Get
        Set(ByVal value As Integer)
            mUSGza = value
        End Set
    End Property

    Public Property USGdiff() As Integer
        Get
            Return mUSGdiff
        End Get
        Set(ByVal value As Integer)
            mUSGdiff = value
        End Set
    End Property

    ''' <summary>
    ''' Last flag; it closes the SET list in Update and the VALUES list in Insert. A new flag needs
    ''' entries in both of those lists and in all three mapping blocks of Read.
    ''' </summary>
    Public Property USGproz() As Integer
        Get
            Return mUSGproz
        End Get
        Set(ByVal value As Integer)
            mUSGproz = value
        End Set
    End Property

End Class
