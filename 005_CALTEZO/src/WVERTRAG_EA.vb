Option Explicit On
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class WVERTRAG_EA


    'local variable(s) to hold property value(s)
    Private mWVEwvnr As Long 'local copy
    Private mWVEeanr As Long 'local copy
    Private mWVEbezeichnung As String 'local copy
    Private mWVEabzugsart As String 'local copy
    Private mWVEprozent As Decimal 'local copy
    Private mWVEtage As Long 'local copy
    Private mWVEtageTR As Long 'local copy
    Private mWVEbetrag As Decimal 'local copy
    Private mWVEbezugsgroesse As String 'local copy
    Private mWVEberbastr As String 'local copy
    Private mWVEberbassr As String 'local copy
    Private mWVEeinmal As String 'local copy
    Private mWVEaeda As Date 'local copy
    Private mWVEaeuser As String 'local copy
    Private mWVEerda As Date 'local copy
    Private mWVEeruser As String 'local copy

    ''' <summary>
    ''' Removes the one row whose WVEwvnr and WVEeanr match the passed object, which itself is left
    ''' unchanged. Returns the result of OleCommand, or False after a message box when an error is
    ''' raised.
    ''' </summary>
    Public Function Delete_WVERTRAG_EA(ByVal mWVERTRAG_EA As WVERTRAG_EA) As Boolean
        On Error GoTo Err_Delete_WVERTRAG_EA

        Dim mSQL As String
        Dim oCmd As OleDb.OleDbCommand

        ' Both key values are Long, so they go into the statement as plain numbers without gAZ
        ' around them.
        mSQL = "DELETE FROM WVERTRAG_EA WHERE WVEwvnr = " & mWVERTRAG_EA.WVEwvnr & " AND WVEeanr = " & mWVERTRAG_EA.WVEeanr
        oCmd = New OleDb.OleDbCommand(mSQL, gCnn)

        If OleCommand(oCmd, "WVERTRAG_EA") = False Then
            Delete_WVERTRAG_EA = False
            Exit Function
        End If

        Delete_WVERTRAG_EA = True

        Exit Function

Err_Delete_WVERTRAG_EA:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Delete_WVERTRAG_EA")
        Delete_WVERTRAG_EA = False
        Exit Function

    End Function

    ''' <summary>
    ''' Writes every field of the passed object back to its row, but first re-reads the stored row
    ''' by key. If that row is gone, or CheckAEDA returns False for the stored and the passed
    ''' WVEaeda, nothing is written and False is returned. The caller's object therefore has to
    ''' carry the WVEaeda it was read with.
    ''' </summary>
    Public Function Update_WVERTRAG_EA(ByVal mWVERTRAG_EA As WVERTRAG_EA) As Boolean
        On Error GoTo Err_Update_WVERTRAG_EA

        Dim oCmd As OleDb.OleDbCommand
        Dim mSQL As String
        Dim mWVERTRAG_EA_alt As New WVERTRAG_EA

        ': Prüfen, ob der Datensatz zwischenzeitlich verändert wurde
        mWVERTRAG_EA_alt = mWVERTRAG_EA_alt.Read_WVERTRAG_EA(mWVERTRAG_EA.WVEwvnr, mWVERTRAG_EA.WVEeanr)
        If mWVERTRAG_EA_alt Is Nothing Then
            MsgBox("Der Datensatz wurde zwischenzeitlich gelöscht", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Update WVERTRAG_EA")
            Update_WVERTRAG_EA = False
            Exit Function
        End If
        If CheckAEDA(mWVERTRAG_EA_alt.WVEaeda, mWVERTRAG_EA.WVEaeda) = False Then
            Update_WVERTRAG_EA = False
            Exit Function
        End If

        ': Replace Sonderzeichen
        Replace_Az(mWVERTRAG_EA)

        ' The key columns are set to their own values, because the WHERE clause selects the same
        ' WVEwvnr and WVEeanr, so this statement never changes the key of a row.
        mSQL = "UPDATE WVERTRAG_EA set WVEwvnr = " & gAZ & CStr(mWVERTRAG_EA.WVEwvnr) & gAZ
        mSQL = mSQL & ", WVEeanr = " & gAZ & CStr(mWVERTRAG_EA.WVEeanr) & gAZ
        ' Each ? is an OleDb positional placeholder bound by order, not by name. The eight
        ' AddWithValue calls below must stay in the same order as the eight ? in this statement.
        mSQL = mSQL & ", WVEbezeichnung = ?"
        mSQL = mSQL & ", WVEabzugsart = ?"
        mSQL = mSQL & ", WVEprozent = " & gAZ & StrFld(mWVERTRAG_EA.WVEprozent) & gAZ
        mSQL = mSQL & ", WVEtage = " & gAZ & CStr(mWVERTRAG_EA.WVEtage) & gAZ
        mSQL = mSQL & ", WVEtageTR = " & gAZ & CStr(mWVERTRAG_EA.WVEtageTR) & gAZ
        mSQL = mSQL & ", WVEbetrag = " & gAZ & StrFld(mWVERTRAG_EA.WVEbetrag) & gAZ
        mSQL = mSQL & ", WVEbezugsgroesse = ?"
        mSQL = mSQL & ", WVEberbastr = ?"
        mSQL = mSQL & ", WVEberbassr = ?"
        mSQL = mSQL & ", WVEeinmal = ?"
        ' The stored stamp becomes the current time, so the object passed in still holds the older
        ' WVEaeda after a successful update.
        mSQL = mSQL & ", WVEaeda = " & gAZ & Now() & gAZ
        ' This placeholder is bound to gWinUser below, not to the object's WVEaeuser.
        mSQL = mSQL & ", WVEaeuser = ?"
        mSQL = mSQL & ", WVEerda = " & gAZ & CStr(mWVERTRAG_EA.WVEerda) & gAZ
        mSQL = mSQL & ", WVEeruser = ?"
        mSQL = mSQL & "  WHERE WVEwvnr = " & mWVERTRAG_EA.WVEwvnr & " AND WVEeanr = " & mWVERTRAG_EA.WVEeanr

        oCmd = New OleDb.OleDbCommand(mSQL, gCnn)
        ' Appending an empty string turns a Nothing field into an empty string, so these text
        ' columns are written as empty strings and never as DBNull.
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEbezeichnung & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEabzugsart & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEbezugsgroesse & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEberbastr & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEberbassr & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEeinmal & "")
        oCmd.Parameters.AddWithValue("?", gWinUser & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEeruser & "")

        If OleCommand(oCmd, "WVERTRAG_EA") = False Then
            Update_WVERTRAG_EA = False
            Exit Function
        End If

        Update_WVERTRAG_EA = True

        Exit Function

Err_Update_WVERTRAG_EA:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Update WVERTRAG_EA")
        Update_WVERTRAG_EA = False
        Exit Function

    End Function

    ''' <summary>
    ''' Adds the passed object as a new row. Both stamps, WVEaeda and WVEerda, are set to Now(), and
    ''' both user columns to gWinUser, whatever the object holds. Returns False after a message box
    ''' when OleCommand fails or an error is raised.
    ''' </summary>
    Public Function Insert_WVERTRAG_EA(ByVal mWVERTRAG_EA As WVERTRAG_EA) As Boolean
        On Error GoTo Err_Insert_WVERTRAG_EA

        Dim mSQL As String
        Dim oCmd As OleDb.OleDbCommand

        ' A WVEeanr of 0 takes its number from WVERTRAG_EA_GetPosnr for the same WVEwvnr. It is
        ' stored on the passed object, so the caller sees the key that was inserted. Example:
        ' WVEwvnr 12 with WVEeanr 0 gets WVERTRAG_EA_GetPosnr(12).
        If mWVERTRAG_EA.WVEeanr = 0 Then mWVERTRAG_EA.WVEeanr = WVERTRAG_EA_GetPosnr(mWVERTRAG_EA.WVEwvnr)

        Replace_Az(mWVERTRAG_EA)

        mSQL = "INSERT INTO WVERTRAG_EA ("
        mSQL = mSQL & "WVEwvnr, WVEeanr, WVEbezeichnung, WVEabzugsart, WVEprozent, WVEtage, WVEtageTR, WVEbetrag, WVEbezugsgroesse, WVEberbastr, WVEberbassr, WVEeinmal, WVEaeda, WVEaeuser, WVEerda, WVEeruser"
        mSQL = mSQL & ") VALUES ("
        mSQL = mSQL & gAZ & CStr(mWVERTRAG_EA.WVEwvnr) & gAZ
        mSQL = mSQL & ", " & gAZ & CStr(mWVERTRAG_EA.WVEeanr) & gAZ
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", " & gAZ & StrFld(mWVERTRAG_EA.WVEprozent) & gAZ
        mSQL = mSQL & ", " & gAZ & CStr(mWVERTRAG_EA.WVEtage) & gAZ
        mSQL = mSQL & ", " & gAZ & CStr(mWVERTRAG_EA.WVEtageTR) & gAZ
        mSQL = mSQL & ", " & gAZ & StrFld(mWVERTRAG_EA.WVEbetrag) & gAZ
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", " & gAZ & CStr(Now()) & gAZ
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ", " & gAZ & CStr(Now()) & gAZ
        mSQL = mSQL & ", ?"
        mSQL = mSQL & ")"

        oCmd = New OleDb.OleDbCommand(mSQL, gCnn)
        ' The values are bound in the order of the ? placeholders: six text fields, then gWinUser
        ' for WVEaeuser and again for WVEeruser.
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEbezeichnung & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEabzugsart & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEbezugsgroesse & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEberbastr & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEberbassr & "")
        oCmd.Parameters.AddWithValue("?", mWVERTRAG_EA.WVEeinmal & "")
        oCmd.Parameters.AddWithValue("?", gWinUser & "")
        oCmd.Parameters.AddWithValue("?", gWinUser & "")

        If OleCommand(oCmd, "WVERTRAG_EA") = False Then
            Insert_WVERTRAG_EA = False
            Exit Function
        End If

        Insert_WVERTRAG_EA = True

        Exit Function

Err_Insert_WVERTRAG_EA:
        ' DupKeyError looks at the error text. When it returns True, the user sees a duplicate-key
        ' message instead of the raw error, and both branches return False.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Insert WVERTRAG_EA")
            Insert_WVERTRAG_EA = False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Insert WVERTRAG_EA")
            Insert_WVERTRAG_EA = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Loads the row with the given WVEwvnr and WVEeanr into a new object. Returns Nothing when no
    ''' row matches and also when an error is raised, and only the first row the reader returns is
    ''' used.
    ''' </summary>
    Public Function Read_WVERTRAG_EA(ByVal nWVEwvnr As Long, ByVal nWVEeanr As Long) As WVERTRAG_EA
        On Error GoTo Err_Read_WVERTRAG_EA

        Dim mWVERTRAG_EA As New WVERTRAG_EA
        Dim mSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oReader As OleDb.OleDbDataReader

        mSQL = "SELECT * FROM WVERTRAG_EA WHERE WVEwvnr = " & nWVEwvnr & " AND WVEeanr = " & nWVEeanr

        oCmd = New OleDb.OleDbCommand(mSQL, gCnn)
        oReader = oCmd.ExecuteReader()
        ' Read is called once before HasRows is checked, so the copy below reads the first row
        ' only. HasRows reports whether the result has any row at all.
        oReader.Read()
        If oReader.HasRows = True Then
            'wenn was gefunden, Werte ruebertragen
            mWVERTRAG_EA.WVEwvnr = CheckDBNull(oReader("WVEwvnr"), enumObjectType.[Long])
            ' Each column goes through CheckDBNull with the enum value matching the type of the
            ' property it fills.
            mWVERTRAG_EA.WVEeanr = CheckDBNull(oReader("WVEeanr"), enumObjectType.[Long])
            mWVERTRAG_EA.WVEbezeichnung = CheckDBNull(oReader("WVEbezeichnung"), enumObjectType.[String])
            mWVERTRAG_EA.WVEabzugsart = CheckDBNull(oReader("WVEabzugsart"), enumObjectType.[String])
            mWVERTRAG_EA.WVEprozent = CheckDBNull(oReader("WVEprozent"), enumObjectType.[Decimal])
            mWVERTRAG_EA.WVEtage = CheckDBNull(oReader("WVEtage"), enumObjectType.[Long])
            mWVERTRAG_EA.WVEtageTR = CheckDBNull(oReader("WVEtageTR"), enumObjectType.[Long])
            mWVERTRAG_EA.WVEbetrag = CheckDBNull(oReader("WVEbetrag"), enumObjectType.[Decimal])
            mWVERTRAG_EA.WVEbezugsgroesse = CheckDBNull(oReader("WVEbezugsgroesse"), enumObjectType.[String])
            mWVERTRAG_EA.WVEberbastr = CheckDBNull(oReader("WVEberbastr"), enumObjectType.[String])
            mWVERTRAG_EA.WVEberbassr = CheckDBNull(oReader("WVEberbassr"), enumObjectType.[String])
            mWVERTRAG_EA.WVEeinmal = CheckDBNull(oReader("WVEeinmal"), enumObjectType.[String])
            mWVERTRAG_EA.WVEaeda = CheckDBNull(oReader("WVEaeda"), enumObjectType.[Date])
            mWVERTRAG_EA.WVEaeuser = CheckDBNull(oReader("WVEaeuser"), enumObjectType.[String])
            mWVERTRAG_EA.WVEerda = CheckDBNull(oReader("WVEerda"), enumObjectType.[Date])
            mWVERTRAG_EA.WVEeruser = CheckDBNull(oReader("WVEeruser"), enumObjectType.[String])
        Else
            'wenn nichts gefunden, dann auf Nothing setzen
            mWVERTRAG_EA = Nothing
        End If

        oReader.Close()

        Read_WVERTRAG_EA = mWVERTRAG_EA

        Exit Function

Err_Read_WVERTRAG_EA:
        ' The reader is still Nothing if ExecuteReader itself failed, so it is checked before it
        ' is closed.
        If Not oReader Is Nothing AndAlso Not oReader.IsClosed Then oReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Read_WVERTRAG_EA")
        Read_WVERTRAG_EA = Nothing
        Exit Function

    End Function

    ''' <summary>
    ''' Replaces every double quote, Chr(34), with a single quote, Chr(39), in seven string fields
    ''' and leaves WVEeinmal as it is. The parameter has no declared type, so it is an Object.
    ''' Changes land on the caller's instance, which Update and Insert rely on, since both ignore
    ''' the return value.
    ''' </summary>
    Private Function Replace_Az(ByVal mWVERTRAG_EA) As WVERTRAG_EA
        'ersetzt in allen string-feldern der klasse die anführungszeichen in hochkommata

        mWVERTRAG_EA.WVEbezeichnung = Replace(mWVERTRAG_EA.WVEbezeichnung, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEabzugsart = Replace(mWVERTRAG_EA.WVEabzugsart, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEbezugsgroesse = Replace(mWVERTRAG_EA.WVEbezugsgroesse, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEberbastr = Replace(mWVERTRAG_EA.WVEberbastr, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEberbassr = Replace(mWVERTRAG_EA.WVEberbassr, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEaeuser = Replace(mWVERTRAG_EA.WVEaeuser, Chr(34), Chr(39))
        mWVERTRAG_EA.WVEeruser = Replace(mWVERTRAG_EA.WVEeruser, Chr(34), Chr(39))

        'return
        Replace_Az = mWVERTRAG_EA

    End Function

    ''' <summary>
    ''' Together with WVEeanr this forms the row key that Read, Update and Delete put in their WHERE
    ''' clauses.
    ''' </summary>
    Public Property WVEwvnr() As Long
        Get
            WVEwvnr = mWVEwvnr
        End Get
        Set(ByVal Value As Long)
            mWVEwvnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert replaces a value of 0 with the number from WVERTRAG_EA_GetPosnr.
    ''' </summary>
    Public Property WVEeanr() As Long
        Get
            WVEeanr = mWVEeanr
        End Get
        Set(ByVal Value As Long)
            mWVEeanr = Value
        End Set
    End Property

    Public Property WVEbezeichnung() As String
        Get
            WVEbezeichnung = mWVEbezeichnung
        End Get
        Set(ByVal Value As String)
            mWVEbezeichnung = Value
        End Set
    End Property

    Public Property WVEabzugsart() As String
        Get
            WVEabzugsart = mWVEabzugsart
        End Get
        Set(ByVal Value As String)
            mWVEabzugsart = Value
        End Set
    End Property

    Public Property WVEprozent() As Decimal
        Get
            WVEprozent = mWVEprozent
        End Get
        Set(ByVal Value As Decimal)
            mWVEprozent = Value
        End Set
    End Property

    Public Property WVEtage() As Long
        Get
            WVEtage = mWVEtage
        End Get
        Set(ByVal Value As Long)
            mWVEtage = Value
        End Set
    End Property

    Public Property WVEtageTR() As Long
        Get
            WVEtageTR = mWVEtageTR
        End Get
        Set(ByVal Value As Long)
            mWVEtageTR = Value
        End Set
    End Property

    Public Property WVEbetrag() As Decimal
        Get
            WVEbetrag = mWVEbetrag
        End Get
        Set(ByVal Value As Decimal)
            mWVEbetrag = Value
        End Set
    End Property

    Public Property WVEbezugsgroesse() As String
        Get
            WVEbezugsgroesse = mWVEbezugsgroesse
        End Get
        Set(ByVal Value As String)
            mWVEbezugsgroesse = Value
        End Set
    End Property

    Public Property WVEberbastr() As String
        Get
            WVEberbastr = mWVEberbastr
        End Get
        Set(ByVal Value As String)
            mWVEberbastr = Value
        End Set
    End Property

    Public Property WVEberbassr() As String
        Get
            WVEberbassr = mWVEberbassr
        End Get
        Set(ByVal Value As String)
            mWVEberbassr = Value
        End Set
    End Property

    Public Property WVEeinmal() As String
        Get
            WVEeinmal = mWVEeinmal
        End Get
        Set(ByVal Value As String)
            mWVEeinmal = Value
        End Set
    End Property

    ''' <summary>
    ''' Must keep the value read from the database until Update runs, because Update hands it to
    ''' CheckAEDA together with the stored value.
    ''' </summary>
    Public Property WVEaeda() As Date
        Get
            WVEaeda = mWVEaeda
        End Get
        Set(ByVal Value As Date)
            mWVEaeda = Value
        End Set
    End Property

    ''' <summary>
    ''' Neither Insert nor Update writes this value to the row, because both store gWinUser in that
    ''' column.
    ''' </summary>
    Public Property WVEaeuser() As String
        Get
            WVEaeuser = mWVEaeuser
        End Get
        Set(ByVal Value As String)
            mWVEaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert ignores this value and writes Now(), while Update writes it back as given.
    ''' </summary>
    Public Property WVEerda() As Date
        Get
            WVEerda = mWVEerda
        End Get
        Set(ByVal Value As Date)
            mWVEerda = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert writes gWinUser instead of this value, while Update writes it back as given.
    ''' </summary>
    Public Property WVEeruser() As String
        Get
            WVEeruser = mWVEeruser
        End Get
        Set(ByVal Value As String)
            mWVEeruser = Value
        End Set
    End Property

End Class
