' Maps one row of the DOK_AR table, keyed by the pair DARrechnungsnr and DARstoreid, onto
' properties, and inserts, updates, deletes and reads that row over the shared connection gCnn.
' The write methods take the record as a late-bound Object. Insert and update both first reduce
' DARloek to "*" or a blank and pass the string fields through Replace_Az. They then splice the
' key values into the SQL text and bind the flag, audit dates and users as positional parameters.
' Each method traps errors with On Error GoTo, shows a message box and returns False, Nothing or
' 0.
Imports GCON


Public Class DOK_AR

    ''' <summary>
    ''' These fields back the public properties below; the pair mDARrechnungsnr and mDARstoreid is
    ''' what every WHERE clause in this class filters on.
    ''' </summary>
    Private mDARrechnungsnr As Long
    Private mDARstoreid As Long
    Private mDARloek As String
    Private mDARaeda As Date
    Private mDARaeuser As String
    Private mDARerda As Date
    Private mDAReruser As String
    ''' <summary>
    ''' None of the database methods here reads or writes these two fields.
    ''' </summary>
    Private m_STtitel As String
    Private m_STdescription As String

    ''' <summary>
    ''' Because the parameter is Object, any object exposing DARrechnungsnr and DARstoreid is
    ''' accepted. The call is resolved at run time, so a missing member raises an error that lands
    ''' in the handler.
    ''' </summary>
    Public Function Delete_DOK_AR(ByVal mDOK_AR As Object) As Boolean

        On Error GoTo err_Delete_DOK_AR

        Dim sSql As String
        Dim cmdDB As OleDb.OleDbCommand

        sSql = "DELETE FROM DOK_AR WHERE DARrechnungsnr = " & mDOK_AR.DARrechnungsnr _
             & " AND DARstoreid = " & mDOK_AR.DARstoreid
        cmdDB = New OleDb.OleDbCommand(sSql, gCnn)

        ' Whatever OleCommand reports as failure is passed on as False; no message is shown here
        ' for that case.
        If OleCommand(cmdDB, "DOK_AR") = False Then Return False

        Return True

err_Delete_DOK_AR:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_AR")
        Return False
    End Function

    ''' <summary>
    ''' Works in this order: reread the stored row, check its change date, normalize the deletion
    ''' flag, replace quotes, then write all non-key columns.
    ''' </summary>
    Public Function Update_DOK_AR(ByVal mDOK_AR As Object) As Boolean
        Dim sSql As String
        Dim cmdDB As OleDb.OleDbCommand
        Dim sOldDOK_AR As New DOK_AR


        On Error GoTo err_Update_DOK_AR

        ' The stored row is read fresh, so CheckAEDA compares the database's DARaeda with the
        ' DARaeda the caller loaded earlier. A False result ends the update without writing.
        sOldDOK_AR = sOldDOK_AR.Read_DOK_AR(mDOK_AR.DARrechnungsnr, mDOK_AR.DARstoreid)
        If CheckAEDA(sOldDOK_AR.DARaeda, mDOK_AR.DARaeda) = False Then Return False

        ' Every value other than "*" becomes a single space, so "X", "" or Nothing are all stored
        ' as " ", and only "*" survives.
        If mDOK_AR.DARloek <> "*" Then
            mDOK_AR.DARloek = " " ' *** Aus Dok_AR wieder die Sperre nehmen, dadurch wird das Doc/Pic in anderen Prog-Teilen wieder angezeigt ....
        End If

        ' The object is changed in place through its reference; the returned value is not used.
        Replace_Az(mDOK_AR)

        ' The SET clause writes the key columns back with the same values the WHERE clause filters
        ' on. There they are wrapped in gAZ, while in the WHERE clause they appear bare.
        sSql = "UPDATE DOK_AR set DARrechnungsnr = " & gAZ & mDOK_AR.DARrechnungsnr & gAZ & ", " _
             & "DARstoreid = " & gAZ & mDOK_AR.DARstoreid & gAZ & ", " _
             & "DARloek = ?, " _
             & "DARaeda = ?, " _
             & "DARaeuser = ?, " _
             & "DARerda = ?, " _
             & "DAReruser = ? " _
             & " WHERE DARrechnungsnr = " & mDOK_AR.DARrechnungsnr _
             & " AND DARstoreid = " & mDOK_AR.DARstoreid
        ' OleDb binds "?" markers by position, not by name, so the Add calls must stay in the
        ' order DARloek, DARaeda, DARaeuser, DARerda, DAReruser.
        cmdDB = New OleDb.OleDbCommand(sSql, gCnn)
        cmdDB.Parameters.Add("@DARloek", OleDb.OleDbType.VarWChar).Value = "" & mDOK_AR.DARloek
        ' The change stamp is taken from Now and gWinUser, so the caller's DARaeda and DARaeuser
        ' are not written. DARerda and DAReruser are copied unchanged from the object.
        cmdDB.Parameters.Add("@DARaeda", OleDb.OleDbType.Date).Value = Now
        cmdDB.Parameters.Add("@DARaeuser", OleDb.OleDbType.VarWChar).Value = "" & gWinUser
        cmdDB.Parameters.Add("@DARerda", OleDb.OleDbType.Date).Value = mDOK_AR.DARerda
        cmdDB.Parameters.Add("@DAReruser", OleDb.OleDbType.VarWChar).Value = "" & mDOK_AR.DAReruser

        If OleCommand(cmdDB, "DOK_AR") = False Then Return False

        Return True

err_Update_DOK_AR:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_AR")
        Return False
    End Function

    ''' <summary>
    ''' Builds a new row from the object's key and DARloek; all four audit columns are filled here
    ''' rather than taken from the object.
    ''' </summary>
    Public Function Insert_DOK_AR(ByVal mDOK_AR As Object) As Boolean
        Dim sSql As String
        Dim cmdDB As OleDb.OleDbCommand

        On Error GoTo err_Insert_DOK_AR

        If mDOK_AR.DARloek <> "*" Then
            mDOK_AR.DARloek = " " ' *** Aus Dok_AR wieder die Sperre nehmen, dadurch wird das Doc/Pic in anderen Prog-Teilen wieder angezeigt ....
        End If

        Replace_Az(mDOK_AR)

        sSql = "INSERT INTO DOK_AR (DARrechnungsnr, DARstoreid, DARloek, DARaeda, DARaeuser, DARerda, DAReruser) " _
             & "VALUES (" & gAZ & mDOK_AR.DARrechnungsnr & gAZ & ", " _
             & "" & gAZ & mDOK_AR.DARstoreid & gAZ & ", " _
             & "?, " _
             & "?, " _
             & "?, " _
             & "?, " _
             & "?)"
        cmdDB = New OleDb.OleDbCommand(sSql, gCnn)
        cmdDB.Parameters.Add("@DARloek", OleDb.OleDbType.VarWChar).Value = "" & mDOK_AR.DARloek
        cmdDB.Parameters.Add("@DARaeda", OleDb.OleDbType.Date).Value = Now
        cmdDB.Parameters.Add("@DARaeuser", OleDb.OleDbType.VarWChar).Value = "" & gWinUser
        ' Creation and change stamps come from two separate calls to Now and both name gWinUser.
        cmdDB.Parameters.Add("@DARerda", OleDb.OleDbType.Date).Value = Now
        cmdDB.Parameters.Add("@DAReruser", OleDb.OleDbType.VarWChar).Value = "" & gWinUser

        If OleCommand(cmdDB, "DOK_AR") = False Then Return False

        Return True

err_Insert_DOK_AR:

        ' DupKeyError decides from the error text whether the key pair already exists, which gets
        ' its own message instead of the raw error.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_AR")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_AR")
        Return False

    End Function

    ''' <summary>
    ''' Returns a new, filled DOK_AR, or Nothing when no row matches or an error occurs. Me is not
    ''' touched, so any instance can serve as the caller.
    ''' </summary>
    Public Function Read_DOK_AR(ByVal nDARrechnungsnr As Long, ByVal nDARstoreid As Long) As DOK_AR
        Dim sReadDOK_AR As New DOK_AR
        Dim sSql As String
        Dim cmdDB As OleDb.OleDbCommand
        Dim RecDBRead As OleDb.OleDbDataReader

        On Error GoTo err_Read_DOK_AR

        sSql = "SELECT * FROM DOK_AR WHERE DARrechnungsnr = " & nDARrechnungsnr _
                          & " AND DARstoreid = " & nDARstoreid
        cmdDB = New OleDb.OleDbCommand(sSql, gCnn)
        RecDBRead = cmdDB.ExecuteReader

        ' Read is called once, so only the first returned row is copied. HasRows decides between a
        ' filled object and Nothing.
        RecDBRead.Read()
        If RecDBRead.HasRows Then
            ' Each column passes through CheckDBNull with the type flag of its property before
            ' assignment.
            sReadDOK_AR.DARrechnungsnr = CheckDBNull(RecDBRead.Item("DARrechnungsnr"), enumObjectType.LngType)
            sReadDOK_AR.DARstoreid = CheckDBNull(RecDBRead.Item("DARstoreid"), enumObjectType.LngType)
            sReadDOK_AR.DARloek = CheckDBNull(RecDBRead.Item("DARloek"), enumObjectType.StrType)
            sReadDOK_AR.DARaeda = CheckDBNull(RecDBRead.Item("DARaeda"), enumObjectType.DatumsType)
            sReadDOK_AR.DARaeuser = CheckDBNull(RecDBRead.Item("DARaeuser"), enumObjectType.StrType)
            sReadDOK_AR.DARerda = CheckDBNull(RecDBRead.Item("DARerda"), enumObjectType.DatumsType)
            sReadDOK_AR.DAReruser = CheckDBNull(RecDBRead.Item("DAReruser"), enumObjectType.StrType)
        Else
            sReadDOK_AR = Nothing
        End If
        ' The reader is closed before returning, since an ADO.NET connection can have only one
        ' open data reader at a time.
        RecDBRead.Close()

        Return sReadDOK_AR

err_Read_DOK_AR:
        ' The error can occur before the reader exists, so it is closed only if it was created and
        ' is still open.
        If Not RecDBRead Is Nothing AndAlso Not RecDBRead.IsClosed Then RecDBRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_AR")
        Return Nothing
    End Function

    ''' <summary>
    ''' Shared lookup of one DARstoreid for a DARrechnungsnr. It returns 0 both when no row exists
    ''' and on error. Without ORDER BY, the query does not define which matching row TOP 1 picks.
    ''' </summary>
    Public Shared Function Read_1st_DOK_AR(ByVal nDARrechnungsnr As Long) As Long
        Dim sReadDOK_AR As New DOK_AR
        Dim sSql As String
        Dim cmdDB As OleDb.OleDbCommand
        Dim RecDBRead As OleDb.OleDbDataReader

        On Error GoTo err_Read_1st_DOK_AR

        sSql = "SELECT TOP 1 DARstoreid FROM DOK_AR WHERE DARrechnungsnr = " & nDARrechnungsnr
        cmdDB = New OleDb.OleDbCommand(sSql, gCnn)
        RecDBRead = cmdDB.ExecuteReader

        RecDBRead.Read()
        If RecDBRead.HasRows Then
            sReadDOK_AR.DARstoreid = CheckDBNull(RecDBRead.Item("DARstoreid"), enumObjectType.LngType)
        Else
            sReadDOK_AR.DARstoreid = 0
        End If
        RecDBRead.Close()

        Return sReadDOK_AR.DARstoreid

err_Read_1st_DOK_AR:
        If Not RecDBRead Is Nothing AndAlso Not RecDBRead.IsClosed Then RecDBRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_1st_DOK_AR")
        Return 0
    End Function

    ''' <summary>
    ''' Turns every double quote in the three string fields into a single quote, e.g. ab"c becomes
    ''' ab'c. The numeric and date fields are left unchanged.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOK_AR As Object) As DOK_AR

        ' evtl. Doublequotes durch Singlequotes ersetzen
        mDOK_AR.DARloek = Replace(mDOK_AR.DARloek, """", "'") ' *** Doublequotes durch Singlequotes ersetzen 
        mDOK_AR.DARaeuser = Replace(mDOK_AR.DARaeuser, """", "'") ' *** Doublequotes durch Singlequotes ersetzen 
        mDOK_AR.DAReruser = Replace(mDOK_AR.DAReruser, """", "'") ' *** Doublequotes durch Singlequotes ersetzen

        Return mDOK_AR

    End Function

    Public Property DARrechnungsnr() As Long
        Get
            DARrechnungsnr = Me.mDARrechnungsnr
        End Get
        Set(ByVal Value As Long)
            mDARrechnungsnr = Value
        End Set
    End Property

    Public Property DARstoreid() As Long
        Get
            Return Me.mDARstoreid
        End Get
        Set(ByVal Value As Long)
            mDARstoreid = Value
        End Set
    End Property

    Public Property DARloek() As String
        Get
            DARloek = Me.mDARloek
        End Get
        Set(ByVal Value As String)
            mDARloek = Value
        End Set
    End Property

    Public Property DARaeda() As Date
        Get
            DARaeda = Me.mDARaeda
        End Get
        Set(ByVal Value As Date)
            mDARaeda = Value
        End Set
    End Property

    Public Property DARaeuser() As String
        Get
            DARaeuser = Me.mDARaeuser
        End Get
        Set(ByVal Value As String)
            mDARaeuser = Value
        End Set
    End Property

    Public Property DARerda() As Date
        Get
            DARerda = Me.mDARerda
        End Get
        Set(ByVal Value As Date)
            mDARerda = Value
        End Set
    End Property

    Public Property DAReruser() As String
        Get
            Return Me.mDAReruser
        End Get
        Set(ByVal Value As String)
            mDAReruser = Value
        End Set
    End Property

#Region "verschiedene Stringeigenschaften"
    ''' <summary>
    ''' The _ST properties only hold values in memory for callers; nothing in this class persists
    ''' them.
    ''' </summary>
    Public Property _STtitel() As String
        Get
            _STtitel = Me.m_STtitel
        End Get
        Set(ByVal Value As String)
            m_STtitel = Value
        End Set
    End Property

    Public Property _STdescription() As String
        Get
            _STdescription = Me.m_STdescription
        End Get
        Set(ByVal Value As String)
            m_STdescription = Value
        End Set
    End Property
#End Region

End Class
