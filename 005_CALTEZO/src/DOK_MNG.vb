' Maps one row of the DOK_MNG table, identified by the pair DMGmngid and DMGstoreid, to an object,
' and reads, inserts, updates and deletes such rows over the shared connection gCnn. The write
' methods build SQL text, fill the "?" placeholders by position and hand the command to
' syFunktionen.OleCommand. A runtime error jumps to a local handler that shows a message box and
' returns False or Nothing. Update first reads the stored row so its change date can go through
' CheckAEDA before writing. Insert then reads the matching MAENGEL record and, when it has a unit
' number, adds a DOK_TOP row for the same store.
Imports System.Data.OleDb
Imports GCON

Public Class DOK_MNG
    ''' <summary>
    ''' DMGaeda is overwritten with Now() on every insert and update. DMGerda is set to Now() only
    ''' on insert and is carried through from the caller on update.
    ''' </summary>
    Private mDMGmngid As Long
    Private mDMGstoreid As Long
    Private mDMGloek As String
    Private mDMGaeda As Date
    Private mDMGaeuser As String
    Private mDMGerda As Date
    Private mDMGeruser As String


    ''' <summary>
    ''' These three values live only in memory; none of the database methods here reads or writes
    ''' them.
    ''' </summary>
    Private m_STtitel As String
    Private m_STdescription As String
    Private m_STfilename As String ' not stored in DB but property is used as filename


    ''' <summary>
    ''' The parameter is untyped, so member access is late bound. Both keys go into the WHERE clause
    ''' as numeric literals, so only the row matching both is removed.
    ''' </summary>
    Public Function Delete_DOK_MNG(mDOK_MNG) As Boolean
        On Error GoTo ErrorHandle

        Dim strSql As String
        Dim myCmd As OleDbCommand

        strSql = "DELETE FROM DOK_MNG" _
                & " WHERE DMGmngid = " & mDOK_MNG.DMGmngid _
                & " AND DMGstoreid = " & mDOK_MNG.DMGstoreid

        myCmd = New OleDbCommand(strSql, gCnn)
        If Not syFunktionen.OleCommand(myCmd, "DOK_MNG") Then Return False

            Return True

ErrorHandle:
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Delete_DOK_MNG")
        Return False
    End Function

    Public Function Update_DOK_MNG(mDOK_MNG) As Boolean
        On Error GoTo ErrorHandle

        Dim strSql As String
        Dim myCmd As OleDbCommand

        ' Verwendung von altem Satz für Check der Update-Möglichkeit
        Dim oDOK_MNG As New DOK_MNG
        ' If no stored row exists, Read_DOK_MNG returns Nothing and the field access on the next
        ' line raises an error, which ends in the handler with False.
        oDOK_MNG = oDOK_MNG.Read_DOK_MNG(mDOK_MNG.DMGmngid, mDOK_MNG.DMGstoreid)

        ' Private fields of another instance of the same class are visible, which is why
        ' oDOK_MNG.mDMGaeda can be read here; the method stops without writing when CheckAEDA
        ' fails.
        If Not CheckAEDA(oDOK_MNG.mDMGaeda, mDOK_MNG.DMGaeda) Then Return False

        '... Check ob gesperrt ?
        If Not mDOK_MNG.DMGloek = "*" Then mDOK_MNG.DMGloek = " "

        ' The lock flag above keeps "*" and turns anything else, e.g. "X" or Nothing, into a
        ' single space. OleDb binds the three "?" placeholders by position, so the AddWithValue
        ' calls below must stay in the order lock flag, change user, creating user.
        strSql = "UPDATE DOK_MNG set " _
                   & "DMGmngid = " & gAZ & mDOK_MNG.DMGmngid & gAZ & ", " _
                   & "DMGstoreid = " & gAZ & mDOK_MNG.DMGstoreid & gAZ & ", " _
                   & "DMGloek = ?, " _
                   & "DMGaeda = " & gAZ & Now() & gAZ & ", " _
                   & "DMGaeuser = ?, " _
                   & "DMGerda = " & gAZ & mDOK_MNG.DMGerda & gAZ & ", " _
                   & "DMGeruser = ? " _
                   & " WHERE DMGmngid = " & mDOK_MNG.DMGmngid _
                   & " AND DMGstoreid = " & mDOK_MNG.DMGstoreid

        myCmd = New OleDbCommand(strSql, gCnn)
        ' Each value falls back to an empty string when it is Nothing.
        myCmd.Parameters.AddWithValue("?", If(CStr(mDOK_MNG.DMGloek), ""))
        myCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        myCmd.Parameters.AddWithValue("?", If(CStr(mDOK_MNG.DMGeruser), ""))
        If Not syFunktionen.OleCommand(myCmd, "DOK_MNG") Then Return False

            Return True

ErrorHandle:
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Update DOK_MNG")
        Return False
    End Function

    Public Function Insert_DOK_MNG(nDOK_MNG) As Boolean
        On Error GoTo ErrorHandle

        '... insert new record
        If Not nDOK_MNG.DMGloek = "*" Then nDOK_MNG.DMGloek = " "
        Dim strSql As String
        ' Both date columns get Now(), and through the parameters below both user columns get
        ' gWinUser, so a new row starts with equal creation and change stamps.
        strSql = "INSERT INTO DOK_MNG (DMGmngid, DMGstoreid, DMGloek, DMGaeda, DMGaeuser, DMGerda, DMGeruser) " _
                    & "VALUES (" _
                    & gAZ & nDOK_MNG.DMGmngid & gAZ & ", " _
                    & gAZ & nDOK_MNG.DMGstoreid & gAZ & ", " _
                    & "?, " _
                    & gAZ & Now() & gAZ & ", " _
                    & "?, " _
                    & gAZ & Now() & gAZ & ", " _
                    & "?)"

        Dim myCmd As OleDbCommand


        myCmd = New OleDbCommand(strSql, gCnn)
        myCmd.Parameters.AddWithValue("?", If(CStr(nDOK_MNG.DMGloek), ""))
        myCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        myCmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        If Not syFunktionen.OleCommand(myCmd, "DOK_MNG") Then Return False

        ' The MAENGEL record with the same DMGmngid is read only after the row is written. The
        ' result of Insert_DOK_TOP is not checked, and an error raised from here on returns False
        ' although the DOK_MNG row is already stored.
        Dim oMAENGEL As New MAENGEL
        oMAENGEL = oMAENGEL.Read_MAENGEL(nDOK_MNG.DMGmngid)
        If Not oMAENGEL Is Nothing Then
            If Not oMAENGEL.MNGeinheitennr = "" Then
                Dim oDocTop As New DOK_TOP
                oDocTop.DTOprojektnr = oMAENGEL.MNGprojektnr
                oDocTop.DTOeinheitennr = oMAENGEL.MNGeinheitennr
                oDocTop.DTOstoreid = nDOK_MNG.DMGstoreid
                oDocTop.Insert_DOK_TOP(oDocTop)
            End If
        End If

        Return True

ErrorHandle:
        ' Error number 5 is reported as a duplicate key; every other error shows its number and
        ' description.
        If Err.Number = 5 Then ' precheck funzt nicht bei access ?
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbOKOnly + vbCritical, "Fehler in Insert DOK_MNG")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbOKOnly + vbCritical, "Fehler in Insert DOK_MNG")
        End If

        Return False
    End Function



    ''' <summary>
    ''' Returns the row matching both keys, or Nothing when none matches. It also returns Nothing
    ''' after showing a message on error, so the result alone cannot tell the two cases apart. Only
    ''' the first row from the reader is used.
    ''' </summary>
    Public Function Read_DOK_MNG(ByVal nDMGmngid As Long, ByVal nDMGstoreid As Long) As DOK_MNG
        Dim myRow As DOK_MNG = New DOK_MNG
        Dim objCmd As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim strSelect As String

        On Error GoTo ErrorHandle

        strSelect = "SELECT * FROM DOK_MNG WHERE DMGmngid = " & nDMGmngid & " AND DMGstoreid = " & nDMGstoreid

        objCmd = New OleDbCommand(strSelect, gCnn)
        objReader = objCmd.ExecuteReader
        ' Read() is called once before HasRows is tested, and an empty result leads to Nothing.
        objReader.Read()

        If objReader.HasRows Then

            myRow.DMGmngid = CheckDBNull(objReader.Item("DMGmngid"), enumObjectType.TypeLong)

            myRow.DMGstoreid = CheckDBNull(objReader.Item("DMGstoreid"), enumObjectType.TypeLong)

            myRow.DMGloek = CheckDBNull(objReader.Item("DMGloek"), enumObjectType.TypeString)

            myRow.DMGaeda = CheckDBNull(objReader.Item("DMGaeda"), enumObjectType.TypeDate)

            myRow.DMGaeuser = CheckDBNull(objReader.Item("DMGaeuser"), enumObjectType.TypeString)

            myRow.DMGerda = CheckDBNull(objReader.Item("DMGerda"), enumObjectType.TypeDate)

            myRow.DMGeruser = CheckDBNull(objReader.Item("DMGeruser"), enumObjectType.TypeString)

        Else

            myRow = Nothing

        End If

        objReader.Close()

        Return myRow

ErrorHandle:
        ' objReader is still Nothing when the error came before ExecuteReader returned, hence the
        ' check before closing.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Read_DOK_MNG")
        Return Nothing

    End Function
    ''' <summary>
    ''' Filters by DMGstoreid alone. With several rows for the store, the one returned is whichever
    ''' the reader yields first, since the query has no ORDER BY.
    ''' </summary>
    Public Function Read_DOK_MNG(ByVal nDMGstoreid As Long) As DOK_MNG
        Dim myRow As DOK_MNG = New DOK_MNG
        Dim objCmd As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim strSelect As String

        On Error GoTo ErrorHandle

        strSelect = "SELECT * FROM DOK_MNG WHERE DMGstoreid = " & nDMGstoreid

        objCmd = New OleDbCommand(strSelect, gCnn)
        objReader = objCmd.ExecuteReader
        objReader.Read()

        If objReader.HasRows Then

            myRow.DMGmngid = CheckDBNull(objReader.Item("DMGmngid"), enumObjectType.TypeLong)

            myRow.DMGstoreid = CheckDBNull(objReader.Item("DMGstoreid"), enumObjectType.TypeLong)

            myRow.DMGloek = CheckDBNull(objReader.Item("DMGloek"), enumObjectType.TypeString)

            myRow.DMGaeda = CheckDBNull(objReader.Item("DMGaeda"), enumObjectType.TypeDate)

            myRow.DMGaeuser = CheckDBNull(objReader.Item("DMGaeuser"), enumObjectType.TypeString)

            myRow.DMGerda = CheckDBNull(objReader.Item("DMGerda"), enumObjectType.TypeDate)

            myRow.DMGeruser = CheckDBNull(objReader.Item("DMGeruser"), enumObjectType.TypeString)

        Else

            myRow = Nothing

        End If

        objReader.Close()

        Return myRow

ErrorHandle:
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        MsgBox(Err.Number & " " & Err.Description, vbOKOnly + vbCritical, "Fehler in Read_DOK_MNG")
        Return Nothing

    End Function

#Region "Properties"

    Public Property DMGmngid() As Long
        Get
            Return mDMGmngid
        End Get

        Set(ByVal value As Long)
            mDMGmngid = value
        End Set
    End Property
    Public Property DMGstoreid() As Long
        Get
            Return mDMGstoreid
        End Get

        Set(ByVal value As Long)
            mDMGstoreid = value
        End Set
    End Property
    Public Property DMGloek() As String
        Get
            Return mDMGloek
        End Get

        Set(ByVal value As String)
            mDMGloek = value
        End Set
    End Property
    Public Property DMGaeda() As Date
        Get
            Return mDMGaeda
        End Get

        Set(ByVal value As Date)
            mDMGaeda = value
        End Set
    End Property
    Public Property DMGaeuser() As String
        Get
            Return mDMGaeuser
        End Get

        Set(ByVal value As String)
            mDMGaeuser = value
        End Set
    End Property
    Public Property DMGerda() As Date
        Get
            Return mDMGerda
        End Get

        Set(ByVal value As Date)
            mDMGerda = value
        End Set
    End Property
    Public Property DMGeruser() As String
        Get
            Return mDMGeruser
        End Get

        Set(ByVal value As String)
            mDMGeruser = value
        End Set
    End Property

    ''' <summary>
    ''' Plain in-memory properties with no column behind them.
    ''' </summary>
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

    Public Property _STfilename As String
        Get
            Return m_STfilename
        End Get
        Set(value As String)
            m_STfilename = value
        End Set
    End Property

#End Region

End Class
