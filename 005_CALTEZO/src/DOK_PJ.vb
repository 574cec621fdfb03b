' Stores, changes, deletes and reads rows of the DOK_PJ table, each linking a project number to a
' document store id, over the shared OleDb connection gCnn. Insert, Update and Delete build an SQL
' statement from a late-bound object and hand it to OleCommand, returning True only when that
' helper reports success. Read fills a new DOK_PJ from the first matching row. Update first
' reloads the stored row through Read and lets CheckAEDA compare change times before anything is
' written. Each of the four database methods catches runtime errors with On Error, shows a message
' box and returns False or Nothing instead of raising.
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
'------------------------------------------------------------------------------------------------
' DOK_PJ Class
'------------------------------------------------------------------------------------------------
''' <summary>
''' Holds one link between a project and a stored document. The methods here only read and write the
''' DPJ fields. The _ST and _PJ fields are never touched by them and carry document and project
''' details for display.
''' </summary>
Public Class DOK_PJ

    ''' <summary>
    ''' The project number and store id together are the key by which Delete, Update and Read find a
    ''' row.
    ''' </summary>
    Private mDPJprojektnr As Int64
    Private mDPJstoreid As Int64
    Private mDPJloek As String
    Private mDPJaeda As Date
    Private mDPJaeuser As String
    Private mDPJerda As Date
    Private mDPJeruser As String
    Private m_STtitel As String
    Private m_STflrid As Int64
    Private m_STdescription As String
    Private m_STdatum As Date
    Private m_STfileorig As String
    Private m_STfilename As String
    Private m_STfilesize As Int64
    Private m_STfiletype As String
    Private m_SThash As String
    Private m_STrevision As Int64
    Private m_STcheckout As Boolean
    Private m_STstoremode As String
    Private m_STklasse As String
    Private m_STinaktiv As Boolean
    Private m_STweb As Boolean
    Private m_STcloud As Boolean
    Private m_STfreidat As Date
    Private m_STfreiusr As String
    Private m_STnext As Int64
    Private m_STprev As Int64
    Private m_PJname As String
    Private m_PJkurzzeichen As String

    ''' <summary>
    ''' The argument is typed Object, so both key properties are resolved at run time; an object
    ''' without them raises an error that the handler reports. Both Int64 key values are written
    ''' straight into the statement text. The result stays at its default False unless the statement
    ''' runs through.
    ''' </summary>
    Public Function Delete_DOK_PJ(ByVal mDOK_PJ As Object) As Boolean
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        '--- Beschreibung: Löschen Satz in DOK_PJ
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        Dim mSelect As String
        Dim mCmd As OleDbCommand

        On Error GoTo Err_Handler
        mSelect = "DELETE FROM DOK_PJ WHERE DPJprojektnr = " & mDOK_PJ.DPJprojektnr & " AND DPJstoreid = " & mDOK_PJ.DPJstoreid

        mCmd = New OleDbCommand(mSelect, gCnn)
        '---Satz löschen
        If Not OleCommand(mCmd, "DOK_PJ") Then
            Exit Function
        End If

        Delete_DOK_PJ = True
        Exit Function

Err_Handler:
        ' The result was never set on this path, so False is returned after the message.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_DOK_PJ")
        Exit Function

    End Function
    ''' <summary>
    ''' Writes the caller's key, deletion flag and creation fields back, but only after the stored
    ''' row has passed the change-time check below.
    ''' </summary>
    Public Function Update_DOK_PJ(ByVal mDOK_PJ As Object) As Boolean
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        '--- Beschreibung: Ändern Satz in DOK_PJ
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        Dim mCmd As OleDbCommand
        Dim mSelect As String
        Dim mDOKx As New DOK_PJ

        On Error GoTo Err_Handler

        ' If no row matches, Read_DOK_PJ returns Nothing and the field access on the next line
        ' raises an error, so the handler reports it and the function returns False.
        mDOKx = mDOKx.Read_DOK_PJ(mDOK_PJ.DPJprojektnr, mDOK_PJ.DPJstoreid)

        ' Compares the change time now stored in the database with the one the caller's object
        ' carries; on False nothing is written and False is returned.
        If Not CheckAEDA(mDOKx.mDPJaeda, mDOK_PJ.DPJaeda) Then
            Exit Function
        End If


        '--- Loeschkennzeichen updaten
        If Not mDOK_PJ.DPJloek = "*" Then
            ' "*" is kept and any other value, including Nothing or "", becomes a single space, so
            ' the column only ever receives one of these two values from here.
            mDOK_PJ.DPJloek = " "
        End If

        '---SQL-Statement erzeugen
        mSelect = "UPDATE DOK_PJ set DPJprojektnr = ?, " _
                & "DPJstoreid = ?, " _
                & "DPJloek = ?, " _
                & "DPJaeda = ?, " _
                & "DPJaeuser = ?, " _
                & "DPJerda = ?, " _
                & "DPJeruser = ? " _
                & " WHERE DPJprojektnr = ?" _
                & " AND DPJstoreid = ?"

        ' OleDb binds the ? marks by position, not by the names given, so the AddWithValue calls
        ' must stay in exactly the order of the ? marks in the statement.
        mCmd = New OleDbCommand(mSelect, gCnn)
        mCmd.Parameters.AddWithValue("@DPJprojektnr", ParamText(mDOK_PJ.DPJprojektnr))
        mCmd.Parameters.AddWithValue("@DPJstoreid", ParamText(mDOK_PJ.DPJstoreid))
        mCmd.Parameters.AddWithValue("@DPJloek", ParamText(mDOK_PJ.DPJloek))
        ' The change stamp is always set to the current time and Windows user, whatever the
        ' caller's object holds.
        mCmd.Parameters.AddWithValue("@DPJaeda", ParamText(Now))
        mCmd.Parameters.AddWithValue("@DPJaeuser", ParamText(gWinUser))
        ' The creation stamp is copied unchanged from the caller's object, so it is kept only if
        ' that object still carries the values from a prior read.
        mCmd.Parameters.AddWithValue("@DPJerda", ParamText(mDOK_PJ.DPJerda))
        mCmd.Parameters.AddWithValue("@DPJeruser", ParamText(mDOK_PJ.DPJeruser))
        ' The WHERE values are the same key values used in SET, so this method cannot move a link
        ' to another key: for project 12 and store id 7 it sets DPJprojektnr = 12 where
        ' DPJprojektnr = 12 and DPJstoreid = 7.
        mCmd.Parameters.AddWithValue("@WhereProjektnr", ParamText(mDOK_PJ.DPJprojektnr))
        mCmd.Parameters.AddWithValue("@WhereStoreid", ParamText(mDOK_PJ.DPJstoreid))
        '---Satz ändern
        If Not OleCommand(mCmd, "DOK_PJ") Then
            Exit Function
        End If

        Update_DOK_PJ = True
        Exit Function

Err_Handler:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update DOK_PJ")
        Exit Function
    End Function
    ''' <summary>
    ''' Only the key and the deletion flag are taken from the object; any time stamps or users it
    ''' carries are ignored.
    ''' </summary>
    Public Function Insert_DOK_PJ(ByVal nDOK_PJ As Object) As Boolean
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        '--- Beschreibung: Satz in DOK_PJ statt Locl erstellen
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-

        Dim mSelect As String
        Dim mCmd As OleDbCommand

        On Error GoTo Err_Handler

        '--- Loeschkennzeichen updaten
        If Not nDOK_PJ.DPJloek = "*" Then
            nDOK_PJ.DPJloek = " "
        End If

        '---SQL-Statement erzeugen
        mSelect = "INSERT INTO DOK_PJ " _
                & "(DPJprojektnr, DPJstoreid, DPJloek, " _
                & "DPJaeda, DPJaeuser, " _
                & "DPJerda, DPJeruser) " _
                & "VALUES (?, ?, ?, ?, ?, ?, ?)"

        mCmd = New OleDbCommand(mSelect, gCnn)
        mCmd.Parameters.AddWithValue("@DPJprojektnr", ParamText(nDOK_PJ.DPJprojektnr))
        mCmd.Parameters.AddWithValue("@DPJstoreid", ParamText(nDOK_PJ.DPJstoreid))
        mCmd.Parameters.AddWithValue("@DPJloek", ParamText(nDOK_PJ.DPJloek))
        mCmd.Parameters.AddWithValue("@DPJaeda", ParamText(Now))
        mCmd.Parameters.AddWithValue("@DPJaeuser", ParamText(gWinUser))
        ' On a new row the creation stamp equals the change stamp: both are the current time and
        ' Windows user.
        mCmd.Parameters.AddWithValue("@DPJerda", ParamText(Now))
        mCmd.Parameters.AddWithValue("@DPJeruser", ParamText(gWinUser))
        '---Satz erzeugen
        If Not OleCommand(mCmd, "DOK_PJ") Then
            Exit Function
        End If

        Insert_DOK_PJ = True
        Exit Function

Err_Handler:
        ' Error number 5 is reported as an already existing key, going by the message text; any
        ' other error shows its number and description. Both paths return False.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert DOK_PJ")
            Exit Function
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert DOK_PJ")
        Exit Function

    End Function
    ''' <summary>
    ''' Returns a new DOK_PJ holding only the DPJ fields of the found row, or Nothing when no row
    ''' matches or an error occurs.
    ''' </summary>
    Public Function Read_DOK_PJ(ByVal nDPJprojektnr As Int64, ByVal nDPJstoreid As Int64) As DOK_PJ
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-
        '--- Beschreibung: Lesen Satz aus DOK_PJ
        '---•''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''-

        Dim mCmd As OleDbCommand
        Dim mRdr As OleDbDataReader
        Dim mSelect As String
        Dim mDOK_PJ As New DOK_PJ

        On Error GoTo Err_Handler

        ' A project number of -1 searches by store id alone, so Read_DOK_PJ(-1, 42) returns a link
        ' of store id 42 to any project; with no ORDER BY the statement does not fix which one
        ' comes first.
        If nDPJprojektnr <> -1 Then
            mSelect = "SELECT * FROM DOK_PJ WHERE DPJprojektnr = " & nDPJprojektnr & " AND DPJstoreid = " & nDPJstoreid
        Else
            mSelect = "SELECT * FROM DOK_PJ WHERE DPJstoreid = " & nDPJstoreid
        End If
        mCmd = New OleDbCommand(mSelect, gCnn)
        mRdr = mCmd.ExecuteReader

        ' Read is called once, so at most the first matching row is used and further matches are
        ' ignored.
        mRdr.Read()

        If mRdr.HasRows Then
            ' CheckDBNull takes the database value together with a type hint; the _ST and _PJ
            ' fields of the new object stay at their defaults.
            mDOK_PJ.DPJprojektnr = CheckDBNull(mRdr.Item("DPJprojektnr"), enumObjectType.TypeInt64)
            mDOK_PJ.DPJstoreid = CheckDBNull(mRdr.Item("DPJstoreid"), enumObjectType.TypeInt64)
            mDOK_PJ.DPJloek = CheckDBNull(mRdr.Item("DPJloek"), enumObjectType.TypeString)
            mDOK_PJ.DPJaeda = CheckDBNull(mRdr.Item("DPJaeda"), enumObjectType.TypeDate)
            mDOK_PJ.DPJaeuser = CheckDBNull(mRdr.Item("DPJaeuser"), enumObjectType.TypeString)
            mDOK_PJ.DPJerda = CheckDBNull(mRdr.Item("DPJerda"), enumObjectType.TypeDate)
            mDOK_PJ.DPJeruser = CheckDBNull(mRdr.Item("DPJeruser"), enumObjectType.TypeString)
        Else
            ' Callers must test for Nothing before using the result; Update relies on this to
            ' detect a missing row.
            mDOK_PJ = Nothing
        End If
        mRdr.Close()

        Return mDOK_PJ

Err_Handler:
        ' An error also yields Nothing, so callers cannot tell a failed read from a missing row.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_DOK_PJ")
        Return Nothing

    End Function

    ''' <summary>
    ''' Concatenating with "" turns any value into its string form and Nothing into "", so every
    ''' parameter of Insert and Update reaches the provider as text, for example the Int64 12 as
    ''' "12", leaving conversion to the column type to the provider.
    ''' </summary>
    Private Shared Function ParamText(ByVal value As Object) As String
        '--- Wert als Text, wie er in das SQL-Statement eingesetzt wurde
        Return "" & value
    End Function

    '--- Properties -------------------
    Public Property DPJprojektnr() As Int64
        Get
            Return mDPJprojektnr
        End Get
        Set(ByVal value As Int64)
            mDPJprojektnr = value
        End Set
    End Property
    Public Property DPJstoreid() As Int64
        Get
            Return mDPJstoreid
        End Get
        Set(ByVal value As Int64)
            mDPJstoreid = value
        End Set
    End Property

    ''' <summary>
    ''' After Insert or Update this holds either "*" or a single space.
    ''' </summary>
    Public Property DPJloek() As String
        Get
            Return mDPJloek
        End Get
        Set(ByVal value As String)
            mDPJloek = value
        End Set
    End Property
    ''' <summary>
    ''' This is the value Update hands to CheckAEDA, so it should be kept as it came from
    ''' Read_DOK_PJ.
    ''' </summary>
    Public Property DPJaeda() As Date
        Get
            Return mDPJaeda
        End Get
        Set(ByVal value As Date)
            mDPJaeda = value
        End Set
    End Property
    Public Property DPJaeuser() As String
        Get
            Return mDPJaeuser
        End Get
        Set(ByVal value As String)
            mDPJaeuser = value
        End Set
    End Property
    Public Property DPJerda() As Date
        Get
            Return mDPJerda
        End Get
        Set(ByVal value As Date)
            mDPJerda = value
        End Set
    End Property
    Public Property DPJeruser() As String
        Get
            Return mDPJeruser
        End Get
        Set(ByVal value As String)
            mDPJeruser = value
        End Set
    End Property

    Public Property _STtitel() As String
        Get
            Return m_STtitel
        End Get
        Set(value As String)
            m_STtitel = value
        End Set
    End Property

    Public Property _STflrid() As Int64
        Get
            Return m_STflrid
        End Get
        Set(value As Int64)
            m_STflrid = value
        End Set
    End Property

    Public Property _STdescription() As String
        Get
            Return m_STdescription
        End Get
        Set(value As String)
            m_STdescription = value
        End Set
    End Property

    Public Property _STdatum() As Date
        Get
            Return m_STdatum
        End Get
        Set(value As Date)
            m_STdatum = value
        End Set
    End Property

    Public Property _STfileorig() As String
        Get
            Return m_STfileorig
        End Get
        Set(value As String)
            m_STfileorig = value
        End Set
    End Property

    Public Property _STfilename() As String
        Get
            Return m_STfilename
        End Get
        Set(value As String)
            m_STfilename = value
        End Set
    End Property

    Public Property _STfilesize() As Int64
        Get
            Return m_STfilesize
        End Get
        Set(value As Int64)
            m_STfilesize = value
        End Set
    End Property

    Public Property _STfiletype() As String
        Get
            Return m_STfiletype
        End Get
        Set(value As String)
            m_STfiletype = value
        End Set
    End Property

    Public Property _SThash() As String
        Get
            Return m_SThash
        End Get
        Set(value As String)
            m_SThash = value
        End Set
    End Property

    Public Property _STrevision() As Int64
        Get
            Return m_STrevision
        End Get
        Set(value As Int64)
            m_STrevision = value
        End Set
    End Property

    ''' <summary>
    ''' The Integer property sits over a Boolean field, so Visual Basic converts on each access:
    ''' setting 0 stores False and any other number True, and reading back gives 0 or -1.
    ''' </summary>
    Public Property _STcheckout() As Integer
        Get
            Return m_STcheckout
        End Get
        Set(value As Integer)
            m_STcheckout = value
        End Set
    End Property

    Public Property _STstoremode() As String
        Get
            Return m_STstoremode
        End Get
        Set(value As String)
            m_STstoremode = value
        End Set
    End Property

    Public Property _STklasse() As String
        Get
            Return m_STklasse
        End Get
        Set(value As String)
            m_STklasse = value
        End Set
    End Property

    ''' <summary>
    ''' Same Integer-to-Boolean conversion as _STcheckout, so any nonzero value reads back as -1.
    ''' </summary>
    Public Property _STinaktiv() As Integer
        Get
            Return m_STinaktiv
        End Get
        Set(value As Integer)
            m_STinaktiv = value
        End Set
    End Property

    Public Property _STweb() As Integer
        Get
            Return m_STweb
        End Get
        Set(value As Integer)
            m_STweb = value
        End Set
    End Property

    Public Property _STcloud() As Integer
        Get
            Return m_STcloud
        End Get
        Set(value As Integer)
            m_STcloud = value
        End Set
    End Property

    Public Property _STfreidat() As Date
        Get
            Return m_STfreidat
        End Get
        Set(value As Date)
            m_STfreidat = value
        End Set
    End Property

    Public Property _STfreiusr() As String
        Get
            Return m_STfreiusr
        End Get
        Set(value As String)
            m_STfreiusr = value
        End Set
    End Property

    Public Property _STnext() As Int64
        Get
            Return m_STnext
        End Get
        Set(value As Int64)
            m_STnext = value
        End Set
    End Property

    Public Property _STprev() As Int64
        Get
            Return m_STprev
        End Get
        Set(value As Int64)
            m_STprev = value
        End Set
    End Property

    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(value As String)
            m_PJname = value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(value As String)
            m_PJkurzzeichen = value
        End Set
    End Property

End Class
