' Maps one row of table DOK_KV, keyed by contract number and store id, onto an object, and reads,
' inserts, updates and deletes that row over the shared connection gCnn. Read_DOK_KV fills a new
' instance from a data reader and gives Nothing when no row matches. Update_DOK_KV calls it first
' so that CheckAEDA can compare change dates before anything is written. Insert_DOK_KV writes the
' row and then adds DOK_TOP rows for the contract's KVERTRAG_TOP entries. Each method catches its
' own errors, shows them in a MsgBox and returns False or Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_KV

    Private mDVKvertragsnr As Long
    Private mDVKstoreid As Long
    Private mDVKloek As String
    Private mDVKaeda As Date
    Private mDVKaeuser As String
    Private mDVKerda As Date
    Private mDVKeruser As String

    Private m_STtitel As String
    Private m_STdescription As String

    ''' <summary>
    ''' Deletes only the DOK_KV row that matches both keys, and returns whatever OleCommand reports.
    ''' The parameter is untyped, so its members are bound late and a missing member raises an error
    ''' that lands in the handler.
    ''' </summary>
    Function Delete_DOK_KV(ByVal mDOK_KV) As Boolean
        On Error GoTo Err_Delete_DOK_KV
        Dim db As OleDb.OleDbCommand

        Dim strSQL As String = "DELETE FROM " & _
                                "DOK_KV " & _
                               "WHERE " & _
                                    "DVKvertragsnr = " & mDOK_KV.DVKvertragsnr & " AND " & _
                                    "DVKstoreid = " & mDOK_KV.DVkstoreid

        db = New OleDb.OleDbCommand(strSQL, gCnn)
        If Not OleCommand(db, "DOK_KV") Then
            Return False
        End If
        Return True

Err_Delete_DOK_KV:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_KV")
        Return False
    End Function
    ''' <summary>
    ''' Writes the caller's object back over the stored row. The stored row is re-read first, and if
    ''' no row exists, reading DVKaeda from Nothing raises an error, so the method shows a message
    ''' and returns False without writing.
    ''' </summary>
    Function Update_DOK_KV(ByVal mDOK_KV) As Boolean
        Dim db As OleDb.OleDbCommand
        Dim DOK_KVAkt As New DOK_KV
        Dim strSQL As String
        On Error GoTo Err_Update_DOK_KV

        DOK_KVAkt = DOK_KVAkt.Read_DOK_KV(mDOK_KV.DVKvertragsnr, mDOK_KV.DVKstoreid)

        ' When CheckAEDA rejects the pair made of the stored change date and the date the caller
        ' holds, the method returns False before any SQL runs.
        If Not CheckAEDA(DOK_KVAkt.DVKaeda, mDOK_KV.DVKaeda) Then
            Return False
        End If

        ' The delete flag is kept to two values: "*" stays as it is and anything else becomes a
        ' single space, so "x", "" and Nothing are all stored as " ".
        If mDOK_KV.DVKloek <> "*" Then
            mDOK_KV.DVKloek = " "
        End If

        ' The key columns are set to the same values the WHERE clause matches, so they never
        ' change. DVKaeda is always set to the current time, while DVKerda is kept from the
        ' caller's object. Only the three string columns are passed as parameters.
        strSQL = "UPDATE DOK_KV " & _
                               "set " & _
                               "DVKvertragsnr = " & gAZ & mDOK_KV.DVKvertragsnr & gAZ & ", " & _
                               "DVKstoreid = " & gAZ & mDOK_KV.DVKstoreid & gAZ & ", " & _
                               "DVKloek = ?, " & _
                               "DVKaeda = " & gAZ & Now() & gAZ & ", " & _
                               "DVKaeuser = ?, " & _
                               "DVKerda = " & gAZ & mDOK_KV.DVKerda & gAZ & ", " & _
                               "DVKeruser = ? " & _
                               " " & _
                               "WHERE " & _
                                    "DVKvertragsnr = " & mDOK_KV.DVKvertragsnr & " AND " & _
                                    "DVKstoreid = " & mDOK_KV.DVkstoreid


        ' OleDb binds "?" markers by position, not by name, so the three AddWithValue calls must
        ' stay in the order DVKloek, DVKaeuser, DVKeruser to match the SQL. A Nothing value is
        ' replaced by an empty string.
        db = New OleDb.OleDbCommand(strSQL, gCnn)
        db.Parameters.AddWithValue("@DVKloek", If(CStr(mDOK_KV.DVKloek), ""))
        ' The change user is always the current gWinUser and never the value held on the object.
        db.Parameters.AddWithValue("@DVKaeuser", If(gWinUser, ""))
        db.Parameters.AddWithValue("@DVKeruser", If(CStr(mDOK_KV.DVKeruser), ""))
        If Not OleCommand(db, "DOK_KV") Then
            Return False
        End If

        Return True

Err_Update_DOK_KV:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_KV")
        Return False
    End Function

    ''' <summary>
    ''' Both the creation and change timestamps are set to Now(), and both users to gWinUser. The
    ''' object's own date and user values are not used.
    ''' </summary>
    Function Insert_DOK_KV(ByVal nDOK_KV) As Boolean
        On Error GoTo Err_Insert_DOK_KV

        If nDOK_KV.DVKloek <> "*" Then
            nDOK_KV.DVKloek = " "
        End If

        Dim db As OleDb.OleDbCommand

        Dim strSQL As String = "INSERT INTO DOK_KV " & "(DVKvertragsnr, DVKstoreid, DVKloek, DVKaeda, DVKaeuser, DVKerda, DVKeruser) " _
                               & "VALUES (" & _
                               gAZ & nDOK_KV.DVKvertragsnr & gAZ & ", " & _
                               gAZ & nDOK_KV.DVKstoreid & gAZ & ", " & _
                               "?, " & _
                               gAZ & Now() & gAZ & ", " & _
                               "?, " & _
                               gAZ & Now() & gAZ & ", " & _
                               "?)"

        db = New OleDb.OleDbCommand(strSQL, gCnn)
        db.Parameters.AddWithValue("@DVKloek", If(CStr(nDOK_KV.DVKloek), ""))
        db.Parameters.AddWithValue("@DVKaeuser", If(gWinUser, ""))
        db.Parameters.AddWithValue("@DVKeruser", If(gWinUser, ""))
        If Not OleCommand(db, "DOK_KV") Then
            Return False
        End If

        'Beziehungen erstellen
        Dim nKV_TOP_Liste As New KVERTRAG_TOPListe
        Dim mKV_TOP As New KVERTRAG_TOP
        Dim mDOK_TOP As New DOK_TOP

        ' Links are built only after the insert has succeeded. For each KVERTRAG_TOP row of the
        ' contract, one DOK_TOP row is created with that entry's project and unit numbers and the
        ' store id.
        nKV_TOP_Liste.Load_KVERTRAG_TOP_Liste("", "WHERE KVTvertragsnr = " & DVKvertragsnr, False)
        ' Get_KVERTRAG_TOP is indexed from 1 to Count_KVERTRAG_TOP. A single mDOK_TOP instance is
        ' reused, and each field is overwritten before every insert.
        For i = 1 To nKV_TOP_Liste.Count_KVERTRAG_TOP
            mKV_TOP = nKV_TOP_Liste.Get_KVERTRAG_TOP(i)
            mDOK_TOP.DTOprojektnr = mKV_TOP.KVTprojektnr
            mDOK_TOP.DTOeinheitennr = mKV_TOP.KVTeinheitennr
            mDOK_TOP.DTOstoreid = DVKstoreid
            mDOK_TOP.Insert_DOK_TOP(mDOK_TOP)
        Next

        Return True
Err_Insert_DOK_KV:
        ' Error number 5 gets the message "a record with this key already exists". Every other
        ' error shows its number and description.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_KV")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_KV")
        Return False
    End Function

    ''' <summary>
    ''' Only the first row returned is used. A missing row gives Nothing, so callers must check for
    ''' Nothing before using any member.
    ''' </summary>
    Function Read_DOK_KV(ByVal nDVKvertragsnr As Long, ByVal nDVKstoreid As Long) As DOK_KV
        Dim Db As OleDb.OleDbCommand
        Dim RS As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim mDOK_KV As New DOK_KV
        On Error GoTo Err_Read_DOK_KV

        strSQL = "SELECT * FROM " & _
                    "DOK_KV " & _
                 "WHERE " & _
                                    "DVKvertragsnr = " & nDVKvertragsnr & " AND " & _
                                    "DVKstoreid = " & nDVKstoreid

        Db = New OleDb.OleDbCommand(strSQL, gCnn)
        RS = Db.ExecuteReader
        RS.Read()
        ' HasRows is checked after Read(), and CheckDBNull turns each database null into a value
        ' of the requested type before it is assigned.
        If RS.HasRows Then
            mDOK_KV.DVKvertragsnr = CheckDBNull(RS.Item("DVKvertragsnr"), enumObjectType.CALTEZOLong)
            mDOK_KV.DVKstoreid = CheckDBNull(RS.Item("DVKstoreid"), enumObjectType.CALTEZOLong)
            mDOK_KV.DVKloek = CheckDBNull(RS.Item("DVKloek"), enumObjectType.CALTEZOString)
            mDOK_KV.DVKaeda = CheckDBNull(RS.Item("DVKaeda"), enumObjectType.CALTEZODate)
            mDOK_KV.DVKaeuser = CheckDBNull(RS.Item("DVKaeuser"), enumObjectType.CALTEZOString)
            mDOK_KV.DVKerda = CheckDBNull(RS.Item("DVKerda"), enumObjectType.CALTEZODate)
            mDOK_KV.DVKeruser = CheckDBNull(RS.Item("DVKeruser"), enumObjectType.CALTEZOString)
        Else
            mDOK_KV = Nothing
        End If
        RS.Close()

        Return mDOK_KV
Err_Read_DOK_KV:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_KV")
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the row by store id alone. The query has no ORDER BY, so if several contracts share
    ''' the store id, nothing in this query decides which row comes first.
    ''' </summary>
    Function Read_DOK_KV(ByVal nDVKstoreid As Long) As DOK_KV
        Dim Db As OleDb.OleDbCommand
        Dim RS As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim mDOK_KV As New DOK_KV
        On Error GoTo Err_Read_DOK_KV

        strSQL = "SELECT * FROM " & _
                    "DOK_KV " & _
                 "WHERE " & _
                                    "DVKstoreid = " & nDVKstoreid

        Db = New OleDb.OleDbCommand(strSQL, gCnn)
        RS = Db.ExecuteReader
        RS.Read()
        If RS.HasRows Then
            mDOK_KV.DVKvertragsnr = CheckDBNull(RS.Item("DVKvertragsnr"), enumObjectType.CALTEZOLong)
            mDOK_KV.DVKstoreid = CheckDBNull(RS.Item("DVKstoreid"), enumObjectType.CALTEZOLong)
            mDOK_KV.DVKloek = CheckDBNull(RS.Item("DVKloek"), enumObjectType.CALTEZOString)
            mDOK_KV.DVKaeda = CheckDBNull(RS.Item("DVKaeda"), enumObjectType.CALTEZODate)
            mDOK_KV.DVKaeuser = CheckDBNull(RS.Item("DVKaeuser"), enumObjectType.CALTEZOString)
            mDOK_KV.DVKerda = CheckDBNull(RS.Item("DVKerda"), enumObjectType.CALTEZODate)
            mDOK_KV.DVKeruser = CheckDBNull(RS.Item("DVKeruser"), enumObjectType.CALTEZOString)
        Else
            mDOK_KV = Nothing
        End If
        RS.Close()

        Return mDOK_KV
Err_Read_DOK_KV:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_KV")
        Return Nothing
    End Function


    Property DVKvertragsnr() As Long
        Get
            DVKvertragsnr = mDVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            mDVKvertragsnr = Value
        End Set
    End Property
    Property DVKstoreid() As Long
        Get
            DVKstoreid = mDVKstoreid
        End Get
        Set(ByVal Value As Long)
            mDVKstoreid = Value
        End Set
    End Property
    Property DVKloek() As String
        Get
            DVKloek = mDVKloek
        End Get
        Set(ByVal Value As String)
            mDVKloek = Value
        End Set
    End Property
    Property DVKaeda() As Date
        Get
            DVKaeda = mDVKaeda
        End Get
        Set(ByVal Value As Date)
            mDVKaeda = Value
        End Set
    End Property
    Property DVKaeuser() As String
        Get
            DVKaeuser = mDVKaeuser
        End Get
        Set(ByVal Value As String)
            mDVKaeuser = Value
        End Set
    End Property
    Property DVKerda() As Date
        Get
            DVKerda = mDVKerda
        End Get
        Set(ByVal Value As Date)
            mDVKerda = Value
        End Set
    End Property
    Property DVKeruser() As String
        Get
            DVKeruser = mDVKeruser
        End Get
        Set(ByVal Value As String)
            mDVKeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' The title and description are not read or written by any database method here. They are held
    ''' on the object only for callers.
    ''' </summary>
    Property _STtitel() As String
        Get
            _STtitel = m_STtitel
        End Get
        Set(ByVal value As String)
            m_STtitel = value
        End Set
    End Property

    Property _STdescription() As String
        Get
            _STdescription = m_STdescription
        End Get
        Set(ByVal value As String)
            m_STdescription = value
        End Set
    End Property
End Class
