' Represents one NLTlog row (auto value, address number, action, time and done marker) and writes
' it with parameterised OleDb commands on gCnn. Both writers first run Replace_Az on the record
' passed in. They then bind values by position and return the Boolean from
' syFunktionen.OleCommand. Update changes only NLTdone and finds the row by the other four columns
' together. NLTlogListe fills _ADemail from ADRESSE, and it is never stored.
Imports GCON
Imports GCON.syKonstanten

Public Class NLTlog
    Private mNLTauto As String
    Private mNLTadnr As Long
    Private mNLTaction As String
    Private mNLTtime As Date
    Private mNLTdone As String
    Private m_ADemail As String
    Function Update_NLTlog(mNLTlog As NLTlog) As Boolean
        Dim Command As OleDb.OleDbCommand
        Dim cNLTlog As New NLTlog

        On Error GoTo Err_Update
        ' Alters the caller's object in place; the returned reference is not used.
        Replace_Az(mNLTlog)
        ' OleDb binds ? placeholders by position, not by name. The AddWithValue calls below must
        ' therefore stay in this order: NLTdone first, then the four WHERE values.
        Dim sSql = "UPDATE NLTlog set NLTdone = ?" &
            "  WHERE NLTauto = ? AND NLTadnr = ? AND NLTaction = ? AND NLTtime = ?"

        Command = New OleDb.OleDbCommand(sSql, gCnn)
        ' If(..., "") passes an empty string instead of Nothing for unset text fields.
        Command.Parameters.AddWithValue("@NLTdone", If(mNLTlog.NLTdone, ""))
        Command.Parameters.AddWithValue("@NLTauto", If(mNLTlog.NLTauto, ""))
        Command.Parameters.AddWithValue("@NLTadnr", CStr(mNLTlog.NLTadnr))
        Command.Parameters.AddWithValue("@NLTaction", If(mNLTlog.NLTaction, ""))
        ' The time is sent as CStr text, which formats the Date in the current culture. Matching
        ' the stored NLTtime depends on that text converting back to the same value.
        Command.Parameters.AddWithValue("@NLTtime", CStr(mNLTlog.NLTtime))

        If Not syFunktionen.OleCommand(Command, "NLTlog") Then
            Return False
        Else
            Return True
        End If

Err_Update:
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
           vbApplicationModal + vbDefaultButton1, "Fehler in Update NLTlog")
        Return False
    End Function

    Function Insert_NLTlog(mNLTlog As NLTlog) As Boolean
        On Error GoTo Err_Insert
        Replace_Az(mNLTlog)
        Dim Command As OleDb.OleDbCommand
        ' The five placeholders take the parameters in the order they are added below, which
        ' follows the column list.
        Dim sSql = "INSERT INTO NLTlog (NLTauto, NLTadnr, NLTaction, NLTtime, NLTdone) " & "VALUES (" &
            "?, ?, ?, ?, ?)"

        Command = New OleDb.OleDbCommand(sSql, gCnn)
        Command.Parameters.AddWithValue("@NLTauto", If(mNLTlog.NLTauto, ""))
        Command.Parameters.AddWithValue("@NLTadnr", CStr(mNLTlog.NLTadnr))
        Command.Parameters.AddWithValue("@NLTaction", If(mNLTlog.NLTaction, ""))
        Command.Parameters.AddWithValue("@NLTtime", CStr(mNLTlog.NLTtime))
        Command.Parameters.AddWithValue("@NLTdone", If(mNLTlog.NLTdone, ""))

        If Not syFunktionen.OleCommand(Command, "NLTlog") Then
            Return False
        Else
            Return True
        End If

Err_Insert:
        ' Unlike the update, a duplicate key gets its own message before False is returned; other
        ' errors show number and description.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Insert NLTlog")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description,
               vbOKOnly + vbCritical +
               vbApplicationModal + vbDefaultButton1, "Fehler in Insert NLTlog")
            Return False
        End If
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the property access is late-bound. Each double quote in NLTauto
    ''' becomes a single quote.
    ''' </summary>
    Private Function Replace_Az(mNLTlog) As NLTlog
        mNLTlog.NLTauto = Replace(mNLTlog.NLTauto, """", "'")
        Return mNLTlog
    End Function

    Property NLTauto As String
        Get
            Return mNLTauto
        End Get
        Set(value As String)
            mNLTauto = value
        End Set
    End Property

    Property NLTadnr As Long
        Get
            Return mNLTadnr
        End Get
        Set(value As Long)
            mNLTadnr = value
        End Set
    End Property

    Property NLTaction As String
        Get
            Return mNLTaction
        End Get
        Set(value As String)
            mNLTaction = value
        End Set
    End Property

    Property NLTtime As Date
        Get
            Return mNLTtime
        End Get
        Set(value As Date)
            mNLTtime = value
        End Set
    End Property

    Property NLTdone As String
        Get
            Return mNLTdone
        End Get
        Set(value As String)
            mNLTdone = value
        End Set
    End Property

    ''' <summary>
    ''' Holds ADRESSE.ADemail from the list query's join; no statement here writes it.
    ''' </summary>
    Property _ADemail As String
        Get
            Return m_ADemail
        End Get
        Set(value As String)
            m_ADemail = value
        End Set
    End Property
End Class
