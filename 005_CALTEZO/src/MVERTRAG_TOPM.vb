Option Strict Off
Option Explicit On
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance holds one row of table MVERTRAG_TOPM, keyed by contract number, project number,
''' unit number and date together. The read and write methods act on the record passed in or the key
''' given, not on the instance they are called on, so any instance, even a fresh one, can be used to
''' call them.
''' </summary>
Public Class MVERTRAG_TOPM

    'local variable(s) to hold property value(s)
    Private mMVTvertragsnr As Long 'local copy
    Private mMVTprojektnr As Long 'local copy
    Private mMVTeinheitennr As String 'local copy
    Private mMVTdatum As Date 'local copy
    Private mMVTnetto As Decimal  'local copy
    Private mMVTmwstproz As Decimal  'local copy
    Private mMVTmwst As Decimal  'local copy
    Private mMVTbrutto As Decimal  'local copy
    ''' <summary>
    ''' After Insert or Update this holds either "*" or " ", since both methods turn every other
    ''' value into a single blank before writing.
    ''' </summary>
    Private mMVTloek As String 'local copy
    ''' <summary>
    ''' MVTaeda and MVTaeuser hold the time and user of the last change; both write methods set them
    ''' from Now() and gWinUser.
    ''' </summary>
    Private mMVTaeda As Date 'local copy
    Private mMVTaeuser As String 'local copy
    ''' <summary>
    ''' MVTerda and MVTeruser hold the time and user of creation; Insert sets them to the same
    ''' values as the change stamp, and Update writes back whatever the passed record carries.
    ''' </summary>
    Private mMVTerda As Date 'local copy
    Private mMVTeruser As String 'local copy

    ''' <summary>
    ''' Removes the row that matches all four key parts of the passed record. Returns False when
    ''' OleCommand fails or an error is raised, and an error is also shown in a message box.
    ''' </summary>
    Public Function Delete_MVERTRAG_TOPM(ByVal mMVERTRAG_TOPM As MVERTRAG_TOPM) As Boolean
        'Method:    Delete_MVERTRAG_TOPM
        On Error GoTo Error_Handler

        Dim cmdSQL As OleDb.OleDbCommand
        Dim strSQL As String
        ' Contract and project numbers are Long and are concatenated into the text, while unit
        ' number and date go through positional ? placeholders. OleDb binds those in the order
        ' they are added, so the two Parameters lines must follow the placeholder order.
        strSQL = "DELETE FROM MVERTRAG_TOPM " _
               & "WHERE MVTvertragsnr = " & mMVERTRAG_TOPM.MVTvertragsnr _
               & " AND MVTprojektnr = " & mMVERTRAG_TOPM.MVTprojektnr _
               & " AND MVTeinheitennr = ?" _
               & " AND MVTdatum = ?"
        cmdSQL = New OleDb.OleDbCommand(strSQL, gCnn)
        ' A Nothing unit number is bound as an empty string, so it matches rows with an empty unit
        ' number.
        cmdSQL.Parameters.AddWithValue("MVTeinheitennr", If(mMVERTRAG_TOPM.MVTeinheitennr, ""))
        cmdSQL.Parameters.Add("MVTdatum", OleDb.OleDbType.Date).Value = mMVERTRAG_TOPM.MVTdatum
        If OleCommand(cmdSQL, "MVERTRAG_TOPM") = False Then Return False
        Return True
        Exit Function
Error_Handler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_TOPM")
        Return False
    End Function

    ''' <summary>
    ''' Writes every column of the passed record to the row found by its contract, project and unit
    ''' numbers and by xMVTdatum. The record's MVTdatum goes into SET while xMVTdatum locates the
    ''' row, so the date key itself can be moved. Returns False without writing when CheckAEDA
    ''' returns False.
    ''' </summary>
    Public Function Update_MVERTRAG_TOPM(ByVal mMVERTRAG_TOPM As MVERTRAG_TOPM, ByVal xMVTdatum As Date) As Boolean
        'Method:    Update_MVERTRAG_TOPM
        Dim mMVERTRAG_TOPMalt As New MVERTRAG_TOPM
        On Error GoTo Error_Handler

        ' Reads the stored row first. If none matches, Read returns Nothing, the member access on
        ' the next line raises, and control jumps to Error_Handler, which returns False.
        mMVERTRAG_TOPMalt = mMVERTRAG_TOPMalt.Read_MVERTRAG_TOPM(mMVERTRAG_TOPM.MVTvertragsnr, mMVERTRAG_TOPM.MVTprojektnr, mMVERTRAG_TOPM.MVTeinheitennr, xMVTdatum)
        If CheckAEDA(mMVERTRAG_TOPMalt.mMVTaeda, mMVERTRAG_TOPM.MVTaeda) = False Then
            Return False
        End If

        ' VB compares Nothing as an empty string, so Nothing and every flag other than "*" become
        ' " ".
        If mMVERTRAG_TOPM.MVTloek <> "*" Then mMVERTRAG_TOPM.MVTloek = " "
        ' The object reference is shared, so Replace_Az changes the caller's record in place and
        ' its return value is not needed.
        Replace_Az(mMVERTRAG_TOPM)

        Dim strSQL As String
        Dim cmdSQL As OleDb.OleDbCommand
        ' The thirteen placeholders in SET and WHERE follow column order, and the parameter lines
        ' below add exactly that sequence, ending with the two WHERE values.
        strSQL = "UPDATE MVERTRAG_TOPM set " _
               & "MVTvertragsnr = " & gAZ & mMVERTRAG_TOPM.MVTvertragsnr & gAZ _
               & ", MVTprojektnr = " & gAZ & mMVERTRAG_TOPM.MVTprojektnr & gAZ _
               & ", MVTeinheitennr = ?" _
               & ", MVTdatum = ?" _
               & ", MVTnetto = ?" _
               & ", MVTmwstproz = ?" _
               & ", MVTmwst = ?" _
               & ", MVTbrutto = ?" _
               & ", MVTloek = ?" _
               & ", MVTaeda = ?" _
               & ", MVTaeuser = ?" _
               & ", MVTerda = ?" _
               & ", MVTeruser = ?" _
               & "  WHERE MVTvertragsnr = " & mMVERTRAG_TOPM.MVTvertragsnr _
               & " AND MVTprojektnr = " & mMVERTRAG_TOPM.MVTprojektnr _
               & " AND MVTeinheitennr = ?" _
               & " AND MVTdatum = ?"

        cmdSQL = New OleDb.OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("MVTeinheitennr", If(mMVERTRAG_TOPM.MVTeinheitennr, ""))
        cmdSQL.Parameters.Add("MVTdatum", OleDb.OleDbType.Date).Value = mMVERTRAG_TOPM.MVTdatum
        cmdSQL.Parameters.AddWithValue("MVTnetto", mMVERTRAG_TOPM.MVTnetto)
        cmdSQL.Parameters.AddWithValue("MVTmwstproz", mMVERTRAG_TOPM.MVTmwstproz)
        cmdSQL.Parameters.AddWithValue("MVTmwst", mMVERTRAG_TOPM.MVTmwst)
        cmdSQL.Parameters.AddWithValue("MVTbrutto", mMVERTRAG_TOPM.MVTbrutto)
        cmdSQL.Parameters.AddWithValue("MVTloek", If(mMVERTRAG_TOPM.MVTloek, ""))
        ' The change stamp comes from the clock and gWinUser, not from the record; the record's
        ' own MVTaeda is used only in the CheckAEDA call above.
        cmdSQL.Parameters.Add("MVTaeda", OleDb.OleDbType.Date).Value = Now()
        cmdSQL.Parameters.AddWithValue("MVTaeuser", If(gWinUser, ""))
        ' Creation time and user pass through unchanged from the record, so a freshly built object
        ' writes its default date here.
        cmdSQL.Parameters.Add("MVTerda", OleDb.OleDbType.Date).Value = mMVERTRAG_TOPM.MVTerda
        cmdSQL.Parameters.AddWithValue("MVTeruser", If(mMVERTRAG_TOPM.MVTeruser, ""))
        ' The WHERE unit number is the record's current one, the same value that SET writes.
        cmdSQL.Parameters.AddWithValue("xMVTeinheitennr", If(mMVERTRAG_TOPM.MVTeinheitennr, ""))
        cmdSQL.Parameters.Add("xMVTdatum", OleDb.OleDbType.Date).Value = xMVTdatum
        If OleCommand(cmdSQL, "MVERTRAG_TOPM") = False Then Return False
        Return True
        Exit Function
Error_Handler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_TOPM")
        Return False
    End Function

    ''' <summary>
    ''' Adds the passed record as a new row. A duplicate key is detected by DupKeyError on the error
    ''' text and gets its own message; any other error is shown with its number and description.
    ''' Both cases return False.
    ''' </summary>
    Public Function Insert_MVERTRAG_TOPM(ByVal mMVERTRAG_TOPM As MVERTRAG_TOPM) As Boolean
        'Method:    Insert_MVERTRAG_TOPM
        On Error GoTo Error_Handler

        If mMVERTRAG_TOPM.MVTloek <> "*" Then mMVERTRAG_TOPM.MVTloek = " "
        Replace_Az(mMVERTRAG_TOPM)

        Dim cmdSQL As OleDb.OleDbCommand
        Dim strSQL As String
        strSQL = "INSERT INTO MVERTRAG_TOPM " _
               & "(MVTvertragsnr, MVTprojektnr, MVTeinheitennr, MVTdatum, MVTnetto, MVTmwstproz, MVTmwst, MVTbrutto, MVTloek, MVTaeda, MVTaeuser, MVTerda, MVTeruser) VALUES (" _
               & gAZ & mMVERTRAG_TOPM.MVTvertragsnr & gAZ _
               & ", " & gAZ & mMVERTRAG_TOPM.MVTprojektnr & gAZ _
               & ", ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?" _
               & ")"
        cmdSQL = New OleDb.OleDbCommand(strSQL, gCnn)
        ' The time is read once so that the new row's creation and change times are identical
        ' rather than two clock readings that could differ.
        Dim dtNow As Date = Now()
        cmdSQL.Parameters.AddWithValue("MVTeinheitennr", If(mMVERTRAG_TOPM.MVTeinheitennr, ""))
        cmdSQL.Parameters.Add("MVTdatum", OleDb.OleDbType.Date).Value = mMVERTRAG_TOPM.MVTdatum
        cmdSQL.Parameters.AddWithValue("MVTnetto", mMVERTRAG_TOPM.MVTnetto)
        cmdSQL.Parameters.AddWithValue("MVTmwstproz", mMVERTRAG_TOPM.MVTmwstproz)
        cmdSQL.Parameters.AddWithValue("MVTmwst", mMVERTRAG_TOPM.MVTmwst)
        cmdSQL.Parameters.AddWithValue("MVTbrutto", mMVERTRAG_TOPM.MVTbrutto)
        cmdSQL.Parameters.AddWithValue("MVTloek", If(mMVERTRAG_TOPM.MVTloek, ""))
        cmdSQL.Parameters.Add("MVTaeda", OleDb.OleDbType.Date).Value = dtNow
        cmdSQL.Parameters.AddWithValue("MVTaeuser", If(gWinUser, ""))
        cmdSQL.Parameters.Add("MVTerda", OleDb.OleDbType.Date).Value = dtNow
        cmdSQL.Parameters.AddWithValue("MVTeruser", If(gWinUser, ""))
        If OleCommand(cmdSQL, "MVERTRAG_TOPM") = False Then Return False
        Return True
        Exit Function
Error_Handler:
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_TOPM")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_TOPM")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up one row by the full four-part key. Returns a new filled object, or Nothing when no
    ''' row matches or an error occurs, in which case a message box is shown.
    ''' </summary>
    Public Function Read_MVERTRAG_TOPM(ByVal nMVTvertragsnr As Long, ByVal nMVTprojektnr As Long, ByVal nMVTeinheitennr As String, ByVal nMVTdatum As Date) As MVERTRAG_TOPM
        'Method:    Read_MVERTRAG_TOPM
        Dim mMVERTRAG_TOPM As New MVERTRAG_TOPM
        On Error GoTo Error_Handler
        Dim strSQL As String
        Dim cmdSQL As OleDb.OleDbCommand
        Dim drSQL As OleDb.OleDbDataReader
        strSQL = "SELECT * FROM MVERTRAG_TOPM " _
               & "WHERE MVTvertragsnr = " & nMVTvertragsnr & " AND MVTprojektnr = " & nMVTprojektnr _
               & " AND MVTeinheitennr = ? AND MVTdatum = ?"
        cmdSQL = New OleDb.OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("MVTeinheitennr", If(nMVTeinheitennr, ""))
        cmdSQL.Parameters.Add("MVTdatum", OleDb.OleDbType.Date).Value = nMVTdatum
        drSQL = cmdSQL.ExecuteReader
        ' Read moves to the first row, and HasRows then tells whether any row exists; with no
        ' match the empty object is dropped and Nothing is returned.
        drSQL.Read()
        If drSQL.HasRows Then
            ' Each column goes through CheckDBNull with the target type before it is assigned.
            mMVERTRAG_TOPM.MVTvertragsnr = CheckDBNull(drSQL.Item("MVTvertragsnr"), enumObjectType.ObjLong)
            mMVERTRAG_TOPM.MVTprojektnr = CheckDBNull(drSQL.Item("MVTprojektnr"), enumObjectType.ObjLong)
            mMVERTRAG_TOPM.MVTeinheitennr = CheckDBNull(drSQL.Item("MVTeinheitennr"), enumObjectType.ObjString)
            mMVERTRAG_TOPM.MVTdatum = CheckDBNull(drSQL.Item("MVTdatum"), enumObjectType.ObjDate)
            mMVERTRAG_TOPM.MVTnetto = CheckDBNull(drSQL.Item("MVTnetto"), enumObjectType.ObjDecimal)
            mMVERTRAG_TOPM.MVTmwstproz = CheckDBNull(drSQL.Item("MVTmwstproz"), enumObjectType.ObjDecimal)
            mMVERTRAG_TOPM.MVTmwst = CheckDBNull(drSQL.Item("MVTmwst"), enumObjectType.ObjDecimal)
            mMVERTRAG_TOPM.MVTbrutto = CheckDBNull(drSQL.Item("MVTbrutto"), enumObjectType.ObjDecimal)
            mMVERTRAG_TOPM.MVTloek = CheckDBNull(drSQL.Item("MVTloek"), enumObjectType.ObjString)
            mMVERTRAG_TOPM.MVTaeda = CheckDBNull(drSQL.Item("MVTaeda"), enumObjectType.ObjDate)
            mMVERTRAG_TOPM.MVTaeuser = CheckDBNull(drSQL.Item("MVTaeuser"), enumObjectType.ObjString)
            mMVERTRAG_TOPM.MVTerda = CheckDBNull(drSQL.Item("MVTerda"), enumObjectType.ObjDate)
            mMVERTRAG_TOPM.MVTeruser = CheckDBNull(drSQL.Item("MVTeruser"), enumObjectType.ObjString)
        Else
            mMVERTRAG_TOPM = Nothing
        End If
        ' An open OleDb reader would block further commands on the shared connection gCnn.
        drSQL.Close()
        Return mMVERTRAG_TOPM
        Exit Function
Error_Handler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_TOPM")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces each double quote Chr(34) with a single quote in the unit number, the deletion flag
    ''' and both user fields, e.g. A"7 becomes A'7. The parameter is untyped, so under Option Strict
    ''' Off these property accesses are late bound.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG_TOPM) As MVERTRAG_TOPM

        mMVERTRAG_TOPM.MVTeinheitennr = Replace(mMVERTRAG_TOPM.MVTeinheitennr, Chr(34), "'")
        mMVERTRAG_TOPM.MVTloek = Replace(mMVERTRAG_TOPM.MVTloek, Chr(34), "'")
        mMVERTRAG_TOPM.MVTaeuser = Replace(mMVERTRAG_TOPM.MVTaeuser, Chr(34), "'")
        mMVERTRAG_TOPM.MVTeruser = Replace(mMVERTRAG_TOPM.MVTeruser, Chr(34), "'")
        Return mMVERTRAG_TOPM
    End Function

    Public Property MVTvertragsnr() As Long
        Get
            Return mMVTvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVTvertragsnr = Value
        End Set
    End Property

    Public Property MVTprojektnr() As Long
        Get
            Return mMVTprojektnr
        End Get
        Set(ByVal Value As Long)
            mMVTprojektnr = Value
        End Set
    End Property

    Public Property MVTeinheitennr() As String
        Get
            Return mMVTeinheitennr
        End Get
        Set(ByVal Value As String)
            mMVTeinheitennr = Value
        End Set
    End Property

    Public Property MVTdatum() As Date
        Get
            Return mMVTdatum
        End Get
        Set(ByVal Value As Date)
            mMVTdatum = Value
        End Set
    End Property

    Public Property MVTnetto() As Decimal
        Get
            Return mMVTnetto
        End Get
        Set(ByVal Value As Decimal)
            mMVTnetto = Value
        End Set
    End Property

    ''' <summary>
    ''' MVTmwstproz, MVTmwst and MVTbrutto are stored exactly as given; no method here computes them
    ''' from MVTnetto.
    ''' </summary>
    Public Property MVTmwstproz() As Decimal
        Get
            Return mMVTmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwstproz = Value
        End Set
    End Property

    Public Property MVTmwst() As Decimal
        Get
            Return mMVTmwst
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwst = Value
        End Set
    End Property

    Public Property MVTbrutto() As Decimal
        Get
            Return mMVTbrutto
        End Get
        Set(ByVal Value As Decimal)
            mMVTbrutto = Value
        End Set
    End Property

    ''' <summary>
    ''' Any string can be set here; the change to "*" or " " happens only when Insert or Update
    ''' writes the record.
    ''' </summary>
    Public Property MVTloek() As String
        Get
            Return mMVTloek
        End Get
        Set(ByVal Value As String)
            mMVTloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Update passes this value to CheckAEDA together with the stored row's value, so keeping the
    ''' value from Read carries that stamp into the check.
    ''' </summary>
    Public Property MVTaeda() As Date
        Get
            Return mMVTaeda
        End Get
        Set(ByVal Value As Date)
            mMVTaeda = Value
        End Set
    End Property

    Public Property MVTaeuser() As String
        Get
            Return mMVTaeuser
        End Get
        Set(ByVal Value As String)
            mMVTaeuser = Value
        End Set
    End Property

    Public Property MVTerda() As Date
        Get
            Return mMVTerda
        End Get
        Set(ByVal Value As Date)
            mMVTerda = Value
        End Set
    End Property

    Public Property MVTeruser() As String
        Get
            Return mMVTeruser
        End Get
        Set(ByVal Value As String)
            mMVTeruser = Value
        End Set
    End Property

End Class
