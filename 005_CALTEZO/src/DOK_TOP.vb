''' <summary>
''' Maps one row of the DOK_TOP table to an object and reads, inserts, updates and deletes that row
''' over the shared connection gCnn, identifying it by project number, unit number and store id.
''' Read_DOK_TOP builds a new instance from the stored row, and Update_DOK_TOP calls it first so
''' that CheckAEDA can compare the stored change date with the one the caller holds. An object
''' passed to Update should therefore come from an earlier read. Write commands go through
''' OleCommand, and runtime errors show a message box and yield False or Nothing. The _ST values are
''' held only in memory, since none of the database methods here read or write them.
''' </summary>
Public Class DOK_TOP
    ''' <summary>
    ''' The first three fields form the row key, and every WHERE clause below filters on all of
    ''' them.
    ''' </summary>
    Private mDTOprojektnr As Long
    Private mDTOeinheitennr As String
    Private mDTOstoreid As Long
    ''' <summary>
    ''' Insert and Update store this deletion flag only as "*" or a single space.
    ''' </summary>
    Private mDTOloek As String
    ''' <summary>
    ''' Update compares this change date with the stored row's date, and Update and Insert both set
    ''' it to Now when writing.
    ''' </summary>
    Private mDTOaeda As DateTime
    Private mDTOaeuser As String
    Private mDTOerda As DateTime
    Private mDTOeruser As String

    ''' <summary>
    ''' Plain in-memory values with no matching columns in any SQL built by this class.
    ''' </summary>
    Private m_STtitel As String
    Private m_STdescription As String
    Private m_STdatum As DateTime
    Private m_STfileorig As String
    Private m_STfilename As String
    Private m_STfilesize As Long
    Private m_STfiletype As String
    Private m_SThash As String
    Private m_STrevision As Long
    ''' <summary>
    ''' Stored as Boolean but exposed through an Integer property; see _STcheckout.
    ''' </summary>
    Private m_STcheckout As Boolean
    Private m_STstoremode As String
    Private m_STklasse As String
    Private m_STinaktiv As Boolean
    Private m_STweb As Boolean


    Public Function Delete_DOK_TOP(mDOK_TOP As DOK_TOP) As Boolean

        Dim mOleCommand As OleDb.OleDbCommand
        Dim mCommand As String

        On Error GoTo Delete_DOK_TOP_Error

        ' The numeric key parts are joined into the SQL text, while the unit number is bound to
        ' the single ? placeholder.
        mCommand = "DELETE FROM DOK_TOP WHERE DTOprojektnr = " & mDOK_TOP.DTOprojektnr & " AND DTOeinheitennr = ? AND DTOstoreid = " & mDOK_TOP.DTOstoreid

        mOleCommand = New OleDb.OleDbCommand(mCommand, gCnn)
        ' A Nothing unit number is sent as an empty string, so the delete then targets rows whose
        ' unit number is empty.
        mOleCommand.Parameters.AddWithValue("@DTOeinheitennr", If(mDOK_TOP.DTOeinheitennr, ""))
        ' The result of OleCommand is passed back as it is, and no message is shown here when it
        ' reports False.
        If OleCommand(mOleCommand, "DOK_TOP") = False Then
            Delete_DOK_TOP = False
            Exit Function
        End If

        Delete_DOK_TOP = True
        Exit Function

Delete_DOK_TOP_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_TOP")
        Delete_DOK_TOP = False

    End Function
    ''' <summary>
    ''' The parameter is untyped, so its members are resolved at run time.
    ''' </summary>
    Public Function Update_DOK_TOP(mDOK_TOP) As Boolean

        Dim mOleCommand As OleDb.OleDbCommand
        Dim mCommand As String
        Dim rDOK_TOP As New DOK_TOP

        On Error GoTo Update_DOK_TOP_Error

        ' The stored row is reloaded for the date check. If no row matches, Read returns Nothing,
        ' reading its date raises an error, and the handler shows it and returns False.
        rDOK_TOP = rDOK_TOP.Read_DOK_TOP(mDOK_TOP.DTOprojektnr, mDOK_TOP.DTOeinheitennr, mDOK_TOP.DTOstoreid)

        'Check Aenderungs-Datum
        If CheckAEDA(rDOK_TOP.mDTOaeda, mDOK_TOP.DTOaeda) = False Then
            Update_DOK_TOP = False
            Exit Function
        End If

        ' Any flag other than "*" becomes " ", including Nothing, because Nothing compares equal
        ' to "" in VB string comparison.
        If mDOK_TOP.DTOloek <> "*" Then mDOK_TOP.DTOloek = " "

        ' All columns are rewritten, key columns included, with the values they already hold.
        ' DTOaeda becomes the current time, and DTOerda keeps the value held in the object. Dates
        ' and numbers go into the text by string concatenation, wrapped in gAZ.
        mCommand = "UPDATE DOK_TOP set DTOprojektnr = " & gAZ & mDOK_TOP.DTOprojektnr & gAZ & ", " _
                                     & "DTOeinheitennr = ?, " _
                                     & "DTOstoreid = " & gAZ & mDOK_TOP.DTOstoreid & gAZ & ", " _
                                     & "DTOloek = ?, " _
                                     & "DTOaeda = " & gAZ & Now & gAZ & ", " _
                                     & "DTOaeuser = ?, " _
                                     & "DTOerda = " & gAZ & mDOK_TOP.DTOerda & gAZ & ", " _
                                     & "DTOeruser = ? " _
                                     & " WHERE DTOprojektnr = " & mDOK_TOP.DTOprojektnr & " AND DTOeinheitennr = ? AND DTOstoreid = " & mDOK_TOP.DTOstoreid

        mOleCommand = New OleDb.OleDbCommand(mCommand, gCnn)
        ' OLE DB binds parameters by position, not by name, so these five must stay in the order
        ' of the ? marks: unit number, flag, change user, creating user, then the unit number
        ' again for the WHERE clause.
        mOleCommand.Parameters.AddWithValue("@DTOeinheitennr", If(mDOK_TOP.DTOeinheitennr, ""))
        mOleCommand.Parameters.AddWithValue("@DTOloek", If(mDOK_TOP.DTOloek, ""))
        ' The change user comes from gWinUser, not from the object's DTOaeuser.
        mOleCommand.Parameters.AddWithValue("@DTOaeuser", If(gWinUser, ""))
        mOleCommand.Parameters.AddWithValue("@DTOeruser", If(mDOK_TOP.DTOeruser, ""))
        mOleCommand.Parameters.AddWithValue("@WhereDTOeinheitennr", If(mDOK_TOP.DTOeinheitennr, ""))
        If OleCommand(mOleCommand, "DOK_TOP") = False Then
            Update_DOK_TOP = False
            Exit Function
        End If

        Update_DOK_TOP = True
        Exit Function

' Errors raised anywhere above, including a failed reread, land here and give False.
Update_DOK_TOP_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_TOP")
        Update_DOK_TOP = False

    End Function
    ''' <summary>
    ''' Untyped parameter, as in Update. The key values and dates go into the SQL text, and the
    ''' strings are bound.
    ''' </summary>
    Public Function Insert_DOK_TOP(nDOK_TOP) As Boolean

        Dim mOleCommand As OleDb.OleDbCommand
        Dim mCommand As String

        On Error GoTo Insert_DOK_TOP_Error

        ' The same flag normalization as in Update, so a new row holds "*" or " ".
        If nDOK_TOP.DTOloek <> "*" Then nDOK_TOP.DTOloek = " "

        ' Creation and change date both get Now, so a new row starts with two equal timestamps in
        ' the stored text form.
        mCommand = "INSERT INTO DOK_TOP " _
                 & "(DTOprojektnr, DTOeinheitennr, DTOstoreid, DTOloek, DTOaeda, DTOaeuser, DTOerda, DTOeruser) " _
                 & "VALUES (" & gAZ & nDOK_TOP.DTOprojektnr & gAZ & ", " _
                              & "?, " _
                              & gAZ & nDOK_TOP.DTOstoreid & gAZ & ", " _
                              & "?, " _
                              & gAZ & Now & gAZ & ", " _
                              & "?, " _
                              & gAZ & Now & gAZ & ", " _
                              & "?)"

        ' Four positional parameters follow the ? order: unit number, flag, then gWinUser as both
        ' change user and creating user.
        mOleCommand = New OleDb.OleDbCommand(mCommand, gCnn)
        mOleCommand.Parameters.AddWithValue("@DTOeinheitennr", If(nDOK_TOP.DTOeinheitennr, ""))
        mOleCommand.Parameters.AddWithValue("@DTOloek", If(nDOK_TOP.DTOloek, ""))
        mOleCommand.Parameters.AddWithValue("@DTOaeuser", If(gWinUser, ""))
        mOleCommand.Parameters.AddWithValue("@DTOeruser", If(gWinUser, ""))
        If OleCommand(mOleCommand, "DOK_TOP") = False Then
            Insert_DOK_TOP = False
            Exit Function
        End If

        Insert_DOK_TOP = True
        Exit Function

Insert_DOK_TOP_Error:
        ' Error number 5 is reported as an existing key, and every other error shows its number
        ' and description.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_TOP")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_TOP")
        End If
        Insert_DOK_TOP = False

    End Function
    ''' <summary>
    ''' Returns a filled instance when the row exists and Nothing otherwise.
    ''' </summary>
    Public Function Read_DOK_TOP(nDTOprojektnr As Long, nDTOeinheitennr As String, nDTOstoreid As Long) As DOK_TOP

        Dim mDOK_TOP As New DOK_TOP
        Dim mOleCommand As OleDb.OleDbCommand
        Dim rOleDatareader As OleDb.OleDbDataReader
        Dim mCommand As String

        On Error GoTo Read_DOK_TOP_Error

        mCommand = "SELECT * FROM DOK_TOP WHERE DTOprojektnr = " & nDTOprojektnr & " AND DTOeinheitennr = ? AND DTOstoreid = " & nDTOstoreid

        mOleCommand = New OleDb.OleDbCommand(mCommand, gCnn)
        mOleCommand.Parameters.AddWithValue("@DTOeinheitennr", If(nDTOeinheitennr, ""))
        ' The unit number is the only bound value, and the numeric keys are part of the SQL text.
        rOleDatareader = mOleCommand.ExecuteReader
        ' Only one Read is made, so when several rows match, only the first is used.
        rOleDatareader.Read()

        'Properties in Class einlesen
        If rOleDatareader.HasRows = True Then
            ' Each column passes through CheckDBNull with its expected type before it is assigned.
            mDOK_TOP.DTOprojektnr = CheckDBNull(rOleDatareader("DTOprojektnr"), enumObjectType.TypeLng)
            mDOK_TOP.DTOeinheitennr = CheckDBNull(rOleDatareader("DTOeinheitennr"), enumObjectType.TypeStr)
            mDOK_TOP.DTOstoreid = CheckDBNull(rOleDatareader("DTOstoreid"), enumObjectType.TypeLng)
            mDOK_TOP.DTOloek = CheckDBNull(rOleDatareader("DTOloek"), enumObjectType.TypeStr)
            mDOK_TOP.DTOaeda = CheckDBNull(rOleDatareader("DTOaeda"), enumObjectType.TypeDat)
            mDOK_TOP.DTOaeuser = CheckDBNull(rOleDatareader("DTOaeuser"), enumObjectType.TypeStr)
            mDOK_TOP.DTOerda = CheckDBNull(rOleDatareader("DTOerda"), enumObjectType.TypeDat)
            mDOK_TOP.DTOeruser = CheckDBNull(rOleDatareader("DTOeruser"), enumObjectType.TypeStr)
        Else
            ' When no row is found, callers receive Nothing and must check for it; Update relies
            ' on the error handler for this case.
            mDOK_TOP = Nothing
        End If

        ' The reader is closed before returning so the shared connection can run its next command.
        rOleDatareader.Close()
        Read_DOK_TOP = mDOK_TOP
        Exit Function

Read_DOK_TOP_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_TOP")
        ' A failed read looks the same to callers as a missing row.
        Read_DOK_TOP = Nothing

    End Function
    Public Property DTOprojektnr() As Long
        Get
            Return mDTOprojektnr
        End Get
        Set(value As Long)
            mDTOprojektnr = value
        End Set
    End Property
    Public Property DTOeinheitennr() As String
        Get
            Return mDTOeinheitennr
        End Get
        Set(value As String)
            mDTOeinheitennr = value
        End Set
    End Property
    Public Property DTOstoreid() As Long
        Get
            Return mDTOstoreid
        End Get
        Set(value As Long)
            mDTOstoreid = value
        End Set
    End Property
    Public Property DTOloek() As String
        Get
            Return mDTOloek
        End Get
        Set(value As String)
            mDTOloek = value
        End Set
    End Property
    Public Property DTOaeda() As DateTime
        Get
            Return mDTOaeda
        End Get
        Set(value As DateTime)
            mDTOaeda = value
        End Set
    End Property
    Public Property DTOaeuser() As String
        Get
            Return mDTOaeuser
        End Get
        Set(value As String)
            mDTOaeuser = value
        End Set
    End Property
    Public Property DTOerda() As DateTime
        Get
            Return mDTOerda
        End Get
        Set(value As DateTime)
            mDTOerda = value
        End Set
    End Property
    Public Property DTOeruser() As String
        Get
            Return mDTOeruser
        End Get
        Set(value As String)
            mDTOeruser = value
        End Set
    End Property
    Public Property _STtitel As String
        Get
            Return m_STtitel
        End Get
        Set(value As String)
            m_STtitel = value
        End Set
    End Property
    Public Property _STdescription As String
        Get
            Return m_STdescription
        End Get
        Set(value As String)
            m_STdescription = value
        End Set
    End Property
    Public Property _STdatum As DateTime
        Get
            Return m_STdatum
        End Get
        Set(value As DateTime)
            m_STdatum = value
        End Set
    End Property
    Public Property _STfileorig As String
        Get
            Return m_STfileorig
        End Get
        Set(value As String)
            m_STfileorig = value
        End Set
    End Property
    Public Property _STfilename As String
        Get
            Return m_STfilename
        End Get
        Set(value As String)
            m_STfilename = value
        End Set
    End Property
    Public Property _STfilesize As Long
        Get
            Return m_STfilesize
        End Get
        Set(value As Long)
            m_STfilesize = value
        End Set
    End Property
    Public Property _STfiletype As String
        Get
            Return m_STfiletype
        End Get
        Set(value As String)
            m_STfiletype = value
        End Set
    End Property
    Public Property _SThash As String
        Get
            Return m_SThash
        End Get
        Set(value As String)
            m_SThash = value
        End Set
    End Property
    Public Property _STrevision As Long
        Get
            Return m_STrevision
        End Get
        Set(value As Long)
            m_STrevision = value
        End Set
    End Property
    ''' <summary>
    ''' CInt of a VB Boolean gives -1 for True and 0 for False, and CBool turns any nonzero value
    ''' into True. So after setting 1, reading returns -1.
    ''' </summary>
    Public Property _STcheckout As Integer
        Get
            Return CInt(m_STcheckout)
        End Get
        Set(value As Integer)
            m_STcheckout = CBool(value)
        End Set
    End Property
    Public Property _STstoremode As String
        Get
            Return m_STstoremode
        End Get
        Set(value As String)
            m_STstoremode = value
        End Set
    End Property
    Public Property _STklasse As String
        Get
            Return m_STklasse
        End Get
        Set(value As String)
            m_STklasse = value
        End Set
    End Property
    ''' <summary>
    ''' The same Integer and Boolean mapping as _STcheckout: 0 means False, anything else True, and
    ''' True reads back as -1.
    ''' </summary>
    Public Property _STinaktiv As Integer
        Get
            Return CInt(m_STinaktiv)
        End Get
        Set(ByVal value As Integer)
            m_STinaktiv = CBool(value)
        End Set
    End Property
    ''' <summary>
    ''' Again 0 stores False and any other value stores True, which is returned as -1.
    ''' </summary>
    Public Property _STweb As Integer
        Get
            Return CInt(m_STweb)
        End Get
        Set(ByVal value As Integer)
            m_STweb = CBool(value)
        End Set
    End Property
End Class
