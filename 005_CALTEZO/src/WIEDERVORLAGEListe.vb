' Loads follow-up entries (WIEDERVORLAGE rows) and their synchronization records from an OleDb
' database over the shared connection gCnn, and writes single synchronization records back. Each
' list class runs one SELECT built from a caller-supplied limit prefix and WHERE tail. It turns
' each row into an object through CheckDBNull and stores it in a SortedList under a running number
' starting at 1, so lookups go by position in the result order, not by any database key.
' WIEDERVORLAGE_SYNCH holds one record and also reads and writes it; its methods take the target
' instance as a parameter and find a row by TMSbenutzer, TMSid and TMSaktion together. Errors are
' shown in message boxes and returned as False or Nothing rather than thrown.
Option Strict On
Option Explicit On

Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds the result of the last Load_WIEDERVORLAGE_Liste call; each load replaces the previous
''' contents completely.
''' </summary>
Public Class WIEDERVORLAGEListe
    ''' <summary>
    ''' Keys are boxed Long row numbers 1..n in reader order and values are WIEDERVORLAGE objects,
    ''' so the sort order of the list matches the order of the query result.
    ''' </summary>
    Private lstWIEDERVORLAGE As SortedList

    Sub New()
        lstWIEDERVORLAGE = New SortedList
    End Sub

    Public Sub Load_WIEDERVORLAGE_Liste(ByVal gSQLlimit As String, gSQLwhere As String, Optional xNoMsg As Boolean = False)
        Dim lWIEDERVORLAGE As WIEDERVORLAGE
        Dim SQL As String

        ' Clearing first means a failed or empty query leaves an empty list rather than stale rows
        ' from an earlier load.
        lstWIEDERVORLAGE.Clear()

        Try
            ' gSQLlimit is joined directly to the first column name without a separator, so it
            ' must be empty or end with a space. gSQLwhere is appended after the last join and may
            ' carry WHERE and ORDER BY clauses. The ORDER BY decides which row gets which key.
            SQL = "SELECT " & gSQLlimit &
              "ADRESSE.ADsube, ADRESSE.ADtelp, ADRESSE.ADtelf, ADRESSE.ADmobil1, ADRESSE.ADmobil2, " &
              " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, " &
              " BENUTZER.USRname, " &
              " WIEDERVORLAGE.* FROM ((WIEDERVORLAGE" &
              " LEFT JOIN ADRESSE on WIEDERVORLAGE.TMNadnr = ADRESSE.ADadnr) " &
              " LEFT JOIN PROJEKT on WIEDERVORLAGE.TMNprojektnr = PROJEKT.PJprojektnr) " &
              " LEFT JOIN BENUTZER on WIEDERVORLAGE.TMNbenutzer = BENUTZER.USRbenutzer " & gSQLwhere

            Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
            Using Reader As OleDb.OleDbDataReader = SqlCmd.ExecuteReader
            ' Row counter and list key; it starts at 0 and is incremented before use, so the first
            ' row is stored under key 1.
            Dim iCount As Long
            While Reader.Read
                iCount = iCount + 1
                lWIEDERVORLAGE = New WIEDERVORLAGE
                lWIEDERVORLAGE.TMNbenutzer = CStr(CheckDBNull(Reader.Item("TMNbenutzer"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNid = CLng(CheckDBNull(Reader.Item("TMNid"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNgfnummer = CLng(CheckDBNull(Reader.Item("TMNgfnummer"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNmngid = CLng(CheckDBNull(Reader.Item("TMNmngid"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNprojektnr = CLng(CheckDBNull(Reader.Item("TMNprojektnr"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNkvertragsnr = CLng(CheckDBNull(Reader.Item("TMNkvertragsnr"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNwvertragsnr = CLng(CheckDBNull(Reader.Item("TMNwvertragsnr"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNdatum = CDate(CheckDBNull(Reader.Item("TMNdatum"), enumObjectType.DatType))
                lWIEDERVORLAGE.TMNtext = CStr(CheckDBNull(Reader.Item("TMNtext"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNsubject = CStr(CheckDBNull(Reader.Item("TMNsubject"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNsynch = CStr(CheckDBNull(Reader.Item("TMNsynch"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNerledigt = CInt(CheckDBNull(Reader.Item("TMNerledigt"), enumObjectType.IntType))
                lWIEDERVORLAGE.TMNeinheitennr = CStr(CheckDBNull(Reader.Item("TMNeinheitennr"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNadnr = CLng(CheckDBNull(Reader.Item("TMNadnr"), enumObjectType.LngType))
                lWIEDERVORLAGE.TMNart = CStr(CheckDBNull(Reader.Item("TMNart"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNentryid = CStr(CheckDBNull(Reader.Item("TMNentryid"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNloek = CStr(CheckDBNull(Reader.Item("TMNloek"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNaeda = CDate(CheckDBNull(Reader.Item("TMNaeda"), enumObjectType.DatType))
                lWIEDERVORLAGE.TMNaeuser = CStr(CheckDBNull(Reader.Item("TMNaeuser"), enumObjectType.StrType))
                lWIEDERVORLAGE.TMNerda = CDate(CheckDBNull(Reader.Item("TMNerda"), enumObjectType.DatType))
                lWIEDERVORLAGE.TMNeruser = CStr(CheckDBNull(Reader.Item("TMNeruser"), enumObjectType.StrType))

                ' The underscore properties hold joined display data from ADRESSE, PROJEKT and
                ' BENUTZER, not columns of WIEDERVORLAGE itself.
                lWIEDERVORLAGE._ADsube = CStr(CheckDBNull(Reader.Item("ADsube"), enumObjectType.StrType))
                lWIEDERVORLAGE._ADtelp = CStr(CheckDBNull(Reader.Item("ADtelp"), enumObjectType.StrType))
                lWIEDERVORLAGE._ADtelf = CStr(CheckDBNull(Reader.Item("ADtelf"), enumObjectType.StrType))

                lWIEDERVORLAGE._ADmobil1 = CStr(CheckDBNull(Reader.Item("ADmobil1"), enumObjectType.StrType))
                lWIEDERVORLAGE._ADmobil2 = CStr(CheckDBNull(Reader.Item("ADmobil2"), enumObjectType.StrType))

                lWIEDERVORLAGE._PJname = CStr(CheckDBNull(Reader.Item("PJname"), enumObjectType.StrType))
                lWIEDERVORLAGE._PJkurzzeichen = CStr(CheckDBNull(Reader.Item("PJkurzzeichen"), enumObjectType.StrType))
                lWIEDERVORLAGE._PJbereich = CStr(CheckDBNull(Reader.Item("PJbereich"), enumObjectType.StrType))

                lWIEDERVORLAGE._USRname = CStr(CheckDBNull(Reader.Item("USRname"), enumObjectType.StrType))
                ' When the joined user name comes back empty, for instance because no BENUTZER row
                ' matched, the entry's own TMNbenutzer value is shown in its place.
                If lWIEDERVORLAGE._USRname = "" Then lWIEDERVORLAGE._USRname = lWIEDERVORLAGE.TMNbenutzer

                ' Keys cannot collide because iCount grows by one per row. Example: three rows get
                ' keys 1, 2 and 3, and a reload numbers again from 1.
                lstWIEDERVORLAGE.Add(iCount, lWIEDERVORLAGE)
            End While
            End Using

        Catch myException As Exception
            ' A failure part way through the read leaves the rows added so far in the list. xNoMsg
            ' only suppresses the message box; the error is swallowed either way.
            If Not xNoMsg Then
                MsgBox(myException.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Fehler in Load_WIEDERVORLAGE")
            End If
        End Try

    End Sub


    ''' <summary>
    ''' The argument is the 1-based row number assigned during loading, not a user or database id.
    ''' With three loaded rows, 2 returns the second row in query order. A key that is not present
    ''' yields Nothing, as does any exception from the lookup.
    ''' </summary>
    Public Function Get_WIEDERVORLAGE(ByVal mTMNbenutzer As Long) As WIEDERVORLAGE
        Dim lWIEDERVORLAGE As WIEDERVORLAGE

        Try
            lWIEDERVORLAGE = CType(lstWIEDERVORLAGE.Item(mTMNbenutzer), WIEDERVORLAGE)
        Catch
            lWIEDERVORLAGE = Nothing
        End Try

        Return lWIEDERVORLAGE
    End Function

    ''' <summary>
    ''' Reflects the number of rows from the last load. The setter does nothing, so assigning a
    ''' value has no effect.
    ''' </summary>
    Public Property Count_WIEDERVORLAGE() As Long
        Get
            Return lstWIEDERVORLAGE.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class

''' <summary>
''' One row of WIEDERVORLAGE_SYNCH, plus single-row read, insert, update and delete for that table.
''' A row is identified by the combination of TMSbenutzer, TMSid and TMSaktion.
''' </summary>
Public Class WIEDERVORLAGE_SYNCH
    ' ==========================================================================================
    ' class WIEDERVORLAGE_SYNCH
    ' --- LOCAL property declarations
    Private mTMSbenutzer As String 'local copy
    Private mTMSid As Long 'local copy
    Private mTMSentryid As String 'local copy
    Private mTMSaktion As String 'local copy
    Private mTMSbenutzervon As String 'local copy

    ' --- ERWEITERTE property declarations
    Dim m_TMNentryid As String 'local copy

    ' ==========================================================================================

    Public Function Delete_WIEDERVORLAGE_SYNCH(ByVal mWIEDERVORLAGE_SYNCH As WIEDERVORLAGE_SYNCH) As Boolean
        Dim SQL As String

        ' Any runtime error jumps to ErrorHandler, which shows the error and returns False, so
        ' callers only see the Boolean result.
        On Error GoTo ErrorHandler

        ' ------ Delete instance
        SQL = "DELETE FROM WIEDERVORLAGE_SYNCH " &
              "WHERE TMSbenutzer = ? " &
              "AND TMSid = " & mWIEDERVORLAGE_SYNCH.TMSid & " " &
              "AND TMSaktion = ?"

        Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
        ' Nothing is replaced by an empty string, so every placeholder receives a value; a record
        ' whose TMSbenutzer is Nothing therefore matches rows whose TMSbenutzer is empty.
        SqlCmd.Parameters.AddWithValue("@TMSbenutzer", If(mWIEDERVORLAGE_SYNCH.TMSbenutzer, ""))
        SqlCmd.Parameters.AddWithValue("@TMSaktion", If(mWIEDERVORLAGE_SYNCH.TMSaktion, ""))

        ' OleCommand runs the prepared command; its False result is passed on unchanged.
        If Not OleCommand(SqlCmd, "WIEDERVORLAGE_SYNCH") Then Return False

        Return True

        '------------------------------------------------------------------------------
        'Fehlerbehandlung
        '------------------------------------------------------------------------------
ErrorHandler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in Delete_WIEDERVORLAGE_SYNCH")
        Return False
    End Function


    Public Function Update_WIEDERVORLAGE_SYNCH(ByVal mWIEDERVORLAGE_SYNCH As WIEDERVORLAGE_SYNCH) As Boolean
        Dim SQL As String
        ' Declared but not used by the update.
        Dim DB_WIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH

        On Error GoTo ErrorHandler

        ' ------ Update instance
        SQL = "UPDATE WIEDERVORLAGE_SYNCH " &
              "set TMSbenutzer = ?" &
              ", TMSid = " & gAZ & CStr(mWIEDERVORLAGE_SYNCH.TMSid) & gAZ & "" &
              ", TMSentryid = ?" &
              ", TMSaktion = ?" &
              ", TMSbenutzervon = ?" &
              "  WHERE TMSbenutzer = ? " &
              "AND TMSid = " & mWIEDERVORLAGE_SYNCH.TMSid & " " &
              "AND TMSaktion = ?"
        Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
        ' Six parameters for six ? placeholders in textual order: four for the SET clause and then
        ' the two WHERE keys. Adding or reordering a placeholder requires the same change here.
        SqlCmd.Parameters.AddWithValue("@TMSbenutzer", If(mWIEDERVORLAGE_SYNCH.TMSbenutzer, ""))
        SqlCmd.Parameters.AddWithValue("@TMSentryid", If(mWIEDERVORLAGE_SYNCH.TMSentryid, ""))
        SqlCmd.Parameters.AddWithValue("@TMSaktion", If(mWIEDERVORLAGE_SYNCH.TMSaktion, ""))
        SqlCmd.Parameters.AddWithValue("@TMSbenutzervon", If(mWIEDERVORLAGE_SYNCH.TMSbenutzervon, ""))
        SqlCmd.Parameters.AddWithValue("@WhereTMSbenutzer", If(mWIEDERVORLAGE_SYNCH.TMSbenutzer, ""))
        SqlCmd.Parameters.AddWithValue("@WhereTMSaktion", If(mWIEDERVORLAGE_SYNCH.TMSaktion, ""))

        If Not OleCommand(SqlCmd, "WIEDERVORLAGE_SYNCH") Then Return False

        Return True

ErrorHandler:
        '------------------------------------------------------------------------------
        'Fehlerbehandlung
        '------------------------------------------------------------------------------
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in Update WIEDERVORLAGE_SYNCH")
        Return False

    End Function

    Public Function Insert_WIEDERVORLAGE_SYNCH(ByVal mWIEDERVORLAGE_SYNCH As WIEDERVORLAGE_SYNCH) As Boolean
        Dim SQL As String

        ' An insert that violates a unique key returns False without a message, so callers cannot
        ' tell a duplicate from a silent failure except by calling Read first.
        On Error GoTo ErrorHandler

        ' ------ insert instance
        SQL = "INSERT INTO WIEDERVORLAGE_SYNCH " &
                "(TMSbenutzer, TMSid, TMSentryid, TMSaktion, TMSbenutzervon) " &
                "VALUES " &
                "(?, " &
                        gAZ & CStr(mWIEDERVORLAGE_SYNCH.TMSid) & gAZ & ", " &
                        "?, " &
                        "?, " &
                        "?)"
        Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
        SqlCmd.Parameters.AddWithValue("@TMSbenutzer", If(mWIEDERVORLAGE_SYNCH.TMSbenutzer, ""))
        SqlCmd.Parameters.AddWithValue("@TMSentryid", If(mWIEDERVORLAGE_SYNCH.TMSentryid, ""))
        SqlCmd.Parameters.AddWithValue("@TMSaktion", If(mWIEDERVORLAGE_SYNCH.TMSaktion, ""))
        SqlCmd.Parameters.AddWithValue("@TMSbenutzervon", If(mWIEDERVORLAGE_SYNCH.TMSbenutzervon, ""))
        ' Runs directly on gCnn instead of through OleCommand, so errors reach the ErrorHandler
        ' below, where DupKeyError can filter them.
        SqlCmd.ExecuteNonQuery()

        Return True
        '------------------------------------------------------------------------------
        'Fehlerbehandlung
        '------------------------------------------------------------------------------
ErrorHandler:
        If DupKeyError(Err.Description) = True Then
            Return False
        End If
        MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in Insert WIEDERVORLAGE_SYNCH")
        Return False
    End Function


    ''' <summary>
    ''' Looks up one row by the three key values and returns a new, filled object; the instance it
    ''' is called on is not changed. Returns Nothing when no row matches or when an error occurs.
    ''' </summary>
    Public Function Read_WIEDERVORLAGE_SYNCH(ByVal nTMSbenutzer As String,
                                             ByVal nTMSid As Long,
                                             ByVal nTMSaktion As String) As WIEDERVORLAGE_SYNCH
        Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH
        Dim SQL As String

        On Error GoTo ErrorHandler

        ' ------ Check whether this instance exists
        SQL = "SELECT * FROM WIEDERVORLAGE_SYNCH " &
              "WHERE TMSbenutzer = ? AND TMSid = " & nTMSid & " AND TMSaktion = ?"
        Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
        SqlCmd.Parameters.AddWithValue("@TMSbenutzer", If(nTMSbenutzer, ""))
        SqlCmd.Parameters.AddWithValue("@TMSaktion", If(nTMSaktion, ""))

        Dim Reader As OleDb.OleDbDataReader = SqlCmd.ExecuteReader
        ' Only the first matching row is read; HasRows decides whether that row exists.
        Reader.Read()
        If Reader.HasRows Then
            ' ------ If yes, load the data
            ' --- Check for db null values!!!!!
            mWIEDERVORLAGE_SYNCH.TMSbenutzer = CStr(CheckDBNull(Reader.Item("TMSbenutzer"), enumObjectType.StrType))
            mWIEDERVORLAGE_SYNCH.TMSid = CLng(CheckDBNull(Reader.Item("TMSid"), enumObjectType.LngType))
            mWIEDERVORLAGE_SYNCH.TMSentryid = CStr(CheckDBNull(Reader.Item("TMSentryid"), enumObjectType.StrType))
            mWIEDERVORLAGE_SYNCH.TMSaktion = CStr(CheckDBNull(Reader.Item("TMSaktion"), enumObjectType.StrType))
            mWIEDERVORLAGE_SYNCH.TMSbenutzervon = CStr(CheckDBNull(Reader.Item("TMSbenutzervon"), enumObjectType.StrType))
        Else
            ' ------ If no then return nothing
            mWIEDERVORLAGE_SYNCH = Nothing
        End If
        ' The reader is closed explicitly because it is not held in a Using block, and the
        ' connection is shared.
        Reader.Close()

        Return mWIEDERVORLAGE_SYNCH

        '------------------------------------------------------------------------------
        'Fehlerbehandlung
        '------------------------------------------------------------------------------
ErrorHandler:
        ' Reader is still Nothing if ExecuteReader itself failed, hence the check before closing.
        If Reader IsNot Nothing AndAlso Not Reader.IsClosed Then Reader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Fehler in Read_WIEDERVORLAGE_SYNCH")
        Return Nothing
    End Function


    ' --- LOCAL Properties
    Public Property TMSbenutzer() As String
        Get
            TMSbenutzer = mTMSbenutzer
        End Get
        Set(ByVal Value As String)
            mTMSbenutzer = Value
        End Set
    End Property

    Public Property TMSid() As Long
        Get
            TMSid = mTMSid
        End Get
        Set(ByVal Value As Long)
            mTMSid = Value
        End Set
    End Property

    Public Property TMSentryid() As String
        Get
            TMSentryid = mTMSentryid
        End Get
        Set(ByVal Value As String)
            mTMSentryid = Value
        End Set
    End Property

    Public Property TMSaktion() As String
        Get
            TMSaktion = mTMSaktion
        End Get
        Set(ByVal Value As String)
            mTMSaktion = Value
        End Set
    End Property

    Public Property TMSbenutzervon() As String
        Get
            TMSbenutzervon = mTMSbenutzervon
        End Get
        Set(ByVal Value As String)
            mTMSbenutzervon = Value
        End Set
    End Property

    ' --- ERWEITERTE Properties

    Public Property _TMNentryid() As String
        Get
            _TMNentryid = m_TMNentryid
        End Get
        Set(ByVal Value As String)
            m_TMNentryid = Value
        End Set
    End Property

End Class
''' <summary>
''' Holds the result of the last Load_WIEDERVORLAGE_SYNCH_Liste call, keyed by row number exactly
''' like WIEDERVORLAGEListe.
''' </summary>
Public Class WIEDERVORLAGE_SYNCHListe
    Private lstWIEDERVORLAGE_SYNCH As SortedList

    Sub New()
        lstWIEDERVORLAGE_SYNCH = New SortedList
    End Sub


    Public Sub Load_WIEDERVORLAGE_SYNCH_Liste(ByVal gSQLlimit As String, gSQLwhere As String, Optional xNoMsg As Boolean = False)
        Dim lWIEDERVORLAGE_SYNCH As WIEDERVORLAGE_SYNCH
        Dim SQL As String

        ' Clearing before the query means errors or an empty result leave an empty list.
        lstWIEDERVORLAGE_SYNCH.Clear()

        Try
            ' Unlike the other list, a space follows gSQLlimit here, so an empty limit only
            ' produces a harmless double space. The LEFT JOIN on TMSid = TMNid adds the entry id
            ' of the related follow-up entry, which is empty when no entry with that id exists.
            SQL = "SELECT " & gSQLlimit & " WIEDERVORLAGE_SYNCH.*, WIEDERVORLAGE.TMNentryid FROM WIEDERVORLAGE_SYNCH LEFT JOIN WIEDERVORLAGE on WIEDERVORLAGE_SYNCH.TMSid = WIEDERVORLAGE.TMNid " & gSQLwhere

            Dim SqlCmd As New OleDb.OleDbCommand(SQL, gCnn)
            Using Reader As OleDb.OleDbDataReader = SqlCmd.ExecuteReader
            Dim iCount As Long
            ' Keys start at 1 and follow reader order, so the ORDER BY in gSQLwhere fixes the
            ' numbering.
            While Reader.Read
                iCount = iCount + 1
                lWIEDERVORLAGE_SYNCH = New WIEDERVORLAGE_SYNCH
                lWIEDERVORLAGE_SYNCH.TMSbenutzer = CStr(CheckDBNull(Reader.Item("TMSbenutzer"), enumObjectType.StrType))
                lWIEDERVORLAGE_SYNCH.TMSid = CLng(CheckDBNull(Reader.Item("TMSid"), enumObjectType.LngType))
                lWIEDERVORLAGE_SYNCH.TMSentryid = CStr(CheckDBNull(Reader.Item("TMSentryid"), enumObjectType.StrType))
                lWIEDERVORLAGE_SYNCH.TMSaktion = CStr(CheckDBNull(Reader.Item("TMSaktion"), enumObjectType.StrType))
                lWIEDERVORLAGE_SYNCH.TMSbenutzervon = CStr(CheckDBNull(Reader.Item("TMSbenutzervon"), enumObjectType.StrType))

                ' A sync row whose TMSid matches no WIEDERVORLAGE row still loads, with
                ' _TMNentryid taken from the null-checked joined column.
                lWIEDERVORLAGE_SYNCH._TMNentryid = CStr(CheckDBNull(Reader.Item("TMNentryid"), enumObjectType.StrType))

                lstWIEDERVORLAGE_SYNCH.Add(iCount, lWIEDERVORLAGE_SYNCH)
            End While
            End Using


        Catch myException As Exception
            ' Rows read before an error stay in the list, and the error is never rethrown.
            If Not xNoMsg Then
                MsgBox(myException.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Fehler in Load_WIEDERVORLAGE_SYNCH")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Despite the parameter name, the argument is the 1-based position key from loading. An absent
    ''' key or any lookup exception gives Nothing.
    ''' </summary>
    Public Function Get_WIEDERVORLAGE_SYNCH(ByVal mTMSbenutzer As Long) As WIEDERVORLAGE_SYNCH
        Dim lWIEDERVORLAGE_SYNCH As WIEDERVORLAGE_SYNCH

        Try
            lWIEDERVORLAGE_SYNCH = CType(lstWIEDERVORLAGE_SYNCH.Item(mTMSbenutzer), WIEDERVORLAGE_SYNCH)
        Catch
            lWIEDERVORLAGE_SYNCH = Nothing
        End Try

        Return lWIEDERVORLAGE_SYNCH
    End Function

    ''' <summary>
    ''' The setter is empty, so only the getter has an effect.
    ''' </summary>
    Public Property Count_WIEDERVORLAGE_SYNCH() As Long
        Get
            Return lstWIEDERVORLAGE_SYNCH.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
