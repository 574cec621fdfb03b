' Maps one row of the DOKVL table, keyed by DVLprojektnr and DVLlfdnr, to an object whose ten
' properties mirror the columns, and runs insert, update, delete and two single-row reads over the
' shared connection gCnn. Writes go through OleCommand: text columns are sent as positional ?
' parameters, while key numbers and dates are concatenated into the SQL between gAZ. Insert and
' Update first normalize DVLloekz and run Replace_Az, both of which change the caller's object.
' Each database method traps errors with On Error, shows a message box and returns False or
' Nothing.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class DOKVL

    ''' <summary>
    ''' Backing fields, one per DOKVL column; both Read methods fill all ten from a row, and Update
    ''' reads mDVLaeda directly on a freshly read instance.
    ''' </summary>
    Dim mDVLprojektnr As Long
    Dim mDVLlfdnr As Long
    Dim mDVLbereich As String
    Dim mDVLbezeichnung As String
    Dim mDVLfile As String
    Dim mDVLloekz As String
    Dim mDVLaeda As Date
    Dim mDVLaeuser As String
    Dim mDVLerda As Date
    Dim mDVLeruser As String
    ''' <summary>
    ''' Uses only the two key values of the passed object; all other properties are ignored. Returns
    ''' OleCommand's result, or False after a message box when any runtime error jumps to L0.
    ''' </summary>
    Public Function Delete_DOKVL(ByVal mDOKVL As DOKVL) As Boolean

        On Error GoTo L0
        Dim gSQLstring As String, gSQLCommand As OleDbCommand

        gSQLstring = "DELETE FROM DOKVL WHERE DVLprojektnr = " & mDOKVL.DVLprojektnr _
                     & "AND DVLlfdnr = " & mDOKVL.DVLlfdnr
        gSQLCommand = New OleDbCommand(gSQLstring, gCnn)

        If OleCommand(gSQLCommand, "DOKVL") = False Then Return False

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOKVL")
        Return False

    End Function
    ''' <summary>
    ''' Re-reads the stored row, checks it with CheckAEDA, then rewrites every column of that row
    ''' from the caller's object, except the change date and change user, which are set here.
    ''' </summary>
    Public Function Update_DOKVL(ByVal mDOKVL As DOKVL) As Boolean
        Dim gSQLstring As String, gSQLCommand As OleDbCommand
        Dim alDOKVL As DOKVL = New DOKVL

        On Error GoTo L0
        ' If the row no longer exists, Read_DOKVL returns Nothing, the field access on the next
        ' line raises an error, and control lands in L0 with a False result.
        alDOKVL = alDOKVL.Read_DOKVL(mDOKVL.DVLprojektnr, mDOKVL.DVLlfdnr)
        ' The stored DVLaeda and the caller's DVLaeda go to CheckAEDA; a False result stops before
        ' any SQL is built.
        If CheckAEDA(alDOKVL.mDVLaeda, mDOKVL.DVLaeda) = False Then Return False

        ' Any value other than "*" is stored as a single space, e.g. "X" or an empty string
        ' becomes " ".
        If mDOKVL.DVLloekz <> "*" Then mDOKVL.DVLloekz = " "
        ' Replace_Az edits the same object the caller holds, so the caller sees the changed text
        ' after this call.
        Replace_Az(mDOKVL)
        ' The key columns are set to their own values, DVLaeda becomes the current time and
        ' DVLerda keeps the caller's value.
        gSQLstring = "UPDATE DOKVL set DVLprojektnr = " & gAZ & mDOKVL.DVLprojektnr & gAZ _
                    & ", DVLlfdnr = " & gAZ & mDOKVL.DVLlfdnr & gAZ _
                    & ", DVLbereich = ?" _
                    & ", DVLbezeichnung = ?" _
                    & ", DVLfile = ?" _
                    & ", DVLloekz = ?" _
                    & ", DVLaeda = " & gAZ & Now & gAZ _
                    & ", DVLaeuser = ?" _
                    & ", DVLerda = " & gAZ & mDOKVL.DVLerda & gAZ _
                    & ", DVLeruser = ?" _
                    & " " _
                    & " WHERE DVLprojektnr = " & mDOKVL.DVLprojektnr _
                    & "AND DVLlfdnr = " & mDOKVL.DVLlfdnr
        gSQLCommand = New OleDbCommand(gSQLstring, gCnn)
        ' OleDb matches ? placeholders by position, not by name, so these six AddWithValue calls
        ' must stay in the order of the ? marks above; Nothing strings are sent as "".
        gSQLCommand.Parameters.AddWithValue("@DVLbereich", If(mDOKVL.DVLbereich, ""))
        gSQLCommand.Parameters.AddWithValue("@DVLbezeichnung", If(mDOKVL.DVLbezeichnung, ""))
        gSQLCommand.Parameters.AddWithValue("@DVLfile", If(mDOKVL.DVLfile, ""))
        gSQLCommand.Parameters.AddWithValue("@DVLloekz", If(mDOKVL.DVLloekz, ""))
        ' The change user always comes from gWinUser, while the creator user is kept from the
        ' caller's object.
        gSQLCommand.Parameters.AddWithValue("@DVLaeuser", If(gWinUser, ""))
        gSQLCommand.Parameters.AddWithValue("@DVLeruser", If(mDOKVL.DVLeruser, ""))

        If OleCommand(gSQLCommand, "DOKVL") = False Then Return False

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOKVL")
        Return False

    End Function
    ''' <summary>
    ''' Adds a new row from the caller's object, normalizing DVLloekz and quotes first, and returns
    ''' True only when OleCommand succeeds.
    ''' </summary>
    Public Function Insert_DOKVL(ByVal mDOKVL As DOKVL) As Boolean
        Dim gSQLstring As String, gsqlCommand As OleDbCommand

        On Error GoTo L0
        If mDOKVL.DVLloekz <> "*" Then mDOKVL.DVLloekz = " "
        Replace_Az(mDOKVL)

        ' Both DVLaeda and DVLerda get the current time, and both user columns get gWinUser, so
        ' the caller's DVLerda, DVLaeuser and DVLeruser are not stored.
        gSQLstring = "INSERT INTO DOKVL " _
                     & "(DVLprojektnr, DVLlfdnr, DVLbereich, DVLbezeichnung, DVLfile, DVLloekz, DVLaeda, DVLaeuser, DVLerda, DVLeruser) VALUES (" _
                     & gAZ & mDOKVL.DVLprojektnr & gAZ & ", " _
                     & gAZ & mDOKVL.DVLlfdnr & gAZ & ", " _
                     & "?, " _
                     & "?, " _
                     & "?, " _
                     & "?, " _
                     & gAZ & Now & gAZ & ", " _
                     & "?, " _
                     & gAZ & Now & gAZ & ", " _
                     & "?" _
                     & ")"
        gsqlCommand = New OleDbCommand(gSQLstring, gCnn)
        gsqlCommand.Parameters.AddWithValue("@DVLbereich", If(mDOKVL.DVLbereich, ""))
        gsqlCommand.Parameters.AddWithValue("@DVLbezeichnung", If(mDOKVL.DVLbezeichnung, ""))
        gsqlCommand.Parameters.AddWithValue("@DVLfile", If(mDOKVL.DVLfile, ""))
        gsqlCommand.Parameters.AddWithValue("@DVLloekz", If(mDOKVL.DVLloekz, ""))
        gsqlCommand.Parameters.AddWithValue("@DVLaeuser", If(gWinUser, ""))
        gsqlCommand.Parameters.AddWithValue("@DVLeruser", If(gWinUser, ""))
        If OleCommand(gsqlCommand, "DOKVL") = False Then Return False

        Return True

L0:
        ' An error whose text DupKeyError recognizes gets its own message for an existing key;
        ' every other error shows number and description.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOKVL")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOKVL")
        Return False
    End Function

    ''' <summary>
    ''' Returns a new object for the row with both key values, Nothing when no row matches, and
    ''' Nothing after a message box on error.
    ''' </summary>
    Public Function Read_DOKVL(ByVal nDVLprojektnr As Long, ByVal nDVLlfdnr As Long) As DOKVL
        Dim mDOKVL As DOKVL = New DOKVL
        Dim gsqlCommand As OleDbCommand, gSQLstring As String
        Dim myReader As OleDbDataReader

        On Error GoTo L0
        gSQLstring = "SELECT * FROM DOKVL WHERE DVLprojektnr = " & nDVLprojektnr & " AND DVLlfdnr = " & nDVLlfdnr
        gsqlCommand = New OleDbCommand(gSQLstring, gCnn)
        myReader = gsqlCommand.ExecuteReader()
        ' Only the first row is read; the key pair is expected to select at most one.
        myReader.Read()
        If myReader.HasRows = True Then
            mDOKVL.DVLprojektnr = CheckDBNull(myReader("DVLprojektnr"), enumObjectType.trmLong)
            mDOKVL.DVLlfdnr = CheckDBNull(myReader("DVLlfdnr"), enumObjectType.trmLong)
            mDOKVL.DVLbereich = CheckDBNull(myReader("DVLbereich"), enumObjectType.trmStr)
            mDOKVL.DVLbezeichnung = CheckDBNull(myReader("DVLbezeichnung"), enumObjectType.trmStr)
            mDOKVL.DVLfile = CheckDBNull(myReader("DVLfile"), enumObjectType.trmStr)
            mDOKVL.DVLloekz = CheckDBNull(myReader("DVLloekz"), enumObjectType.trmStr)
            mDOKVL.DVLaeda = CheckDBNull(myReader("DVLaeda"), enumObjectType.trmDat)
            mDOKVL.DVLaeuser = CheckDBNull(myReader("DVLaeuser"), enumObjectType.trmStr)
            mDOKVL.DVLerda = CheckDBNull(myReader("DVLerda"), enumObjectType.trmDat)
            mDOKVL.DVLeruser = CheckDBNull(myReader("DVLeruser"), enumObjectType.trmStr)
        Else
            mDOKVL = Nothing
        End If
        myReader.Close()

        Return mDOKVL

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOKVL")
        Return Nothing

    End Function
    ''' <summary>
    ''' Looks up a row by project number and DVLbereich and fills it like Read_DOKVL; if several
    ''' rows match, only the first one the database returns is used, since there is no ORDER BY.
    ''' </summary>
    Public Function Read_DOKVL_Bereich(ByVal nDVLprojektnr As Long, ByVal nDVLbereich As String) As DOKVL
        Dim mDOKVL As DOKVL = New DOKVL
        Dim gsqlCommand As OleDbCommand, gSQLstring As String
        Dim myReader As OleDbDataReader

        On Error GoTo L0
        gSQLstring = "SELECT * FROM DOKVL WHERE " _
                    & "DVLprojektnr = " & nDVLprojektnr _
                    & " AND DVLbereich = ?"
        gsqlCommand = New OleDbCommand(gSQLstring, gCnn)
        ' DVLbereich goes in as the single positional parameter; a Nothing argument is sent as "".
        gsqlCommand.Parameters.AddWithValue("@DVLbereich", If(nDVLbereich, ""))
        myReader = gsqlCommand.ExecuteReader()
        myReader.Read()
        If myReader.HasRows = True Then
            mDOKVL.DVLprojektnr = CheckDBNull(myReader("DVLprojektnr"), enumObjectType.trmLong)
            mDOKVL.DVLlfdnr = CheckDBNull(myReader("DVLlfdnr"), enumObjectType.trmLong)
            mDOKVL.DVLbereich = CheckDBNull(myReader("DVLbereich"), enumObjectType.trmStr)
            mDOKVL.DVLbezeichnung = CheckDBNull(myReader("DVLbezeichnung"), enumObjectType.trmStr)
            mDOKVL.DVLfile = CheckDBNull(myReader("DVLfile"), enumObjectType.trmStr)
            mDOKVL.DVLloekz = CheckDBNull(myReader("DVLloekz"), enumObjectType.trmStr)
            mDOKVL.DVLaeda = CheckDBNull(myReader("DVLaeda"), enumObjectType.trmDat)
            mDOKVL.DVLaeuser = CheckDBNull(myReader("DVLaeuser"), enumObjectType.trmStr)
            mDOKVL.DVLerda = CheckDBNull(myReader("DVLerda"), enumObjectType.trmDat)
            mDOKVL.DVLeruser = CheckDBNull(myReader("DVLeruser"), enumObjectType.trmStr)
        Else
            mDOKVL = Nothing
        End If
        myReader.Close()

        Return mDOKVL

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOKVL_Bereich")
        Return Nothing

    End Function
    ''' <summary>
    ''' Replaces each double quote with a single quote in the six text fields of the passed object.
    ''' The parameter is untyped and late bound under Option Strict Off, and the object is changed
    ''' in place, so callers ignore the return value.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOKVL) As DOKVL

        mDOKVL.DVLbereich = Replace(mDOKVL.DVLbereich, """", "'")
        mDOKVL.DVLbezeichnung = Replace(mDOKVL.DVLbezeichnung, """", "'")
        mDOKVL.DVLfile = Replace(mDOKVL.DVLfile, """", "'")
        mDOKVL.DVLloekz = Replace(mDOKVL.DVLloekz, """", "'")
        mDOKVL.DVLaeuser = Replace(mDOKVL.DVLaeuser, """", "'")
        mDOKVL.DVLeruser = Replace(mDOKVL.DVLeruser, """", "'")

        Return mDOKVL

    End Function

    Public Property DVLprojektnr() As Long
        Get
            DVLprojektnr = mDVLprojektnr
        End Get
        Set(ByVal Value As Long)
            mDVLprojektnr = Value
        End Set
    End Property
    Public Property DVLlfdnr() As Long
        Get
            DVLlfdnr = mDVLlfdnr
        End Get
        Set(ByVal Value As Long)
            mDVLlfdnr = Value
        End Set
    End Property
    Public Property DVLbereich() As String
        Get
            DVLbereich = mDVLbereich
        End Get
        Set(ByVal Value As String)
            mDVLbereich = Value
        End Set
    End Property
    Public Property DVLbezeichnung() As String
        Get
            DVLbezeichnung = mDVLbezeichnung
        End Get
        Set(ByVal Value As String)
            mDVLbezeichnung = Value
        End Set
    End Property
    Public Property DVLfile() As String
        Get
            DVLfile = mDVLfile
        End Get
        Set(ByVal Value As String)
            mDVLfile = Value
        End Set
    End Property
    Public Property DVLloekz() As String
        Get
            DVLloekz = mDVLloekz
        End Get
        Set(ByVal Value As String)
            mDVLloekz = Value
        End Set
    End Property

    Public Property DVLaeda() As Date
        Get
            DVLaeda = mDVLaeda
        End Get
        Set(ByVal Value As Date)
            mDVLaeda = Value
        End Set
    End Property
    Public Property DVLaeuser() As String
        Get
            DVLaeuser = mDVLaeuser
        End Get
        Set(ByVal Value As String)
            mDVLaeuser = Value
        End Set
    End Property
    Public Property DVLerda() As Date
        Get
            DVLerda = mDVLerda
        End Get
        Set(ByVal Value As Date)
            mDVLerda = Value
        End Set
    End Property
    Public Property DVLeruser() As String
        Get
            DVLeruser = mDVLeruser
        End Get
        Set(ByVal Value As String)
            mDVLeruser = Value
        End Set
    End Property

End Class
