' Maps two database tables, TOPSNU and TOPZST, to classes whose instances each carry one row, with
' methods that read, insert, update and delete rows over the shared connection syKonstanten.gCnn.
' Each CRUD method builds SQL text with the project number and dates concatenated in and string
' values bound as positional OleDb parameters. Write commands go to syFunktionen.OleCommand, and
' its outcome comes back as a Boolean. Errors are trapped with On Error and shown in a message box
' instead of being raised, so callers see only False or Nothing. TOPSNUListe loads many TOPSNU
' rows joined to TOPS into a list addressed by read position, and a TOPZST update first re-reads
' the stored row to check its TZSaeda.
Option Explicit On
Imports GCON


''' <summary>
''' The CRUD methods act on the object passed in, not on Me, so any instance, even a fresh one, can
''' be used to call them.
''' </summary>
Public Class TOPSNU

#Region "TOPSNU Properties"
    Private mTSNprojektnr As Long
    Private mTSNeinheitennr As String
    Private mTSNzugeordnet As String
    ''' <summary>
    ''' These two fields are filled only by TOPSNUListe from the joined TOPS row. Read_TOPSNU,
    ''' Insert_TOPSNU, Update_TOPSNU and Delete_TOPSNU neither read nor write them.
    ''' </summary>
    Private m_TOPeinheitenart As String
    Private m_TOPparifizierung As String


    Public Property TSNprojektnr() As Long
        Get
            TSNprojektnr = mTSNprojektnr
        End Get
        Set(ByVal Value As Long)
            mTSNprojektnr = Value
        End Set
    End Property

    Public Property TSNeinheitennr() As String
        Get
            TSNeinheitennr = mTSNeinheitennr
        End Get
        Set(ByVal Value As String)
            mTSNeinheitennr = Value
        End Set
    End Property

    Public Property TSNzugeordnet() As String
        Get
            TSNzugeordnet = mTSNzugeordnet
        End Get
        Set(ByVal Value As String)
            mTSNzugeordnet = Value
        End Set
    End Property

    Public Property _TOPeinheitenart() As String
        Get
            _TOPeinheitenart = m_TOPeinheitenart
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart = Value
        End Set
    End Property

    Public Property _TOPparifizierung() As String
        Get
            _TOPparifizierung = m_TOPparifizierung
        End Get
        Set(ByVal Value As String)
            m_TOPparifizierung = Value
        End Set
    End Property

#End Region


#Region "TOPSNU CRUD"
    ''' <summary>
    ''' A row is identified by TSNprojektnr, concatenated as a number, together with TSNeinheitennr,
    ''' bound as a parameter.
    ''' </summary>
    Public Function Delete_TOPSNU(ByVal mTOPSNU As TOPSNU) As Boolean
        Dim oleDelete As OleDb.OleDbCommand
        Dim sqlDelete As String

        On Error GoTo Delete_TOPSNU_Error

        sqlDelete = "DELETE FROM TOPSNU WHERE TSNprojektnr = " & mTOPSNU.TSNprojektnr & " AND TSNeinheitennr = ?"

        oleDelete = New OleDb.OleDbCommand(sqlDelete, syKonstanten.gCnn)
        ' If(..., "") turns Nothing into an empty string, so the parameter always has a value and
        ' an object with no unit number targets rows whose TSNeinheitennr is empty.
        oleDelete.Parameters.AddWithValue("@TSNeinheitennr", If(mTOPSNU.TSNeinheitennr, ""))
        If Not syFunktionen.OleCommand(oleDelete, "TOPSNU") Then
            Return False
        End If

        Return True

Delete_TOPSNU_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_TOPSNU")
        Return False
    End Function

    Public Function Update_TOPSNU(ByVal mTOPSNU As TOPSNU, ByVal xTSNDatum As Date) As Boolean
        Dim oleUpdate As OleDb.OleDbCommand
        Dim sqlUpdate As String
        Dim mTOPSNU_ As New TOPSNU

        On Error GoTo Update_TOPSNU_Error


        sqlUpdate = "UPDATE TOPSNU set " _
            & "TSNprojektnr = " & gAZ & mTOPSNU.TSNprojektnr & gAZ _
            & ", TSNeinheitennr = ?" _
            & ", TSNzugeordnet = ?" _
        & "  WHERE TSNprojektnr = " & mTOPSNU.TSNprojektnr & " AND TSNeinheitennr = ?"

        oleUpdate = New OleDb.OleDbCommand(sqlUpdate, syKonstanten.gCnn)
        oleUpdate.Parameters.AddWithValue("@TSNeinheitennr", If(mTOPSNU.TSNeinheitennr, ""))
        oleUpdate.Parameters.AddWithValue("@TSNzugeordnet", If(mTOPSNU.TSNzugeordnet, ""))
        oleUpdate.Parameters.AddWithValue("@WhereTSNeinheitennr", If(mTOPSNU.TSNeinheitennr, ""))
        If Not syFunktionen.OleCommand(oleUpdate, "TOPSNU") Then
            Return False
        End If

        Return True

Update_TOPSNU_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOPSNU")
        Return False
    End Function

    Public Function Insert_TOPSNU(ByVal mTOPSNU As TOPSNU) As Boolean
        Dim oleInsert As OleDb.OleDbCommand
        Dim sqlInsert As String

        On Error GoTo Insert_TOPSNU_Error

        ' Only the three TOPSNU columns are written; the two joined TOPS fields are not part of
        ' this table.
        sqlInsert = "INSERT INTO TOPSNU (" _
            & "TSNprojektnr, TSNeinheitennr, TSNzugeordnet" _
        & ") VALUES (" _
            & gAZ & mTOPSNU.TSNprojektnr & gAZ _
            & ", ?" _
            & ", ?" _
        & ")"

        oleInsert = New OleDb.OleDbCommand(sqlInsert, syKonstanten.gCnn)
        oleInsert.Parameters.AddWithValue("@TSNeinheitennr", If(mTOPSNU.TSNeinheitennr, ""))
        oleInsert.Parameters.AddWithValue("@TSNzugeordnet", If(mTOPSNU.TSNzugeordnet, ""))
        If Not syFunktionen.OleCommand(oleInsert, "TOPSNU") Then
            Return False
        End If

        Return True

Insert_TOPSNU_Error:
        ' DupKeyError inspects the error text to tell a key collision apart from other failures.
        ' Either way the insert returns False after the message.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert TOPSNU")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert TOPSNU")
        End If
        Return False
    End Function

    Public Function Read_TOPSNU(ByVal nTSNprojektnr As Long, ByVal nTSNeinheitennr As String) As TOPSNU
        Dim oleRead As OleDb.OleDbCommand
        Dim oleReader As OleDb.OleDbDataReader
        Dim sqlRead As String
        Dim mTOPSNU As New TOPSNU


        On Error GoTo Read_TOPSNU_Error

        sqlRead = "SELECT * FROM TOPSNU WHERE TSNprojektnr = " & nTSNprojektnr & " AND TSNeinheitennr = ?"

        oleRead = New OleDb.OleDbCommand(sqlRead, syKonstanten.gCnn)
        oleRead.Parameters.AddWithValue("@TSNeinheitennr", If(nTSNeinheitennr, ""))
        oleReader = oleRead.ExecuteReader()
        ' Read moves to the first row, and HasRows then tells whether the key matched. Only that
        ' first row is copied.
        oleReader.Read()

        If oleReader.HasRows Then
            ' CheckDBNull turns a DBNull into a value of the requested kind. IntegerType is used
            ' here even though the property is a Long.
            mTOPSNU.TSNprojektnr = syFunktionen.CheckDBNull(oleReader.Item("TSNprojektnr"), syKonstanten.enumObjectType.IntegerType)
            mTOPSNU.TSNeinheitennr = syFunktionen.CheckDBNull(oleReader.Item("TSNeinheitennr"), syKonstanten.enumObjectType.StringType)
            mTOPSNU.TSNzugeordnet = syFunktionen.CheckDBNull(oleReader.Item("TSNzugeordnet"), syKonstanten.enumObjectType.StringType)
        Else
            ' When no row matches, a fresh TOPSNU is returned, with TSNprojektnr 0 and Nothing
            ' strings, not Nothing. Nothing comes back only after a trapped error.
            mTOPSNU = New TOPSNU
        End If

        oleReader.Close()

        Return mTOPSNU

Read_TOPSNU_Error:
        ' oleReader is still Nothing if the error happened before ExecuteReader returned, so it is
        ' closed only when set.
        If oleReader IsNot Nothing Then oleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_TOPSNU")
        Return Nothing
    End Function

#End Region
End Class

''' <summary>
''' Holds the rows of the last Load_TOPSNU_Liste call in a SortedList keyed by read position.
''' </summary>
Public Class TOPSNUListe
    Private lstTOPSNU As New SortedList

    ''' <summary>
    ''' gSQLlimit goes straight after SELECT and gSQLwhere after the join, both as raw SQL text.
    ''' With two empty strings the query becomes "SELECT  * FROM TOPSNU LEFT JOIN TOPS on ..." and
    ''' returns every row.
    ''' </summary>
    Public Sub Load_TOPSNU_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim oleReader As OleDb.OleDbDataReader
        Dim oleRead As OleDb.OleDbCommand
        Dim mTOPSNU As TOPSNU
        Dim sqlRead As String

        Dim i As Long

        ' The list is cleared before the error handler is set. After a failed load it therefore
        ' keeps the rows read before the failure.
        lstTOPSNU.Clear()

        On Error GoTo Load_TOPSNU_Error

        ' The LEFT JOIN keeps TOPSNU rows that have no TOPS partner; their TOPeinheitenart and
        ' TOPparifizierung arrive as DBNull and pass through CheckDBNull.
        sqlRead = "SELECT " & gSQLlimit & " *" _
        & " FROM TOPSNU LEFT JOIN TOPS on TOPSNU.TSNprojektnr = TOPS.TOPprojektnr and TOPSNU.TSNeinheitennr = TOPS.TOPeinheitennr " _
            & gSQLwhere
        oleRead = New OleDb.OleDbCommand(sqlRead, syKonstanten.gCnn)
        oleReader = oleRead.ExecuteReader()

        While oleReader.Read()
            ' i starts at 1 and becomes the list key. Keys rise in read order, so the SortedList
            ' keeps the row order the query delivered.
            i = i + 1

            mTOPSNU = New TOPSNU
            mTOPSNU.TSNprojektnr = syFunktionen.CheckDBNull(oleReader.Item("TSNprojektnr"), syKonstanten.enumObjectType.IntegerType)
            mTOPSNU.TSNeinheitennr = syFunktionen.CheckDBNull(oleReader.Item("TSNeinheitennr"), syKonstanten.enumObjectType.StringType)
            mTOPSNU.TSNzugeordnet = syFunktionen.CheckDBNull(oleReader.Item("TSNzugeordnet"), syKonstanten.enumObjectType.StringType)
            mTOPSNU._TOPeinheitenart = syFunktionen.CheckDBNull(oleReader.Item("TOPeinheitenart"), syKonstanten.enumObjectType.StringType)
            mTOPSNU._TOPparifizierung = syFunktionen.CheckDBNull(oleReader.Item("TOPparifizierung"), syKonstanten.enumObjectType.StringType)
            lstTOPSNU.Add(i, mTOPSNU)
        End While

        oleReader.Close()
        Exit Sub

Load_TOPSNU_Error:
        If oleReader IsNot Nothing Then oleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_TOPSNU")
    End Sub

    ''' <summary>
    ''' The argument is matched against the row counters used as keys in Load_TOPSNU_Liste, not
    ''' against TSNprojektnr. After loading three rows, 1 to 3 return them in read order and 4
    ''' returns Nothing.
    ''' </summary>
    Public Function Get_TOPSNU(ByVal mTSNprojektnr As Long) As TOPSNU

        Try
            Get_TOPSNU = lstTOPSNU.Item(mTSNprojektnr)
        Catch
            Get_TOPSNU = Nothing
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Equals the number of rows read by the last load, so Get_TOPSNU(1) through
    ''' Get_TOPSNU(Count_TOPSNU) visit every row. Assigning a value has no effect.
    ''' </summary>
    Public Property Count_TOPSNU() As Long
        Get
            Count_TOPSNU = lstTOPSNU.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class

''' <summary>
''' One TOPZST row, identified by the four columns TZSprojektnr, TZSeinheitennr, TZSart and
''' TZSdatum.
''' </summary>
Public Class TOPZST

#Region "TOPZST Properties"
    Private mTZSprojektnr As Long
    Private mTZSeinheitennr As String
    Private mTZSart As String
    Private mTZSdatum As Date
    Private mTZSwert As Decimal
    ''' <summary>
    ''' Before writing, Insert_TOPZST and Update_TOPZST set this to " " unless it is exactly "*".
    ''' </summary>
    Private mTZSloek As String
    ''' <summary>
    ''' Each insert and update stamps TZSaeda with Now() and TZSaeuser with gWinUser. Update_TOPZST
    ''' compares TZSaeda before writing.
    ''' </summary>
    Private mTZSaeda As Date
    Private mTZSaeuser As String
    ''' <summary>
    ''' Insert_TOPZST sets TZSerda to Now() and TZSeruser to gWinUser. Update_TOPZST writes back
    ''' whatever the object carries.
    ''' </summary>
    Private mTZSerda As Date
    Private mTZSeruser As String


    Public Property TZSprojektnr() As Long
        Get
            TZSprojektnr = mTZSprojektnr
        End Get
        Set(ByVal Value As Long)
            mTZSprojektnr = Value
        End Set
    End Property

    Public Property TZSeinheitennr() As String
        Get
            TZSeinheitennr = mTZSeinheitennr
        End Get
        Set(ByVal Value As String)
            mTZSeinheitennr = Value
        End Set
    End Property

    Public Property TZSart() As String
        Get
            TZSart = mTZSart
        End Get
        Set(ByVal Value As String)
            mTZSart = Value
        End Set
    End Property

    Public Property TZSdatum() As Date
        Get
            TZSdatum = mTZSdatum
        End Get
        Set(ByVal Value As Date)
            mTZSdatum = Value
        End Set
    End Property

    Public Property TZSwert() As Decimal
        Get
            TZSwert = mTZSwert
        End Get
        Set(ByVal Value As Decimal)
            mTZSwert = Value
        End Set
    End Property

    Public Property TZSloek() As String
        Get
            TZSloek = mTZSloek
        End Get
        Set(ByVal Value As String)
            mTZSloek = Value
        End Set
    End Property

    Public Property TZSaeda() As Date
        Get
            TZSaeda = mTZSaeda
        End Get
        Set(ByVal Value As Date)
            mTZSaeda = Value
        End Set
    End Property

    Public Property TZSaeuser() As String
        Get
            TZSaeuser = mTZSaeuser
        End Get
        Set(ByVal Value As String)
            mTZSaeuser = Value
        End Set
    End Property

    Public Property TZSerda() As Date
        Get
            TZSerda = mTZSerda
        End Get
        Set(ByVal Value As Date)
            mTZSerda = Value
        End Set
    End Property

    Public Property TZSeruser() As String
        Get
            TZSeruser = mTZSeruser
        End Get
        Set(ByVal Value As String)
            mTZSeruser = Value
        End Set
    End Property


#End Region


#Region "TOPZST CRUD"

    Public Function Delete_TOPZST(ByVal mTOPZST As TOPZST) As Boolean
        Dim oleDelete As OleDb.OleDbCommand
        Dim sqlDelete As String

        On Error GoTo Delete_TOPZST_Error

        ' All four key parts must match, and TZSloek is not consulted, so the row is removed
        ' whatever its TZSloek value.
        sqlDelete = "DELETE FROM TOPZST WHERE TZSprojektnr = " & mTOPZST.TZSprojektnr & " AND TZSeinheitennr = ? AND TZSart = ? AND TZSdatum =" & gAZ & mTOPZST.TZSdatum & gAZ

        oleDelete = New OleDb.OleDbCommand(sqlDelete, syKonstanten.gCnn)
        oleDelete.Parameters.AddWithValue("@TZSeinheitennr", If(mTOPZST.TZSeinheitennr, ""))
        oleDelete.Parameters.AddWithValue("@TZSart", If(mTOPZST.TZSart, ""))
        If Not syFunktionen.OleCommand(oleDelete, "TOPZST") Then
            Return False
        End If

        Return True

Delete_TOPZST_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_TOPZST")
        Return False
    End Function

    ''' <summary>
    ''' xTZSDatum is the date the row is stored under now, while mTOPZST.TZSdatum is written as the
    ''' new date. An update can therefore move a row to another date within the same project, unit
    ''' and TZSart.
    ''' </summary>
    Public Function Update_TOPZST(ByVal mTOPZST As TOPZST, ByVal xTZSDatum As Date) As Boolean
        Dim oleUpdate As OleDb.OleDbCommand
        Dim sqlUpdate As String
        Dim mTOPZST_ As New TOPZST

        On Error GoTo Update_TOPZST_Error

        ' The stored row is read by its current key. If none exists, Read_TOPZST returns Nothing,
        ' and reading mTZSaeda from it raises an error that the handler turns into a message and
        ' False.
        mTOPZST_ = mTOPZST_.Read_TOPZST(mTOPZST.TZSprojektnr, mTOPZST.TZSeinheitennr, mTOPZST.TZSart, xTZSDatum)

        ' The stored TZSaeda and the caller's copy go to CheckAEDA, and a False answer ends the
        ' update before any SQL runs. Because every write stamps TZSaeda with Now(), the caller's
        ' object must carry the TZSaeda it was read with.
        If Not syFunktionen.CheckAEDA(mTOPZST_.mTZSaeda, mTOPZST.TZSaeda) Then
            Return False
        End If

        ' Any value other than "*", including Nothing, becomes a single space. The change is made
        ' on the caller's object.
        If mTOPZST.TZSloek = "*" Then
        Else
            mTOPZST.TZSloek = " "
        End If

        ' TOPZST is a class, so Replace_Az changes the caller's object in place and its return
        ' value is not needed. The caller's strings stay altered after Update_TOPZST returns.
        Replace_Az(mTOPZST)


        ' Dates become text in the current culture's format; the Decimal TZSwert goes through
        ' StrFld, so 12.5 stays "12.5" in a German culture too.
        sqlUpdate = "UPDATE TOPZST set " _
            & "TZSprojektnr = " & gAZ & mTOPZST.TZSprojektnr & gAZ _
            & ", TZSeinheitennr = ?" _
            & ", TZSart = ?" _
            & ", TZSdatum = " & gAZ & mTOPZST.TZSdatum & gAZ _
            & ", TZSwert = " & gAZ & StrFld(mTOPZST.TZSwert) & gAZ _
            & ", TZSloek = ?" _
            & ", TZSaeda = " & gAZ & Now() & gAZ _
            & ", TZSaeuser = ?" _
            & ", TZSerda = " & gAZ & mTOPZST.TZSerda & gAZ _
            & ", TZSeruser = ?" _
        & "  WHERE TZSprojektnr = " & mTOPZST.TZSprojektnr & " AND TZSeinheitennr = ? AND TZSart = ? AND TZSdatum =" & gAZ & xTZSDatum & gAZ

        ' The seven ? markers are filled in this order: unit number, TZSart, TZSloek, TZSaeuser
        ' and TZSeruser for SET, then unit number and TZSart again for WHERE.
        oleUpdate = New OleDb.OleDbCommand(sqlUpdate, syKonstanten.gCnn)
        oleUpdate.Parameters.AddWithValue("@TZSeinheitennr", If(mTOPZST.TZSeinheitennr, ""))
        oleUpdate.Parameters.AddWithValue("@TZSart", If(mTOPZST.TZSart, ""))
        oleUpdate.Parameters.AddWithValue("@TZSloek", If(mTOPZST.TZSloek, ""))
        ' TZSaeuser comes from gWinUser, not from the object, so the caller cannot choose it.
        oleUpdate.Parameters.AddWithValue("@TZSaeuser", If(gWinUser, ""))
        oleUpdate.Parameters.AddWithValue("@TZSeruser", If(mTOPZST.TZSeruser, ""))
        oleUpdate.Parameters.AddWithValue("@WhereTZSeinheitennr", If(mTOPZST.TZSeinheitennr, ""))
        oleUpdate.Parameters.AddWithValue("@WhereTZSart", If(mTOPZST.TZSart, ""))
        If Not syFunktionen.OleCommand(oleUpdate, "TOPZST") Then
            Return False
        End If

        Return True

Update_TOPZST_Error:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOPZST")
        Return False
    End Function

    ''' <summary>
    ''' Both time stamps are set to Now() and both user fields to gWinUser, so the object's TZSaeda,
    ''' TZSaeuser, TZSerda and TZSeruser are ignored.
    ''' </summary>
    Public Function Insert_TOPZST(ByVal mTOPZST As TOPZST) As Boolean
        Dim oleInsert As OleDb.OleDbCommand
        Dim sqlInsert As String

        On Error GoTo Insert_TOPZST_Error

        If mTOPZST.TZSloek = "*" Then
        Else
            mTOPZST.TZSloek = " "
        End If

        Replace_Az(mTOPZST)

        sqlInsert = "INSERT INTO TOPZST (" _
            & "TZSprojektnr, TZSeinheitennr, TZSart, TZSdatum, TZSwert, TZSloek, TZSaeda, TZSaeuser, TZSerda, TZSeruser" _
        & ") VALUES (" _
            & gAZ & mTOPZST.TZSprojektnr & gAZ _
            & ", ?" _
            & ", ?" _
            & ", " & gAZ & mTOPZST.TZSdatum & gAZ _
            & ", " & gAZ & StrFld(mTOPZST.TZSwert) & gAZ _
            & ", ?" _
            & ", " & gAZ & Now() & gAZ _
            & ", ?" _
            & ", " & gAZ & Now() & gAZ _
            & ", ?" _
        & ")"

        ' Five positional parameters in this order: unit number, TZSart, TZSloek, then gWinUser
        ' twice for TZSaeuser and TZSeruser.
        oleInsert = New OleDb.OleDbCommand(sqlInsert, syKonstanten.gCnn)
        oleInsert.Parameters.AddWithValue("@TZSeinheitennr", If(mTOPZST.TZSeinheitennr, ""))
        oleInsert.Parameters.AddWithValue("@TZSart", If(mTOPZST.TZSart, ""))
        oleInsert.Parameters.AddWithValue("@TZSloek", If(mTOPZST.TZSloek, ""))
        oleInsert.Parameters.AddWithValue("@TZSaeuser", If(gWinUser, ""))
        oleInsert.Parameters.AddWithValue("@TZSeruser", If(gWinUser, ""))
        If Not syFunktionen.OleCommand(oleInsert, "TOPZST") Then
            Return False
        End If

        Return True

Insert_TOPZST_Error:
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert TOPZST")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert TOPZST")
        End If
        Return False
    End Function

    Public Function Read_TOPZST(ByVal nTZSprojektnr As Long, ByVal nTZSeinheitennr As String, ByVal nTZSart As String, ByVal nTZSdatum As Date) As TOPZST
        Dim oleRead As OleDb.OleDbCommand
        Dim oleReader As OleDb.OleDbDataReader
        Dim sqlRead As String
        Dim mTOPZST As New TOPZST


        On Error GoTo Read_TOPZST_Error

        sqlRead = "SELECT * FROM TOPZST WHERE TZSprojektnr = " & nTZSprojektnr & " AND TZSeinheitennr = ? AND TZSart = ? AND TZSdatum =" & gAZ & nTZSdatum & gAZ

        oleRead = New OleDb.OleDbCommand(sqlRead, syKonstanten.gCnn)
        oleRead.Parameters.AddWithValue("@TZSeinheitennr", If(nTZSeinheitennr, ""))
        oleRead.Parameters.AddWithValue("@TZSart", If(nTZSart, ""))
        oleReader = oleRead.ExecuteReader()
        ' Read moves to the first row, and HasRows decides whether the four-part key matched.
        oleReader.Read()

        If oleReader.HasRows Then
            mTOPZST.TZSprojektnr = syFunktionen.CheckDBNull(oleReader.Item("TZSprojektnr"), syKonstanten.enumObjectType.IntegerType)
            mTOPZST.TZSeinheitennr = syFunktionen.CheckDBNull(oleReader.Item("TZSeinheitennr"), syKonstanten.enumObjectType.StringType)
            mTOPZST.TZSart = syFunktionen.CheckDBNull(oleReader.Item("TZSart"), syKonstanten.enumObjectType.StringType)
            mTOPZST.TZSdatum = syFunktionen.CheckDBNull(oleReader.Item("TZSdatum"), syKonstanten.enumObjectType.DateType)
            mTOPZST.TZSwert = syFunktionen.CheckDBNull(oleReader.Item("TZSwert"), syKonstanten.enumObjectType.DecimalType)
            mTOPZST.TZSloek = syFunktionen.CheckDBNull(oleReader.Item("TZSloek"), syKonstanten.enumObjectType.StringType)
            mTOPZST.TZSaeda = syFunktionen.CheckDBNull(oleReader.Item("TZSaeda"), syKonstanten.enumObjectType.DateType)
            mTOPZST.TZSaeuser = syFunktionen.CheckDBNull(oleReader.Item("TZSaeuser"), syKonstanten.enumObjectType.StringType)
            mTOPZST.TZSerda = syFunktionen.CheckDBNull(oleReader.Item("TZSerda"), syKonstanten.enumObjectType.DateType)
            mTOPZST.TZSeruser = syFunktionen.CheckDBNull(oleReader.Item("TZSeruser"), syKonstanten.enumObjectType.StringType)
        Else
            ' Unlike Read_TOPSNU, a missing row yields Nothing here, as does a trapped error.
            ' Callers must test for Nothing before using the result.
            mTOPZST = Nothing
        End If

        oleReader.Close()

        Return mTOPZST

Read_TOPZST_Error:
        If oleReader IsNot Nothing Then oleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_TOPZST")
        Return Nothing
    End Function

#End Region


#Region "Hilfsfunktionen"

    ''' <summary>
    ''' The parameter has no type, so its member accesses are resolved at run time. Each double
    ''' quote in the five string fields becomes a single quote; a unit number A"1 becomes A'1.
    ''' TZSdatum, TZSwert and the two date stamps are untouched.
    ''' </summary>
    Private Function Replace_Az(ByVal mTOPZST) As TOPZST
        mTOPZST.TZSeinheitennr = Replace(mTOPZST.TZSeinheitennr, """", "'")
        mTOPZST.TZSart = Replace(mTOPZST.TZSart, """", "'")
        mTOPZST.TZSloek = Replace(mTOPZST.TZSloek, """", "'")
        mTOPZST.TZSaeuser = Replace(mTOPZST.TZSaeuser, """", "'")
        mTOPZST.TZSeruser = Replace(mTOPZST.TZSeruser, """", "'")

        Replace_Az = mTOPZST
    End Function

#End Region

End Class
