Option Strict Off
Option Explicit On 

Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds one row of the CLOUD table plus join columns that only CLOUDListe fills, and offers
''' insert, single-row read and a done-flag update against the shared connection gCnn; each method
''' reports a trapped error by message box instead of throwing.
''' </summary>
Public Class CLOUD

#Region " Eigenschaften "

    Private mCLDid As Long
    Private mCLDprojektnr As Long
    Private mCLDstoreid As Long
    Private mCLDtext As String
    Private mCLDuser As String
    ''' <summary>
    ''' Left at the Date default when never assigned, and Insert writes whatever value it holds.
    ''' </summary>
    Private mCLDdate As Date
    Private mCLDstatus As String
    ''' <summary>
    ''' Kept as text; Load_CLOUD_Projekte treats an empty string as an open entry.
    ''' </summary>
    Private mCLDdone As String

    Public Property CLDid() As Long
        Get
            Return mCLDid
        End Get
        Set(ByVal Value As Long)
            mCLDid = Value
        End Set
    End Property

    Public Property CLDprojektnr() As Long
        Get
            Return mCLDprojektnr
        End Get
        Set(ByVal Value As Long)
            mCLDprojektnr = Value
        End Set
    End Property

    Public Property CLDstoreid() As Long
        Get
            Return mCLDstoreid
        End Get
        Set(ByVal Value As Long)
            mCLDstoreid = Value
        End Set
    End Property

    Public Property CLDtext() As String
        Get
            Return mCLDtext
        End Get
        Set(ByVal Value As String)
            mCLDtext = Value
        End Set
    End Property

    Public Property CLDuser() As String
        Get
            Return mCLDuser
        End Get
        Set(ByVal Value As String)
            mCLDuser = Value
        End Set
    End Property

    Public Property CLDdate() As Date
        Get
            Return mCLDdate
        End Get
        Set(ByVal Value As Date)
            mCLDdate = Value
        End Set
    End Property

    Public Property CLDstatus() As String
        Get
            Return mCLDstatus
        End Get
        Set(ByVal Value As String)
            mCLDstatus = Value
        End Set
    End Property

    Public Property CLDdone() As String
        Get
            Return mCLDdone
        End Get
        Set(ByVal Value As String)
            mCLDdone = Value
        End Set
    End Property

    ' Zusatzfelder aus JOIN-Abfragen
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by CLOUDListe.Load_CLOUD_Liste from the PROJEKT join; Insert and Read_CLOUD
    ''' neither read nor set these join fields.
    ''' </summary>
    Private m_PJname As String

    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    Private m_PJkurzzeichen As String

    Public Property _PJdircloud() As String
        Get
            Return m_PJdircloud
        End Get
        Set(ByVal Value As String)
            m_PJdircloud = Value
        End Set
    End Property
    Private m_PJdircloud As String

    Public Property _STklasse() As String
        Get
            Return m_STklasse
        End Get
        Set(ByVal Value As String)
            m_STklasse = Value
        End Set
    End Property
    ''' <summary>
    ''' Comes from the SYSTORE row matched through CLDstoreid, and stays empty when no store
    ''' matches.
    ''' </summary>
    Private m_STklasse As String

    Public Property _STtitel() As String
        Get
            Return m_STtitel
        End Get
        Set(ByVal Value As String)
            m_STtitel = Value
        End Set
    End Property
    Private m_STtitel As String

#End Region
#Region " Methoden "

    ''' <summary>
    ''' Writes back only CLDdone for the row whose CLDid matches, and every other column of the
    ''' passed object is ignored. Returns True when OleCommand succeeds; when it reports failure, or
    ''' after the message box for a trapped error, the result is never assigned and the caller gets
    ''' False.
    ''' </summary>
    Public Function Update_CLOUD(ByVal mCLOUD As CLOUD) As Boolean

        Dim mCmd As OleDb.OleDbCommand
        Dim strSQL As String
        Dim sCLOUD_OLD As New CLOUD

        On Error GoTo L0

        Replace_Az(mCLOUD)

        ' CLDid is numeric and concatenated directly, so only the string value goes through a
        ' parameter.
        strSQL = "UPDATE CLOUD set " &
            "CLDdone = ?" &
            "  WHERE CLDid = " & mCLOUD.CLDid

        mCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' A Nothing CLDdone is stored as an empty string, which is the value Load_CLOUD_Projekte
        ' filters on.
        mCmd.Parameters.Add("@CLDdone", OleDb.OleDbType.VarWChar).Value = If(mCLOUD.CLDdone, "")

        If OleCommand(mCmd, "CLOUD") = False Then
            Exit Function
        End If

        Return True

        Exit Function

L0:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update CLOUD")

    End Function

    ''' <summary>
    ''' Inserts all eight columns and takes CLDid from the object, so no key is generated here.
    ''' Returns True on success. A duplicate key, recognised by DupKeyError from the error text,
    ''' gets its own message and any other error a generic one; both paths return False.
    ''' </summary>
    Public Function Insert_CLOUD(ByVal mCLOUD As CLOUD) As Boolean

        Dim mCmd As OleDb.OleDbCommand
        Dim strSQL As String

        On Error GoTo L0

        ' Turns double quotes in CLDtext into single quotes on the caller's own object, so the
        ' caller sees the changed text afterwards.
        Replace_Az(mCLOUD)

        ' The ids and the date are embedded as literals wrapped in gAZ, while the four string
        ' columns use ? placeholders.
        strSQL = "INSERT INTO CLOUD " &
            "(CLDid, CLDprojektnr, CLDstoreid, CLDtext, CLDuser, CLDdate, CLDstatus, CLDdone) " &
            "VALUES " &
            "(" & gAZ & mCLOUD.CLDid & gAZ & ", " &
            "" & gAZ & mCLOUD.CLDprojektnr & gAZ & ", " &
            "" & gAZ & mCLOUD.CLDstoreid & gAZ & ", " &
            "?, " &
            "?, " &
            "" & gAZ & mCLOUD.CLDdate & gAZ & ", " &
            "?, " &
            "?)"

        mCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds ? placeholders by position, not by name, so these Add calls must stay in the
        ' VALUES order text, user, status, done. Nothing values become empty strings.
        mCmd.Parameters.Add("@CLDtext", OleDb.OleDbType.LongVarWChar).Value = If(mCLOUD.CLDtext, "")
        mCmd.Parameters.Add("@CLDuser", OleDb.OleDbType.VarWChar).Value = If(mCLOUD.CLDuser, "")
        mCmd.Parameters.Add("@CLDstatus", OleDb.OleDbType.VarWChar).Value = If(mCLOUD.CLDstatus, "")
        mCmd.Parameters.Add("@CLDdone", OleDb.OleDbType.VarWChar).Value = If(mCLOUD.CLDdone, "")

        If OleCommand(mCmd, "CLOUD") = False Then
            Exit Function
        End If

        Return True

        Exit Function

L0:
        If DupKeyError(Err().Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert CLOUD")
            Exit Function
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, MsgBoxStyle.Critical, "Fehler in Insert CLOUD")
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Finds a row by store id and by CLDdone compared as text with the number turned into a
    ''' string, so nCLDdone = 0 compares against '0'. Returns Nothing when no row matches or an
    ''' error was trapped.
    ''' </summary>
    Public Function Read_CLOUD(ByVal nCLDstoreid As Long, ByVal nCLDdone As Long) As CLOUD

        Dim mCmd As OleDb.OleDbCommand
        Dim mDR As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim mCLOUD As New CLOUD

        On Error GoTo L0

        strSQL = "SELECT * FROM CLOUD " &
            " WHERE CLDstoreid = " & nCLDstoreid &
            " AND CLDdone = '" & nCLDdone & "'"

        mCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        mDR = mCmd.ExecuteReader()
        ' Only one Read is done, so with several matching rows only the first is used; HasRows
        ' then tells whether the query found anything.
        mDR.Read()

        If mDR.HasRows Then

            mCLOUD.CLDid = CheckDBNull(mDR.Item("CLDid"), enumObjectType.TypeLong)
            mCLOUD.CLDprojektnr = CheckDBNull(mDR.Item("CLDprojektnr"), enumObjectType.TypeLong)
            mCLOUD.CLDstoreid = CheckDBNull(mDR.Item("CLDstoreid"), enumObjectType.TypeLong)
            mCLOUD.CLDtext = CheckDBNull(mDR.Item("CLDtext"), enumObjectType.TypeString)
            mCLOUD.CLDuser = CheckDBNull(mDR.Item("CLDuser"), enumObjectType.TypeString)
            mCLOUD.CLDdate = CheckDBNull(mDR.Item("CLDdate"), enumObjectType.TypeDate)
            mCLOUD.CLDstatus = CheckDBNull(mDR.Item("CLDstatus"), enumObjectType.TypeString)
            mCLOUD.CLDdone = CheckDBNull(mDR.Item("CLDdone"), enumObjectType.TypeString)

        Else

            ' Replaces the fresh object so callers can test the result for Nothing.
            mCLOUD = Nothing

        End If

        mDR.Close()

        Return mCLOUD

        Exit Function

L0:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Read_CLOUD")

    End Function

    ''' <summary>
    ''' Declared with Object and relying on late binding under Option Strict Off; it changes and
    ''' returns the same instance it was given.
    ''' </summary>
    Private Function Replace_Az(ByVal mCLOUD As Object) As CLOUD

        ' Example: He said "ok" becomes He said 'ok'.
        mCLOUD.CLDtext = Replace(mCLOUD.CLDtext, """", "'")

        Return mCLOUD

    End Function

#End Region

End Class
