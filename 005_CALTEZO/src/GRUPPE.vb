' Reads and writes rows of the GRUPPE table over the shared OleDb connection gCnn, one GRUPPE
' object per row, keyed by GRPhgruppe, GRPprojektnr and GRPgruppe. Insert, update and delete bind
' text values to positional ? parameters and put the project number and dates straight into the
' SQL. They then run the command through OleCommand and return False when it fails. Update checks
' the stored change date first, and when GRPhgruppe changes it writes the new value into
' GRUPPE_MBR and BENUTZER_GRP. When a row with GRPauto is deleted, or GRPauto goes from empty to
' filled or back, each member is logged through A_BO.Newsletter_Log with "+" or "-".
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance holds one row, and the data methods are instance members except the two shared
''' lookups, so a throwaway instance is used to call them, as Update_GRUPPE does with OldLine.
''' </summary>
Public Class GRUPPE
    Private mGRPhgruppe As String
    Private mGRPprojektnr As Long
    Private mGRPgruppe As String
    Private mGRPart As String
    Private mGRPbezeichnung As String
    Private mGRPauto As String
    ''' <summary>
    ''' Deletion marker: Insert_GRUPPE and Update_GRUPPE store only "*" or a single space here.
    ''' </summary>
    Private mGRPloek As String
    ''' <summary>
    ''' Last change timestamp; Update_GRUPPE compares the caller's copy with the stored one through
    ''' CheckAEDA and then writes Now.
    ''' </summary>
    Private mGRPaeda As Date
    Private mGRPaeuser As String
    ''' <summary>
    ''' Creation timestamp, set to Now on insert and written back from the object by Update_GRUPPE,
    ''' so it keeps its value.
    ''' </summary>
    Private mGRPerda As Date
    Private mGRPeruser As String

    ''' <summary>
    ''' Deletes the row matching the object's three key fields. The untyped parameter is late bound,
    ''' so any object exposing these GRP properties is accepted. Returns False if the delete command
    ''' fails or any error is raised.
    ''' </summary>
    Public Function Delete_GRUPPE(ByVal mGRUPPE) As Boolean
        On Error GoTo ErrorHandler
        Dim lCmd As OleDb.OleDbCommand

        ' The project number is a Long and goes directly into the SQL text; the two text keys are
        ' bound by position, so the AddWithValue order below must follow the order of the ?
        ' markers.
        Dim lSql As String = "DELETE FROM GRUPPE " & _
        "WHERE GRPhgruppe = ? AND GRPprojektnr = " & mGRUPPE.GRPprojektnr & _
        " AND GRPgruppe = ?"
        lCmd = New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPhgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
        ' If the delete fails, the newsletter log is not touched.
        If Not OleCommand(lCmd, "GRUPPE") Then Return False

        ' newsletter
        If mGRUPPE.GRPauto <> "" Then
            ' Only groups with a GRPauto value feed the newsletter log. Every member row still
            ' matching the key is logged with "-" for that GRPauto, without the GRMnomail test
            ' used when auto is switched on.
            Dim mListe As New GRUPPE_MBRListe
            ' SqlText doubles single quotes so each key can sit inside a quoted literal, e.g. AB'C
            ' becomes AB''C.
            Call mListe.Load_GRUPPE_MBR_Liste("", "WHERE GRMhgruppe = '" & SqlText(mGRUPPE.GRPhgruppe) & "' AND GRMprojektnr = " & mGRUPPE.GRPprojektnr & " AND GRMgruppe = '" & SqlText(mGRUPPE.GRPgruppe) & "'", "YES")
            ' Positions start at 1; with no members the loop body never runs.
            For i As Long = 1 To mListe.Count_GRUPPE_MBR
                Dim mLine As New GRUPPE_MBR
                mLine = mListe.Get_GRUPPE_MBR(i)
                Call A_BO.Newsletter_Log(mGRUPPE.GRPauto, mLine.GRMadnr, "-")
            Next
        End If
        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GRUPPE")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites the row stored under xHgruppe, the group's GRPhgruppe before the change, with the
    ''' values in mGRUPPE, which may carry a new GRPhgruppe. Project number and GRPgruppe also
    ''' locate the row, so they must match the stored row.
    ''' </summary>
    Public Function Update_GRUPPE(ByVal mGRUPPE As GRUPPE, ByVal xHgruppe As String) As Boolean
        Dim OldLine As New GRUPPE
        On Error GoTo ErrorHandler
        ' OldLine is the stored row before the change. If none exists, Read_GRUPPE returns Nothing
        ' and the next line raises an error, which the handler reports and turns into False.
        OldLine = OldLine.Read_GRUPPE(xHgruppe, mGRUPPE.GRPprojektnr, mGRUPPE.GRPgruppe)
        ' CheckAEDA compares the stored GRPaeda with the one the caller loaded; if it returns
        ' False, nothing is written.
        If CheckAEDA(OldLine.mGRPaeda, mGRUPPE.GRPaeda) = False Then Return False
        ' Any value other than "*" is normalised to a single space, e.g. "x" and "" both become "
        ' ".
        If mGRUPPE.GRPloek <> "*" Then mGRUPPE.GRPloek = " "
        ' Replace_Az changes mGRUPPE itself, so its return value is not needed.
        Call Replace_Az(mGRUPPE)

        ' The project number and GRPerda are placed between gAZ delimiters, and GRPaeda takes the
        ' current time. GRPerda comes from the object, so the creation date is kept.
        Dim lSql As String = "UPDATE GRUPPE set GRPhgruppe = ?, " & _
        "GRPprojektnr = " & gAZ & mGRUPPE.GRPprojektnr & gAZ & ", " & _
        "GRPgruppe = ?, " & _
        "GRPart = ?, " & _
        "GRPbezeichnung = ?, " & _
        "GRPauto = ?, " & _
        "GRPloek = ?, " & _
        "GRPaeda = " & gAZ & Now & gAZ & ", " & _
        "GRPaeuser = ?, " & _
        "GRPerda = " & gAZ & mGRUPPE.GRPerda & gAZ & ", " & _
        "GRPeruser = ?" & _
        "  WHERE GRPhgruppe = ? AND GRPprojektnr = " & mGRUPPE.GRPprojektnr & _
        " AND GRPgruppe = ?"

        ' The bind order matches the ten ? markers: new values first, gWinUser as GRPaeuser, then
        ' the old key xHgruppe and GRPgruppe for the WHERE clause.
        Dim lCmd As New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPhgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPart, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPbezeichnung, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPauto, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPloek, ""))
        lCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPeruser, ""))
        lCmd.Parameters.AddWithValue("?", If(xHgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
        If Not OleCommand(lCmd, "GRUPPE") Then Return False

        ' A changed GRPhgruppe is written into the member rows and BENUTZER_GRP rows that still
        ' hold the old value, so they keep pointing at this group. Each step returns False if its
        ' command fails, and steps already run stay written.
        If xHgruppe <> mGRUPPE.GRPhgruppe Then
            lSql = "UPDATE GRUPPE_MBR set GRMhgruppe = ? WHERE GRMprojektnr = " & mGRUPPE.GRPprojektnr & _
            " AND GRMgruppe = ? AND GRMhgruppe = ?"
            lCmd = New OleDb.OleDbCommand(lSql, gCnn)
            lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPhgruppe, ""))
            lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
            lCmd.Parameters.AddWithValue("?", If(xHgruppe, ""))
            If Not OleCommand(lCmd, "GRUPPE_MBR") Then Return False
            lSql = "UPDATE BENUTZER_GRP set USGhgruppe = ? WHERE USGprojektnr = " & mGRUPPE.GRPprojektnr & _
            " AND USGgruppe = ? AND USGhgruppe = ?"
            lCmd = New OleDb.OleDbCommand(lSql, gCnn)
            lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPhgruppe, ""))
            lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
            lCmd.Parameters.AddWithValue("?", If(xHgruppe, ""))
            If Not OleCommand(lCmd, "BENUTZER_GRP") Then Return False
        End If

        ' newsletter
        If OldLine.GRPauto = "" And mGRUPPE.GRPauto <> "" Then
            ' Auto switched on: members are read under the new GRPhgruppe, which the step above
            ' has already written. Each member without GRMnomail is logged with "+".
            Dim mListe As New GRUPPE_MBRListe
            Call mListe.Load_GRUPPE_MBR_Liste("", "WHERE GRMhgruppe = '" & SqlText(mGRUPPE.GRPhgruppe) & "' AND GRMprojektnr = " & mGRUPPE.GRPprojektnr & " AND GRMgruppe = '" & SqlText(mGRUPPE.GRPgruppe) & "'", "YES")
            For i As Long = 1 To mListe.Count_GRUPPE_MBR
                Dim mLine As New GRUPPE_MBR
                mLine = mListe.Get_GRUPPE_MBR(i)
                If mLine.GRMnomail = FALSE Then Call A_BO.Newsletter_Log(mGRUPPE.GRPauto, mLine.GRMadnr, "+")
            Next
        End If
        ' Auto switched off: every member is logged with "-" under the old GRPauto. If GRPauto
        ' changes from one non-empty value to another, neither block runs.
        If OldLine.GRPauto <> "" And mGRUPPE.GRPauto = "" Then
            Dim mListe As New GRUPPE_MBRListe
            Call mListe.Load_GRUPPE_MBR_Liste("", "WHERE GRMhgruppe = '" & SqlText(mGRUPPE.GRPhgruppe) & "' AND GRMprojektnr = " & mGRUPPE.GRPprojektnr & " AND GRMgruppe = '" & SqlText(mGRUPPE.GRPgruppe) & "'", "YES")
            For i As Long = 1 To mListe.Count_GRUPPE_MBR
                Dim mLine As New GRUPPE_MBR
                mLine = mListe.Get_GRUPPE_MBR(i)
                Call A_BO.Newsletter_Log(OldLine.GRPauto, mLine.GRMadnr, "-")
            Next
        End If
        Return True
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GRUPPE")
        Return False
    End Function

    ''' <summary>
    ''' Inserts a new row. Both dates get Now and both user fields get gWinUser, whatever the object
    ''' holds. A duplicate key is recognised by DupKeyError from the error text and gets its own
    ''' message.
    ''' </summary>
    Public Function Insert_GRUPPE(ByVal mGRUPPE) As Boolean
        On Error GoTo ErrorHandler
        If mGRUPPE.GRPloek <> "*" Then mGRUPPE.GRPloek = " "
        Call Replace_Az(mGRUPPE)

        ' There are eight ? markers: hgruppe, gruppe, art, bezeichnung, auto and loek, then
        ' gWinUser twice for GRPaeuser and GRPeruser.
        Dim lSql As String = "INSERT INTO GRUPPE (GRPhgruppe, GRPprojektnr, GRPgruppe, GRPart, GRPbezeichnung, GRPauto, GRPloek, GRPaeda, GRPaeuser, GRPerda, GRPeruser) " & _
        "VALUES (?, " & gAZ & mGRUPPE.GRPprojektnr & gAZ & ", ?, " & _
        "?, ?, ?, " & _
        "?, " & gAZ & Now & gAZ & ", ?, " & gAZ & Now & gAZ & ", ?)"

        Dim lCmd As New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPhgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPart, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPbezeichnung, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPauto, ""))
        lCmd.Parameters.AddWithValue("?", If(mGRUPPE.GRPloek, ""))
        lCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        lCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        If Not OleCommand(lCmd, "GRUPPE") Then Return False

        Return True
ErrorHandler:
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GRUPPE")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GRUPPE")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a filled GRUPPE for the full key, or Nothing when no row matches or an error occurs,
    ''' so callers must test the result for Nothing.
    ''' </summary>
    Public Function Read_GRUPPE(ByVal nGRPhgruppe As String, ByVal nGRPprojektnr As Long, ByVal nGRPgruppe As String) As GRUPPE
        Dim mGRUPPE As New GRUPPE
        Dim lDataReader As OleDb.OleDbDataReader
        Dim lCmd As OleDb.OleDbCommand
        On Error GoTo ErrorHandler

        Dim lSql As String = "SELECT * FROM GRUPPE WHERE " & _
        "GRPhgruppe = ? AND GRPprojektnr = " & nGRPprojektnr & " AND GRPgruppe = ?"

        lCmd = New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", If(nGRPhgruppe, ""))
        lCmd.Parameters.AddWithValue("?", If(nGRPgruppe, ""))
        lDataReader = lCmd.ExecuteReader()

        ' With an empty result, Read returns False and HasRows is False, so the method returns
        ' Nothing.
        lDataReader.Read()
        If lDataReader.HasRows() = True Then
            ' Each column passes through CheckDBNull with the type of the target property before
            ' it is assigned.
            mGRUPPE.GRPhgruppe = CheckDBNull(lDataReader.Item("GRPhgruppe"), enumObjectType.StrType)
            mGRUPPE.GRPprojektnr = CheckDBNull(lDataReader.Item("GRPprojektnr"), enumObjectType.LngType)
            mGRUPPE.GRPgruppe = CheckDBNull(lDataReader.Item("GRPgruppe"), enumObjectType.StrType)
            mGRUPPE.GRPart = CheckDBNull(lDataReader.Item("GRPart"), enumObjectType.StrType)
            mGRUPPE.GRPbezeichnung = CheckDBNull(lDataReader.Item("GRPbezeichnung"), enumObjectType.StrType)
            mGRUPPE.GRPauto = CheckDBNull(lDataReader.Item("GRPauto"), enumObjectType.StrType)
            mGRUPPE.GRPloek = CheckDBNull(lDataReader.Item("GRPloek"), enumObjectType.StrType)
            mGRUPPE.GRPaeda = CheckDBNull(lDataReader.Item("GRPaeda"), enumObjectType.DateType)
            mGRUPPE.GRPaeuser = CheckDBNull(lDataReader.Item("GRPaeuser"), enumObjectType.StrType)
            mGRUPPE.GRPerda = CheckDBNull(lDataReader.Item("GRPerda"), enumObjectType.DateType)
            mGRUPPE.GRPeruser = CheckDBNull(lDataReader.Item("GRPeruser"), enumObjectType.StrType)
        Else
            mGRUPPE = Nothing
        End If

        lDataReader.Close()
        Return mGRUPPE
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GRUPPE")
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a group by its GRPauto value. The query has no ORDER BY, so when several rows share
    ''' the value, the one returned is whichever the database delivers first. A Nothing argument is
    ''' bound as an empty string.
    ''' </summary>
    Public Function Read_GRUPPE_auto(ByVal nGRPauto As String) As GRUPPE
        Dim mGRUPPE As New GRUPPE
        Dim lDataReader As OleDb.OleDbDataReader
        Dim lCmd As OleDb.OleDbCommand
        On Error GoTo ErrorHandler

        Dim lSql As String = "SELECT * FROM GRUPPE WHERE GRPauto = ?"

        lCmd = New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", If(nGRPauto, ""))
        lDataReader = lCmd.ExecuteReader()

        lDataReader.Read()
        If lDataReader.HasRows() = True Then
            mGRUPPE.GRPhgruppe = CheckDBNull(lDataReader.Item("GRPhgruppe"), enumObjectType.StrType)
            mGRUPPE.GRPprojektnr = CheckDBNull(lDataReader.Item("GRPprojektnr"), enumObjectType.LngType)
            mGRUPPE.GRPgruppe = CheckDBNull(lDataReader.Item("GRPgruppe"), enumObjectType.StrType)
            mGRUPPE.GRPart = CheckDBNull(lDataReader.Item("GRPart"), enumObjectType.StrType)
            mGRUPPE.GRPbezeichnung = CheckDBNull(lDataReader.Item("GRPbezeichnung"), enumObjectType.StrType)
            mGRUPPE.GRPauto = CheckDBNull(lDataReader.Item("GRPauto"), enumObjectType.StrType)
            mGRUPPE.GRPloek = CheckDBNull(lDataReader.Item("GRPloek"), enumObjectType.StrType)
            mGRUPPE.GRPaeda = CheckDBNull(lDataReader.Item("GRPaeda"), enumObjectType.DateType)
            mGRUPPE.GRPaeuser = CheckDBNull(lDataReader.Item("GRPaeuser"), enumObjectType.StrType)
            mGRUPPE.GRPerda = CheckDBNull(lDataReader.Item("GRPerda"), enumObjectType.DateType)
            mGRUPPE.GRPeruser = CheckDBNull(lDataReader.Item("GRPeruser"), enumObjectType.StrType)
        Else
            mGRUPPE = Nothing
        End If

        lDataReader.Close()
        Return mGRUPPE
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GRUPPE_auto")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces double quotes with single quotes in six text fields and leaves GRPhgruppe and
    ''' GRPauto unchanged. The untyped ByVal parameter still refers to the caller's object, so the
    ''' changes reach that object directly.
    ''' </summary>
    Private Function Replace_Az(ByVal mGRUPPE) As GRUPPE
        mGRUPPE.GRPgruppe = Replace(mGRUPPE.GRPgruppe, """", "'")
        mGRUPPE.GRPart = Replace(mGRUPPE.GRPart, """", "'")
        mGRUPPE.GRPbezeichnung = Replace(mGRUPPE.GRPbezeichnung, """", "'")
        mGRUPPE.GRPloek = Replace(mGRUPPE.GRPloek, """", "'")
        mGRUPPE.GRPaeuser = Replace(mGRUPPE.GRPaeuser, """", "'")
        mGRUPPE.GRPeruser = Replace(mGRUPPE.GRPeruser, """", "'")
        Return mGRUPPE
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; Nothing becomes
    ''' an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(If(value, ""), "'", "''")
    End Function

#Region "Eigenschaften"
    Property GRPhgruppe() As String
        Get
            Return mGRPhgruppe
        End Get
        Set(ByVal newvalue As String)
            mGRPhgruppe = newvalue
        End Set
    End Property

    Property GRPprojektnr() As Long
        Get
            Return mGRPprojektnr
        End Get
        Set(ByVal newvalue As Long)
            mGRPprojektnr = newvalue
        End Set
    End Property

    Property GRPgruppe() As String
        Get
            Return mGRPgruppe
        End Get
        Set(ByVal newvalue As String)
            mGRPgruppe = newvalue
        End Set
    End Property

    Property GRPart() As String
        Get
            Return mGRPart
        End Get
        Set(ByVal newvalue As String)
            mGRPart = newvalue
        End Set
    End Property

    Property GRPbezeichnung() As String
        Get
            Return mGRPbezeichnung
        End Get
        Set(ByVal newvalue As String)
            mGRPbezeichnung = newvalue
        End Set
    End Property

    Property GRPauto() As String
        Get
            Return mGRPauto
        End Get
        Set(ByVal newvalue As String)
            mGRPauto = newvalue
        End Set
    End Property

    Property GRPloek() As String
        Get
            Return mGRPloek
        End Get
        Set(ByVal newvalue As String)
            mGRPloek = newvalue
        End Set
    End Property

    Property GRPaeda() As Date
        Get
            Return mGRPaeda
        End Get
        Set(ByVal newvalue As Date)
            mGRPaeda = newvalue
        End Set
    End Property

    Property GRPaeuser() As String
        Get
            Return mGRPaeuser
        End Get
        Set(ByVal newvalue As String)
            mGRPaeuser = newvalue
        End Set
    End Property

    Property GRPerda() As Date
        Get
            Return mGRPerda
        End Get
        Set(ByVal newvalue As Date)
            mGRPerda = newvalue
        End Set
    End Property

    Property GRPeruser() As String
        Get
            Return mGRPeruser
        End Get
        Set(ByVal newvalue As String)
            mGRPeruser = newvalue
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Project name and short code slots. No method here fills them from GRUPPE or writes them
    ''' back.
    ''' </summary>
    Private m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal value As String)
            m_PJname = value
        End Set
    End Property

    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property

    ''' <summary>
    ''' Liefert GRPbezeichnung aus nGRPgruppe in Call by value
    ''' </summary>
    Public Shared Function GetF_GRPbezeichnung(ByVal nGRPgruppe As String) As String
        Dim lCmd As OleDb.OleDbCommand
        Dim lDataReader As OleDb.OleDbDataReader
        ' Empty input exits at once and leaves the result as Nothing, not an empty string.
        If nGRPgruppe = "" Then Exit Function
        On Error GoTo ErrorHandler
        ' Only GRPgruppe is matched, not GRPhgruppe or the project number, so the first matching
        ' row from any project is used.
        Dim lSql As String = "Select * from GRUPPE WHERE GRPgruppe = ?;"
        lCmd = New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", nGRPgruppe)
        lDataReader = lCmd.ExecuteReader()
        ' The loop body runs at most once: it takes the first row's GRPbezeichnung, closes the
        ' reader and returns. With no row, the function returns Nothing.
        While lDataReader.Read()
            GetF_GRPbezeichnung = lDataReader.Item("GRPbezeichnung")
            lDataReader.Close()
            Exit Function
        End While
        lDataReader.Close()
        Exit Function
ErrorHandler:
        ' The reader is closed here only if it was opened and is still open.
        If lDataReader IsNot Nothing AndAlso Not lDataReader.IsClosed Then lDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_GRPbezeichnung")
        Return ""
    End Function

    ''' <summary>
    ''' Liefert GRPgruppe aus nGRPbezeichnung in Call by value
    ''' </summary>
    Public Shared Function GetF_GRPgruppe(ByVal nGRPbezeichnung As String) As String
        Dim lCmd As OleDb.OleDbCommand
        Dim lDataReader As OleDb.OleDbDataReader
        If nGRPbezeichnung = "" Then Exit Function
        On Error GoTo ErrorHandler
        ' Reverse lookup by description with the same first-row rule: Nothing for empty input or
        ' no match, and "" after an error.
        Dim lSql As String = "Select * from GRUPPE WHERE GRPbezeichnung = ?"
        lCmd = New OleDb.OleDbCommand(lSql, gCnn)
        lCmd.Parameters.AddWithValue("?", nGRPbezeichnung)
        lDataReader = lCmd.ExecuteReader()
        While lDataReader.Read()
            GetF_GRPgruppe = lDataReader.Item("GRPgruppe")
            lDataReader.Close()
            Exit Function
        End While
        lDataReader.Close()
        Exit Function
ErrorHandler:
        If lDataReader IsNot Nothing AndAlso Not lDataReader.IsClosed Then lDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_GRPgruppe")
        Return ""
    End Function

End Class
