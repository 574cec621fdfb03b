' Maps one row of the SYSTORE table onto an object and reads, inserts, updates and deletes it
' through OleDb commands on the shared connection gCnn. Each write builds a statement with
' positional ? markers, feeds the values through AddParam in the exact column order, and hands the
' command to OleCommand, whose result becomes the method's result. The full update and the release
' update first re-read the stored row with Read_SYSTORE and let CheckAEDA compare its STaeda with
' the caller's before writing; the single-column updates skip that step. Most writes pass the
' caller's object through Replace_Az, which edits that object in place.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Implements ICloneable so callers can take a field-by-field copy before editing. Every data
''' method is an instance method except AddParam and the GetF_ readers, so a throwaway New SYSTORE
''' is used just to call Read_SYSTORE.
''' </summary>
Public Class SYSTORE
    Implements ICloneable

    ''' <summary>
    ''' Key of the row. Every UPDATE, DELETE and read in this class selects by this value, and
    ''' Update_SYSTORE also writes it back into itself.
    ''' </summary>
    Private mSTstoreid As Long
    Private mSThnr As Long
    Private mSTtitel As String
    Private mSTdescription As String
    Private mSTdatum As Date
    Private mSTfileorig As String
    Private mSTfilename As String
    Private mSTfilesize As Long
    Private mSTfiletype As String
    Private mSThash As String
    Private mSTrevision As Long
    ''' <summary>
    ''' Stored as Boolean but exposed through an Integer property. Setting STcheckout to any nonzero
    ''' number stores True, and reading it back yields -1. The same holds for mSTinaktiv, mSTweb and
    ''' mSTcloud.
    ''' </summary>
    Private mSTcheckout As Boolean
    Private mSTstoremode As String
    Private mSTklasse As String
    Private mSTflrid As Long
    Private mSTinaktiv As Boolean
    Private mSTweb As Boolean
    Private mSTcloud As Boolean
    Private mSTnext As Long
    Private mSTprev As Long
    Private mSTfreidat As Date
    Private mSTfreiusr As String
    ''' <summary>
    ''' After any insert or full update this holds either "*" or a single space, because those
    ''' methods fold every other value to " " before writing.
    ''' </summary>
    Private mSTloek As String
    ''' <summary>
    ''' Change stamp. The writes that set this column always store Now, never the object's value.
    ''' The full and release updates pass this field to CheckAEDA together with the stored copy
    ''' before writing.
    ''' </summary>
    Private mSTaeda As Date
    Private mSTaeuser As String
    ''' <summary>
    ''' Creation stamp, set to Now with gWinUser on insert. The full update passes the object's
    ''' value back unchanged.
    ''' </summary>
    Private mSTerda As Date
    Private mSTeruser As String

    ''' <summary>
    ''' These link fields live on the object only. None of the SQL in this class reads or writes
    ''' them, so Clone copies them but Read_SYSTORE always leaves them at their defaults.
    ''' </summary>
    Private m_ARKarechnungsnr As Long
    Private m_ADadnr As Long
    Private m_GFgfnummer As Long
    Private m_GEWprojektnr As Long
    Private m_GEWbaulos As String
    Private m_GEWgewgruppe As String
    Private m_GEWgewerknr As String
    Private m_KVKvertragsnr As Long
    Private m_WVwvnr As Long
    Private m_MVKvertragsnr As Long
    Private m_MNGid As Long

    ''' <summary>
    ''' Writes all 27 columns of the row whose STstoreid matches, after a CheckAEDA check. mSYSTORE
    ''' is untyped, so every property access on it is late-bound. Returns True only if OleCommand
    ''' reports success. After an error the message box is shown and the function ends with its
    ''' default value, False.
    ''' </summary>
    Public Function Update_SYSTORE(ByVal mSYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String

        ' gleich aktuellem Datensatz nachbehandeln (tote Hose vermeiden)
        Dim cSYSTORE As New SYSTORE
        ' A fresh copy from the database is needed because CheckAEDA receives the stored STaeda
        ' next to the caller's. If no row exists, Read_SYSTORE returns Nothing, reading its field
        ' raises an error, and control jumps to Err_, so nothing is written.
        cSYSTORE = cSYSTORE.Read_SYSTORE(mSYSTORE.STstoreid)
        If Not CheckAEDA(cSYSTORE.mSTaeda, mSYSTORE.STaeda) Then Return False

        ' Normalises the delete marker: "*" stays, and anything else, including an empty or
        ' Nothing value, becomes a single space. For example, "x" is written as " ".
        If mSYSTORE.STloek <> "*" Then mSYSTORE.STloek = " "
        ' Replace_Az changes the caller's object in place, swapping double quotes for single
        ' quotes in its string fields. The caller sees the edited text after this call.
        Replace_Az(mSYSTORE)
        ' OleDb binds ? markers by position, not by name, so the AddParam calls below must follow
        ' this column list exactly. STstoreid appears twice, once as a value and once in the WHERE
        ' clause, giving 28 parameters in all.
        strSQL = "UPDATE SYSTORE set " _
            & "STstoreid = ?, " _
            & "SThnr = ?, " _
            & "STtitel = ?, " _
            & "STdescription = ?, " _
            & "STdatum = ?, " _
            & "STfileorig = ?, " _
            & "STfilename = ?, " _
            & "STfilesize = ?, " _
            & "STfiletype = ?, " _
            & "SThash = ?, " _
            & "STrevision = ?, " _
            & "STcheckout = ?, " _
            & "STstoremode = ?, " _
            & "STklasse = ?, " _
            & "STflrid = ?, " _
            & "STinaktiv = ?, " _
            & "STweb = ?, " _
            & "STcloud = ?, " _
            & "STnext = ?, " _
            & "STprev = ?, " _
            & "STfreiusr = ?, " _
            & "STfreidat = ?, " _
            & "STloek = ?, " _
            & "STaeda = ?, " _
            & "STaeuser = ?, " _
            & "STerda = ?, " _
            & "STeruser = ? " _
            & " WHERE STstoreid = ?"

        ' The command runs on the shared connection gCnn; OleCommand executes it and its False
        ' result is passed on unchanged.
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STstoreid)
        AddParam(myCmd, mSYSTORE.SThnr)
        AddParam(myCmd, mSYSTORE.STtitel)
        AddParam(myCmd, mSYSTORE.STdescription)
        AddParam(myCmd, mSYSTORE.STdatum)
        AddParam(myCmd, mSYSTORE.STfileorig)
        AddParam(myCmd, mSYSTORE.STfilename)
        AddParam(myCmd, mSYSTORE.STfilesize)
        AddParam(myCmd, mSYSTORE.STfiletype)
        AddParam(myCmd, mSYSTORE.SThash)
        AddParam(myCmd, mSYSTORE.STrevision)
        AddParam(myCmd, mSYSTORE.STcheckout)
        AddParam(myCmd, mSYSTORE.STstoremode)
        AddParam(myCmd, mSYSTORE.STklasse)
        AddParam(myCmd, mSYSTORE.STflrid)
        AddParam(myCmd, mSYSTORE.STinaktiv)
        AddParam(myCmd, mSYSTORE.STweb)
        AddParam(myCmd, mSYSTORE.STcloud)
        AddParam(myCmd, mSYSTORE.STnext)
        AddParam(myCmd, mSYSTORE.STprev)
        AddParam(myCmd, mSYSTORE.STfreiusr)
        AddParam(myCmd, mSYSTORE.STfreidat)
        AddParam(myCmd, mSYSTORE.STloek)
        ' STaeda and STaeuser always take the current time and Windows user, not the object's
        ' values. The object's own STaeda keeps its old value, so a later call with the same
        ' object hands CheckAEDA the timestamp from before this write.
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        ' STerda and STeruser are written back from the object, so they must hold the values
        ' loaded by Read_SYSTORE; whatever the object carries replaces the stored creation data.
        AddParam(myCmd, mSYSTORE.STerda)
        AddParam(myCmd, mSYSTORE.STeruser)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE")
    End Function

    ''' <summary>
    ''' Appends one positional parameter. Nothing becomes an empty string rather than DBNull. Date
    ''' values get an explicit OleDbType.Date instead of the type AddWithValue would infer. Every
    ''' other value, including the Integer flag properties, goes through AddWithValue with a type
    ''' taken from its runtime value.
    ''' </summary>
    Private Shared Sub AddParam(ByVal cmd As OleDbCommand, ByVal value As Object)
        If value Is Nothing Then
            cmd.Parameters.AddWithValue("?", "")
        ElseIf TypeOf value Is Date Then
            cmd.Parameters.Add("?", OleDbType.Date).Value = value
        Else
            cmd.Parameters.AddWithValue("?", value)
        End If
    End Sub

    ''' <summary>
    ''' Writes only STtitel. Unlike the full update, it neither checks nor stamps STaeda. Unlike
    ''' Insert_SYSTORE, it does not cut the title to 100 characters.
    ''' </summary>
    Public Function Update_SYSTORE_Titel(ByVal mSYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String
        Dim cSYSTORE As New SYSTORE

        Replace_Az(mSYSTORE)
        strSQL = "UPDATE SYSTORE set " _
            & "STtitel = ? " _
            & "WHERE STstoreid = ?"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STtitel)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE_Titel")

    End Function

    ''' <summary>
    ''' Writes STfilename and STfiletype together after Replace_Az, without a STaeda check or stamp.
    ''' The parameter is typed here, so its property calls are early-bound.
    ''' </summary>
    Public Function Update_SYSTORE_Filetype(ByVal mSYSTORE As SYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String
        Dim cSYSTORE As New SYSTORE

        Replace_Az(mSYSTORE)
        strSQL = "UPDATE SYSTORE set " _
            & "STfilename = ?, " _
            & "STfiletype = ? " _
            & "WHERE STstoreid = ?"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STfilename)
        AddParam(myCmd, mSYSTORE.STfiletype)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE_Filetype")

    End Function

    ''' <summary>
    ''' Records the release date and user. It uses the same STaeda check as Update_SYSTORE and a
    ''' fresh STaeda/STaeuser stamp, but skips Replace_Az, so the caller's object is left unaltered.
    ''' </summary>
    Public Function Update_SYSTORE_Freigabe(ByVal mSYSTORE As SYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String

        ' gleich aktuellem Datensatz nachbehandeln (tote Hose vermeiden)
        Dim cSYSTORE As New SYSTORE
        cSYSTORE = cSYSTORE.Read_SYSTORE(mSYSTORE.STstoreid)
        If Not CheckAEDA(cSYSTORE.mSTaeda, mSYSTORE.STaeda) Then Return False

        ' Four SET values plus the key make five parameters, added below in the same order.
        strSQL = "UPDATE SYSTORE set " _
         & "STaeda = ?, " _
         & "STaeuser = ?, " _
         & "STfreidat = ?, " _
         & "STfreiusr = ?  " _
         & "WHERE STstoreid = ?"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        AddParam(myCmd, mSYSTORE.STfreidat)
        AddParam(myCmd, mSYSTORE.STfreiusr)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE")

    End Function

    ''' <summary>
    ''' Writes only STweb. The Integer property turns a stored True into -1, and that Integer is
    ''' what reaches AddWithValue.
    ''' </summary>
    Public Function Update_SYSTORE_Web(ByVal mSYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String
        Dim cSYSTORE As New SYSTORE

        Replace_Az(mSYSTORE)
        strSQL = "UPDATE SYSTORE set " _
            & "STweb = ? " _
            & "WHERE STstoreid = ?"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STweb)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE_Web")

    End Function

    ''' <summary>
    ''' Same shape as Update_SYSTORE_Web, applied to STcloud alone: no STaeda check or stamp, only
    ''' Replace_Az on the caller's object first.
    ''' </summary>
    Public Function Update_SYSTORE_Cloud(ByVal mSYSTORE) As Boolean
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim strSQL As String
        Dim cSYSTORE As New SYSTORE

        Replace_Az(mSYSTORE)
        strSQL = "UPDATE SYSTORE set " _
            & "STcloud = ? " _
            & "WHERE STstoreid = ?"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STcloud)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update SYSTORE_Web")

    End Function
    ''' <summary>
    ''' Adds a new row under the caller's STstoreid. Unlike the update methods, every failure path
    ''' here returns False explicitly.
    ''' </summary>
    Public Function Insert_SYSTORE(ByVal mSYSTORE As SYSTORE) As Boolean
        On Error GoTo Err_

        If mSYSTORE.STloek <> "*" Then mSYSTORE.STloek = " "
        ' An empty or Nothing class becomes "0" before writing, because VB string comparison
        ' treats Nothing as equal to "".
        If mSYSTORE.STklasse = "" Then mSYSTORE.STklasse = "0"

        Replace_Az(mSYSTORE)
        Dim myCmd As OleDbCommand
        Dim strSQL As String
        strSQL = "INSERT INTO SYSTORE (STstoreid, SThnr, STtitel, STdescription, STdatum, STfileorig, " _
            & "STfilename, STfilesize, STfiletype, SThash, STrevision, STcheckout, STstoremode, STklasse, " _
            & "STflrid, STinaktiv, STweb, STcloud, STnext, STprev, STfreiusr, STfreidat, STloek, STaeda, STaeuser, STerda, STeruser) " _
            & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STstoreid)
        AddParam(myCmd, mSYSTORE.SThnr)
        ' The title is cut to its first 100 characters only on insert; a 130-character title is
        ' stored as its first 100.
        AddParam(myCmd, Microsoft.VisualBasic.Left(mSYSTORE.STtitel, 100))
        AddParam(myCmd, mSYSTORE.STdescription)
        AddParam(myCmd, mSYSTORE.STdatum)
        AddParam(myCmd, mSYSTORE.STfileorig)
        AddParam(myCmd, mSYSTORE.STfilename)
        AddParam(myCmd, mSYSTORE.STfilesize)
        AddParam(myCmd, mSYSTORE.STfiletype)
        AddParam(myCmd, mSYSTORE.SThash)
        AddParam(myCmd, mSYSTORE.STrevision)
        AddParam(myCmd, mSYSTORE.STcheckout)
        AddParam(myCmd, mSYSTORE.STstoremode)
        AddParam(myCmd, mSYSTORE.STklasse)
        AddParam(myCmd, mSYSTORE.STflrid)
        AddParam(myCmd, mSYSTORE.STinaktiv)
        AddParam(myCmd, mSYSTORE.STweb)
        AddParam(myCmd, mSYSTORE.STcloud)
        AddParam(myCmd, mSYSTORE.STnext)
        AddParam(myCmd, mSYSTORE.STprev)
        AddParam(myCmd, mSYSTORE.STfreiusr)
        AddParam(myCmd, mSYSTORE.STfreidat)
        AddParam(myCmd, mSYSTORE.STloek)
        ' Both the change and the creation stamps get Now and gWinUser, so any STaeda, STaeuser,
        ' STerda or STeruser already on the object is ignored.
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        ' DupKeyError looks at the error text to tell a key clash from other failures. Both
        ' branches show a message, and both reach Return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert SYSTORE")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert SYSTORE")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies the object's values into SYSTOREdelete, using the same 27 columns and normalisation
    ''' as Insert_SYSTORE. The copy gets new stamps, so STerda and STeruser in the archive record
    ''' the time and user of the archiving, not of the original creation.
    ''' </summary>
    Public Function Insert_SYSTOREdelete(ByVal mSYSTORE As SYSTORE) As Boolean
        On Error GoTo Err_

        If mSYSTORE.STloek <> "*" Then mSYSTORE.STloek = " "
        If mSYSTORE.STklasse = "" Then mSYSTORE.STklasse = "0"

        Replace_Az(mSYSTORE)
        Dim myCmd As OleDbCommand
        Dim strSQL As String
        strSQL = "INSERT INTO SYSTOREdelete (STstoreid, SThnr, STtitel, STdescription, STdatum, STfileorig, " _
            & "STfilename, STfilesize, STfiletype, SThash, STrevision, STcheckout, STstoremode, STklasse, " _
            & "STflrid, STinaktiv, STweb, STcloud, STnext, STprev, STfreiusr, STfreidat, STloek, STaeda, STaeuser, STerda, STeruser) " _
            & "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        myCmd = New OleDbCommand(strSQL, gCnn)
        AddParam(myCmd, mSYSTORE.STstoreid)
        AddParam(myCmd, mSYSTORE.SThnr)
        AddParam(myCmd, Microsoft.VisualBasic.Left(mSYSTORE.STtitel, 100))
        AddParam(myCmd, mSYSTORE.STdescription)
        AddParam(myCmd, mSYSTORE.STdatum)
        AddParam(myCmd, mSYSTORE.STfileorig)
        AddParam(myCmd, mSYSTORE.STfilename)
        AddParam(myCmd, mSYSTORE.STfilesize)
        AddParam(myCmd, mSYSTORE.STfiletype)
        AddParam(myCmd, mSYSTORE.SThash)
        AddParam(myCmd, mSYSTORE.STrevision)
        AddParam(myCmd, mSYSTORE.STcheckout)
        AddParam(myCmd, mSYSTORE.STstoremode)
        AddParam(myCmd, mSYSTORE.STklasse)
        AddParam(myCmd, mSYSTORE.STflrid)
        AddParam(myCmd, mSYSTORE.STinaktiv)
        AddParam(myCmd, mSYSTORE.STweb)
        AddParam(myCmd, mSYSTORE.STcloud)
        AddParam(myCmd, mSYSTORE.STnext)
        AddParam(myCmd, mSYSTORE.STprev)
        AddParam(myCmd, mSYSTORE.STfreiusr)
        AddParam(myCmd, mSYSTORE.STfreidat)
        AddParam(myCmd, mSYSTORE.STloek)
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        AddParam(myCmd, Now)
        AddParam(myCmd, gWinUser)
        If Not OleCommand(myCmd, "SYSTOREdelete") Then
            Return False
        End If
        Return True
Err_:
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert SYSTORE")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert SYSTORE")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Archives the record into SYSTOREdelete, then deletes it from SYSTORE. If the archive copy
    ''' fails, the record stays.
    ''' </summary>
    Public Function Delete_SYSTORE(ByVal mSYSTORE As SYSTORE) As Boolean
        On Error GoTo Err_

        ' The archive row is built from the caller's in-memory object, not re-read from SYSTORE.
        ' Insert_SYSTOREdelete also normalises STloek, STklasse and quotes on that object as a
        ' side effect.
        If Not Insert_SYSTOREdelete(mSYSTORE) Then
            Return False
        End If

        Dim myCmd As OleDbCommand
        ' The delete and the archive insert are separate commands, so if this delete fails,
        ' SYSTOREdelete already holds the copy while the SYSTORE row remains.
        myCmd = New OleDbCommand("DELETE FROM SYSTORE WHERE STstoreid = ?", gCnn)
        AddParam(myCmd, mSYSTORE.STstoreid)
        If Not OleCommand(myCmd, "SYSTORE") Then
            Return False
        End If
        Return True
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete SYSTORE")
        Return False
    End Function

    ''' <summary>
    ''' Loads one row by key into a new object, converting each column with CheckDBNull and the
    ''' target type. Returns Nothing when the key has no row, and also after an error, once its
    ''' message box is shown.
    ''' </summary>
    Public Function Read_SYSTORE(ByVal nSTstoreid As Long) As SYSTORE
        On Error GoTo Err_

        Dim result As New SYSTORE
        Dim strSQL As String
        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        ' The key is a Long, so it is joined into the SQL as digits; for example, 42 gives WHERE
        ' STstoreid = 42.
        strSQL = "SELECT * FROM SYSTORE WHERE STstoreid = " & nSTstoreid
        myCmd = New OleDbCommand(strSQL, gCnn)
        myReader = myCmd.ExecuteReader()
        ' Read's return value is not used; HasRows decides instead, and at most the first matching
        ' row is mapped.
        myReader.Read()
        If myReader.HasRows Then
            result.STstoreid = CheckDBNull(myReader.Item("STstoreid"), enumObjectType.TypeLong)
            result.SThnr = CheckDBNull(myReader.Item("SThnr"), enumObjectType.TypeLong)
            result.STtitel = CheckDBNull(myReader.Item("STtitel"), enumObjectType.TypeString)
            result.STdescription = CheckDBNull(myReader.Item("STdescription"), enumObjectType.TypeString)
            result.STdatum = CheckDBNull(myReader.Item("STdatum"), enumObjectType.TypeDate)
            result.STfileorig = CheckDBNull(myReader.Item("STfileorig"), enumObjectType.TypeString)
            result.STfilename = CheckDBNull(myReader.Item("STfilename"), enumObjectType.TypeString)
            result.STfilesize = CheckDBNull(myReader.Item("STfilesize"), enumObjectType.TypeLong)
            result.STfiletype = CheckDBNull(myReader.Item("STfiletype"), enumObjectType.TypeString)
            result.SThash = CheckDBNull(myReader.Item("SThash"), enumObjectType.TypeString)
            result.STrevision = CheckDBNull(myReader.Item("STrevision"), enumObjectType.TypeLong)
            result.STcheckout = CheckDBNull(myReader.Item("STcheckout"), enumObjectType.TypeBoolean)
            result.STstoremode = CheckDBNull(myReader.Item("STstoremode"), enumObjectType.TypeString)
            result.STklasse = CheckDBNull(myReader.Item("STklasse"), enumObjectType.TypeString)
            result.STflrid = CheckDBNull(myReader.Item("STflrid"), enumObjectType.TypeLong)
            result.STinaktiv = CheckDBNull(myReader.Item("STinaktiv"), enumObjectType.TypeBoolean)
            result.STweb = CheckDBNull(myReader.Item("STweb"), enumObjectType.TypeBoolean)
            ' STcloud is assigned to the Boolean field directly rather than through its Integer
            ' property, so no Integer conversion happens on this one flag.
            result.mSTcloud = CheckDBNull(myReader.Item("STcloud"), enumObjectType.TypeBoolean)
            result.STnext = CheckDBNull(myReader.Item("STnext"), enumObjectType.TypeLong)
            result.STprev = CheckDBNull(myReader.Item("STprev"), enumObjectType.TypeLong)
            result.STfreidat = CheckDBNull(myReader.Item("STfreidat"), enumObjectType.TypeDate)
            result.STfreiusr = CheckDBNull(myReader.Item("STfreiusr"), enumObjectType.TypeString)
            result.STloek = CheckDBNull(myReader.Item("STloek"), enumObjectType.TypeString)
            result.STaeda = CheckDBNull(myReader.Item("STaeda"), enumObjectType.TypeDate)
            result.STaeuser = CheckDBNull(myReader.Item("STaeuser"), enumObjectType.TypeString)
            result.STerda = CheckDBNull(myReader.Item("STerda"), enumObjectType.TypeDate)
            result.STeruser = CheckDBNull(myReader.Item("STeruser"), enumObjectType.TypeString)
        Else
            result = Nothing
        End If
        ' The reader is closed before returning, on both the found and the not-found path.
        myReader.Close()
        Return result

Err_:
        ' The error path closes the reader only if it exists and is open, since the failure can
        ' happen before ExecuteReader returns.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_SYSTORE")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in the eleven string fields listed, working
    ''' on the passed object itself. For example, Plan "A" becomes Plan 'A'. The returned reference
    ''' is that same object, so callers can ignore it. STfreiusr is not among the fields.
    ''' </summary>
    Private Function Replace_Az(ByVal mSYSTORE) As SYSTORE
        mSYSTORE.STtitel = Replace(mSYSTORE.STtitel, """", "'")
        mSYSTORE.STdescription = Replace(mSYSTORE.STdescription, """", "'")
        mSYSTORE.STfileorig = Replace(mSYSTORE.STfileorig, """", "'")
        mSYSTORE.STfilename = Replace(mSYSTORE.STfilename, """", "'")
        mSYSTORE.STfiletype = Replace(mSYSTORE.STfiletype, """", "'")
        mSYSTORE.SThash = Replace(mSYSTORE.SThash, """", "'")
        mSYSTORE.STstoremode = Replace(mSYSTORE.STstoremode, """", "'")
        mSYSTORE.STklasse = Replace(mSYSTORE.STklasse, """", "'")
        mSYSTORE.STloek = Replace(mSYSTORE.STloek, """", "'")
        mSYSTORE.STaeuser = Replace(mSYSTORE.STaeuser, """", "'")
        mSYSTORE.STeruser = Replace(mSYSTORE.STeruser, """", "'")
        Return mSYSTORE
    End Function

    Public Property STstoreid() As Long
        Get
            Return mSTstoreid
        End Get
        Set(ByVal Value As Long)
            mSTstoreid = Value
        End Set
    End Property
    Public Property SThnr() As Long
        Get
            Return mSThnr
        End Get
        Set(ByVal Value As Long)
            mSThnr = Value
        End Set
    End Property
    Public Property STtitel() As String
        Get
            Return mSTtitel
        End Get
        Set(ByVal Value As String)
            mSTtitel = Value
        End Set
    End Property
    Public Property STdescription() As String
        Get
            Return mSTdescription
        End Get
        Set(ByVal Value As String)
            mSTdescription = Value
        End Set
    End Property
    Public Property STdatum() As Date
        Get
            Return mSTdatum
        End Get
        Set(ByVal Value As Date)
            mSTdatum = Value
        End Set
    End Property
    Public Property STfileorig() As String
        Get
            Return mSTfileorig
        End Get
        Set(ByVal Value As String)
            mSTfileorig = Value
        End Set
    End Property
    Public Property STfilename() As String
        Get
            Return mSTfilename
        End Get
        Set(ByVal Value As String)
            mSTfilename = Value
        End Set
    End Property
    Public Property STfilesize() As Long
        Get
            Return mSTfilesize
        End Get
        Set(ByVal Value As Long)
            mSTfilesize = Value
        End Set
    End Property
    Public Property STfiletype() As String
        Get
            Return mSTfiletype
        End Get
        Set(ByVal Value As String)
            mSTfiletype = Value
        End Set
    End Property
    Public Property SThash() As String
        Get
            Return mSThash
        End Get
        Set(ByVal Value As String)
            mSThash = Value
        End Set
    End Property
    Public Property STrevision() As Long
        Get
            Return mSTrevision
        End Get
        Set(ByVal Value As Long)
            mSTrevision = Value
        End Set
    End Property
    ''' <summary>
    ''' Integer view over a Boolean field: setting 2 stores True and reading then returns -1, while
    ''' 0 round-trips as 0.
    ''' </summary>
    Public Property STcheckout() As Integer
        Get
            Return mSTcheckout
        End Get
        Set(ByVal Value As Integer)
            mSTcheckout = Value
        End Set
    End Property
    Public Property STstoremode() As String
        Get
            Return mSTstoremode
        End Get
        Set(ByVal Value As String)
            mSTstoremode = Value
        End Set
    End Property
    Public Property STklasse() As String
        Get
            Return mSTklasse
        End Get
        Set(ByVal Value As String)
            mSTklasse = Value
        End Set
    End Property
    Public Property STflrid() As Long
        Get
            Return mSTflrid
        End Get
        Set(ByVal Value As Long)
            mSTflrid = Value
        End Set
    End Property
    ''' <summary>
    ''' Same Integer-over-Boolean conversion as STcheckout.
    ''' </summary>
    Public Property STinaktiv() As Integer
        Get
            Return mSTinaktiv
        End Get
        Set(ByVal Value As Integer)
            mSTinaktiv = Value
        End Set
    End Property
    ''' <summary>
    ''' Same Integer-over-Boolean conversion as STcheckout; Update_SYSTORE_Web sends this value.
    ''' </summary>
    Public Property STweb() As Integer
        Get
            Return mSTweb
        End Get
        Set(ByVal Value As Integer)
            mSTweb = Value
        End Set
    End Property
    ''' <summary>
    ''' Same Integer-over-Boolean conversion as STcheckout; Update_SYSTORE_Cloud sends this value.
    ''' </summary>
    Public Property STcloud() As Integer
        Get
            Return mSTcloud
        End Get
        Set(ByVal Value As Integer)
            mSTcloud = Value
        End Set
    End Property
    Public Property STnext() As Long
        Get
            Return mSTnext
        End Get
        Set(ByVal Value As Long)
            mSTnext = Value
        End Set
    End Property
    Public Property STprev() As Long
        Get
            Return mSTprev
        End Get
        Set(ByVal Value As Long)
            mSTprev = Value
        End Set
    End Property
    Public Property STfreidat() As Date
        Get
            Return mSTfreidat
        End Get
        Set(ByVal Value As Date)
            mSTfreidat = Value
        End Set
    End Property
    Public Property STfreiusr() As String
        Get
            Return mSTfreiusr
        End Get
        Set(ByVal Value As String)
            mSTfreiusr = Value
        End Set
    End Property
    Public Property STloek() As String
        Get
            Return mSTloek
        End Get
        Set(ByVal Value As String)
            mSTloek = Value
        End Set
    End Property
    Public Property STaeda() As Date
        Get
            Return mSTaeda
        End Get
        Set(ByVal Value As Date)
            mSTaeda = Value
        End Set
    End Property
    Public Property STaeuser() As String
        Get
            Return mSTaeuser
        End Get
        Set(ByVal Value As String)
            mSTaeuser = Value
        End Set
    End Property
    Public Property STerda() As Date
        Get
            Return mSTerda
        End Get
        Set(ByVal Value As Date)
            mSTerda = Value
        End Set
    End Property
    Public Property STeruser() As String
        Get
            Return mSTeruser
        End Get
        Set(ByVal Value As String)
            mSTeruser = Value
        End Set
    End Property

    Public Property _ARKarechnungsnr() As Long
        Get
            Return m_ARKarechnungsnr
        End Get
        Set(ByVal Value As Long)
            m_ARKarechnungsnr = Value
        End Set
    End Property
    Public Property _ADadnr() As Long
        Get
            Return m_ADadnr
        End Get
        Set(ByVal Value As Long)
            m_ADadnr = Value
        End Set
    End Property
    Public Property _GFgfnummer() As Long
        Get
            Return m_GFgfnummer
        End Get
        Set(ByVal Value As Long)
            m_GFgfnummer = Value
        End Set
    End Property
    Public Property _GEWprojektnr() As Long
        Get
            Return m_GEWprojektnr
        End Get
        Set(ByVal Value As Long)
            m_GEWprojektnr = Value
        End Set
    End Property
    Public Property _GEWbaulos() As String
        Get
            Return m_GEWbaulos
        End Get
        Set(ByVal Value As String)
            m_GEWbaulos = Value
        End Set
    End Property
    Public Property _GEWgewgruppe() As String
        Get
            Return m_GEWgewgruppe
        End Get
        Set(ByVal Value As String)
            m_GEWgewgruppe = Value
        End Set
    End Property
    Public Property _GEWgewerknr() As String
        Get
            Return m_GEWgewerknr
        End Get
        Set(ByVal Value As String)
            m_GEWgewerknr = Value
        End Set
    End Property
    Public Property _KVKvertragsnr() As Long
        Get
            Return m_KVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            m_KVKvertragsnr = Value
        End Set
    End Property
    Public Property _WVwvnr() As Long
        Get
            Return m_WVwvnr
        End Get
        Set(ByVal Value As Long)
            m_WVwvnr = Value
        End Set
    End Property
    Public Property _MVKvertragsnr() As Long
        Get
            Return m_MVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            m_MVKvertragsnr = Value
        End Set
    End Property
    Public Property _MNGid() As Long
        Get
            Return m_MNGid
        End Get
        Set(ByVal Value As Long)
            m_MNGid = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared lookup of one column by key that needs no instance. The While loop returns on the
    ''' first row, so it acts as a single If, and no row gives Nothing. A DBNull title cannot be
    ''' assigned to a String, so it ends in Err_, which shows a message and also returns Nothing.
    ''' </summary>
    Public Shared Function GetF_STtitel(ByVal nSTstoreid As Long) As String
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim strSQL As String
        strSQL = "Select * from SYSTORE WHERE STstoreid = " & nSTstoreid & ";"
        myCmd = New OleDbCommand(strSQL, gCnn)
        myReader = myCmd.ExecuteReader()
        While myReader.Read
            Dim result As String = myReader.Item("STtitel")
            myReader.Close()
            Return result
        End While
        myReader.Close()
        Return Nothing
Err_:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_STtitel")
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern as GetF_STtitel, applied to STdescription. It returns Nothing the same way for
    ''' a missing row or a failed read.
    ''' </summary>
    Public Shared Function GetF_STdescription(ByVal nSTstoreid As Long) As String
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim strSQL As String
        strSQL = "Select * from SYSTORE WHERE STstoreid = " & nSTstoreid & ";"
        myCmd = New OleDbCommand(strSQL, gCnn)
        myReader = myCmd.ExecuteReader()
        While myReader.Read
            Dim result As String = myReader.Item("STdescription")
            myReader.Close()
            Return result
        End While
        myReader.Close()
        Return Nothing
Err_:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_STdescription")
        Return Nothing
    End Function
    ''' <summary>
    ''' Same pattern as GetF_STtitel, applied to STfilename. It returns Nothing the same way for a
    ''' missing row or a failed read.
    ''' </summary>
    Public Shared Function GetF_STfilename(ByVal nSTstoreid As Long) As String
        On Error GoTo Err_

        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim strSQL As String
        strSQL = "Select * from SYSTORE WHERE STstoreid = " & nSTstoreid & ";"
        myCmd = New OleDbCommand(strSQL, gCnn)
        myReader = myCmd.ExecuteReader()
        While myReader.Read
            Dim result As String = myReader.Item("STfilename")
            myReader.Close()
            Return result
        End While
        myReader.Close()
        Return Nothing
Err_:
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_STfilename")
        Return Nothing
    End Function

    ''' <summary>
    ''' MemberwiseClone copies every field. All fields are value types or immutable strings, so
    ''' editing the copy's properties does not change the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
End Class
