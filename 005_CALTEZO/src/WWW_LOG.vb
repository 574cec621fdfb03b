' Reads and writes rows of the WWW_LOG table over the shared OleDb connection gCnn, keyed by
' project number, unit number and portal (WLprojektnr, WLeinheitennr, WLportal), with the action
' text WLaktion as the only other column. Read returns a filled new instance or Nothing, while
' Insert, Update and Delete take a filled instance. Change_WWW_LOG combines Read with Insert or
' Delete to flip whether a key is present. As in WWW_ANHANG, the project number goes into the SQL
' text and string values are bound as positional ? parameters, whose AddWithValue order must
' follow the markers.
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class WWW_LOG
    'WWW_LOG...:Daten für Website Aktionen

    Private mWLprojektnr As Long
    Private mWLeinheitennr As String
    Private mWLportal As String
    Private mWLaktion As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The parameter is untyped, so its members are looked up at run time and any object with the
    ''' three key members works. Deletes every row with that key and returns False on failure.
    ''' </summary>
    Public Function Delete_WWW_LOG(ByVal mWL) As Boolean
        'Satz aus Projekttabelle WWW_LOG löschen
        On Error GoTo Err_Delete

        Dim stSql As String
        stSql = "DELETE FROM WWW_LOG " _
        & " WHERE WLprojektnr = " & mWL.WLprojektnr _
        & " AND WLeinheitennr = ?" _
        & " AND WLportal = ?"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        cmd.Parameters.AddWithValue("?", mWL.WLeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWL.WLportal & "")
        If Not OleCommand(cmd, "WWW_LOG") Then Return 0

        Return True

Err_Delete:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WWW_LOG")
        Return False
    End Function

    ''' <summary>
    ''' Toggles the entry for the object's key: when Read finds no row it inserts one, otherwise it
    ''' deletes the existing row. Two calls in a row with the same key therefore leave the table as
    ''' it was. Returns True whenever no error is raised here, even if the inner Insert or Delete
    ''' returned False after showing its own message.
    ''' </summary>
    Public Function Change_WWW_LOG(ByVal mWL As WWW_LOG) As Boolean
        Dim mWL_A As New WWW_LOG

        On Error GoTo Err_Change
        ' mWL_A serves only as the instance to call Read on; Read builds and returns its own
        ' object, which replaces it.
        mWL_A = mWL_A.Read_WWW_LOG(mWL.WLprojektnr, mWL.WLeinheitennr, mWL.WLportal)
        If mWL_A Is Nothing Then
            Call Insert_WWW_LOG(mWL)
        Else
            Call Delete_WWW_LOG(mWL)
        End If
        Return True

Err_Change:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Change WWW_LOG")
        Return False
    End Function

    ''' <summary>
    ''' Only WLaktion can really change, because the SET list repeats the same key values that the
    ''' WHERE clause matches on.
    ''' </summary>
    Public Function Update_WWW_LOG(ByVal mWL As WWW_LOG) As Boolean
        Dim mWL_A As New WWW_LOG
        Dim stSql As String
        Dim cmd As OleDbCommand

        On Error GoTo Err_Update

        stSql = "UPDATE WWW_LOG set " _
        & "WLprojektnr = " & gAZ & mWL.WLprojektnr & gAZ _
        & ", WLeinheitennr = ?" _
        & ", WLportal = ?" _
        & ", WLaktion = ?" _
        & "  WHERE WLprojektnr = " & mWL.WLprojektnr _
        & " AND WLeinheitennr = ?" _
        & " AND WLportal = ?"

        cmd = New OleDbCommand(stSql, gCnn)
        ' Five bindings in marker order: unit, portal and action for SET, then unit and portal for
        ' WHERE.
        cmd.Parameters.AddWithValue("?", mWL.WLeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWL.WLportal & "")
        cmd.Parameters.AddWithValue("?", mWL.WLaktion & "")
        cmd.Parameters.AddWithValue("?", mWL.WLeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWL.WLportal & "")
        If Not OleCommand(cmd, "WWW_LOG") Then Return 0
        Return True

Err_Update:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WWW_LOG")
        Return False
    End Function

    ''' <summary>
    ''' Adds one row and returns True on success. A duplicate key is detected from the error text
    ''' via DupKeyError and reported with its own message; every failure returns False.
    ''' </summary>
    Public Function Insert_WWW_LOG(ByVal mWL As WWW_LOG) As Boolean
        'Datensatz in Tabelle speichern
        On Error GoTo Err_Insert

        Dim stSql As String
        stSql = "INSERT INTO WWW_LOG (WLprojektnr, WLeinheitennr, WLportal, WLaktion) " _
        & "VALUES (" & gAZ & mWL.WLprojektnr & gAZ _
        & ", ?" _
        & ", ?" _
        & ", ?" _
        & ")"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        cmd.Parameters.AddWithValue("?", mWL.WLeinheitennr & "")
        cmd.Parameters.AddWithValue("?", mWL.WLportal & "")
        cmd.Parameters.AddWithValue("?", mWL.WLaktion & "")
        If Not OleCommand(cmd, "WWW_LOG") Then Return False
        Return True

Err_Insert:
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WWW_LOG")
            Return False
        End If

        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WWW_LOG")
        Return False
    End Function

    ''' <summary>
    ''' Returns a new instance built from the first row matching the three key values, or Nothing
    ''' when no row matches or an error occurred.
    ''' </summary>
    Public Function Read_WWW_LOG(ByVal nWLprojektnr As Long, ByVal nWLeinheitennr As String, ByVal nWLportal As String) As WWW_LOG
        'Satz aus Tabelle lesen
        Dim mWWW_LOG As New WWW_LOG()

        On Error GoTo Err_Read

        Dim stSql As String
        stSql = "SELECT * FROM WWW_LOG WHERE WLprojektnr = " & nWLprojektnr _
        & " AND WLeinheitennr = ?" _
        & " AND WLportal = ?"

        Dim cmd As New OleDbCommand(stSql, gCnn)
        cmd.Parameters.AddWithValue("?", nWLeinheitennr & "")
        cmd.Parameters.AddWithValue("?", nWLportal & "")
        Dim DataRead As OleDbDataReader = cmd.ExecuteReader()

        ' HasRows tells whether the query found anything; only the first row is copied.
        DataRead.Read()
        If DataRead.HasRows Then
            mWWW_LOG.WLprojektnr = CheckDBNull(DataRead!WLprojektnr, enumObjectType.LongType)
            mWWW_LOG.WLeinheitennr = CheckDBNull(DataRead!WLeinheitennr, enumObjectType.StringType)
            mWWW_LOG.WLportal = CheckDBNull(DataRead!WLportal, enumObjectType.StringType)
            mWWW_LOG.WLaktion = CheckDBNull(DataRead!WLaktion, enumObjectType.StringType)
        Else
            mWWW_LOG = Nothing
        End If
        DataRead.Close()
        Return mWWW_LOG

Err_Read:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WWW_LOG")
        Return Nothing
    End Function

    '
    ' *** WEITERE FUNKTIONEN ***
    '

    Public Property WLprojektnr() As Long
        Get
            WLprojektnr = mWLprojektnr
        End Get
        Set(ByVal Value As Long)
            mWLprojektnr = Value
        End Set
    End Property

    Public Property WLeinheitennr() As String
        Get
            WLeinheitennr = mWLeinheitennr
        End Get
        Set(ByVal Value As String)
            mWLeinheitennr = Value
        End Set
    End Property

    Public Property WLportal() As String
        Get
            WLportal = mWLportal
        End Get
        Set(ByVal Value As String)
            mWLportal = Value
        End Set
    End Property

    Public Property WLaktion() As String
        Get
            WLaktion = mWLaktion
        End Get
        Set(ByVal Value As String)
            mWLaktion = Value
        End Set
    End Property

End Class
