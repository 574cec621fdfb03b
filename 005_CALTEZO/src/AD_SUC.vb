' Keeps the fields of one address record in memory and maintains rows of the AD_SUC table, each
' pairing a user string (ADSbenutzer) with a number (ADSadnr). The four database methods build
' OleDb commands on the shared connection gCnn, pass them to OleCommand and report the outcome as
' a Boolean. They read the AD_SUC object or string passed to them, not the instance they are
' called on. Rows can exist under a user name and under the same name with "+" appended:
' Update_AD_SUC turns a "+" row of gWinUser into a plain one, and Delete_AD_SUC removes both
' forms. Errors raised while running go to an On Error handler that shows a message box and
' returns False, except that Insert_AD_SUC counts a duplicate key as success.
Imports System.Data.OleDb
Imports GCON

Public Class AD_SUC

    ''' <summary>
    ''' Together with mADSadnr this is the key pair matched and written in the AD_SUC table; all
    ''' other fields are only carried through properties and never reach the database in this class.
    ''' </summary>
    Private mADSbenutzer As String
    Private mADSadnr As Long
    Private mADadnr As Long
    Private mADadtype As String
    Private mADanrede As String
    Private mADtitel As String
    Private mADznf1 As String
    Private mADvnf2 As String
    Private mADsube As String
    Private mADstrasse As String
    Private mADstrobjekt As String
    Private mADland As String
    Private mADplz As String
    Private mADort As String
    Private mADzuskennz As String
    ''' <summary>
    ''' Stored as Boolean but exposed through ADnomail as an Integer.
    ''' </summary>
    Private mADnomail As Boolean
    Private mADledname As String
    Private mADberuf As String
    Private mADtelp As String
    Private mADfaxp As String
    Private mADtelf As String
    Private mADfaxf As String
    Private mADsipnr As String
    Private mADmobil1 As String
    Private mADmobil2 As String
    Private mADgebdatum As Date
    Private mADfamstand As String
    Private mADstaatsb As String
    Private mADemail As String
    Private mADinternet As String
    Private mADfadnr As Long
    Private mADbemerkung As String
    Private mADfoto As Long
    Private mADbankblz As String
    Private mADbank As String
    Private mADbankbic As String
    Private mADbankkonto As String
    Private mADbankiban As String
    Private mADfinummer As String
    Private mADuid As String
    Private mADquelle As String
    Private mADfunktion As String
    Private mADxid As String
    Private mADxname As String
    Private mADolkentryid As String
    Private mADloek As String
    Private mADaeda As Date
    Private mADaeuser As String
    Private mADerda As Date
    Private mADeruser As String
    Private mADzustaendig As String
    ''' <summary>
    ''' A second set of nine values behind underscore-prefixed properties; they are stored apart
    ''' from the fields with the same suffix above, so setting one never changes the other.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADtelf As String
    Private m_ADfaxf As String
    Private m_ADmobil2 As String
    Private m_ADemail As String
    Private m_ADstrasse As String
    Private m_ADland As String
    Private m_ADplz As String
    Private m_ADort As String

    ''' <summary>
    ''' Removes the user's AD_SUC rows in two steps: first rows whose ADSbenutzer equals mBenutzer,
    ''' then rows whose ADSbenutzer equals mBenutzer with "+" appended. For example, "u1" deletes
    ''' rows of "u1" and then rows of "u1+". If OleCommand reports failure on the first delete, the
    ''' second is not tried and the "u1+" rows stay.
    ''' </summary>
    Public Function Delete_AD_SUC(mBenutzer As String) As Boolean

        ' Any runtime error jumps to Err_her, which shows the error number and description and
        ' returns False.
        On Error GoTo Err_her

        Dim myADOcmd As OleDbCommand
        Dim mSQL As String


        ' OleDb binds ? placeholders by position, so the name given to AddWithValue is only a
        ' label.
        mSQL = "DELETE FROM AD_SUC WHERE ADSbenutzer = ?"
        myADOcmd = New OleDbCommand(mSQL, gCnn)
        ' A Nothing user becomes an empty string, which then matches only rows with an empty
        ' ADSbenutzer.
        myADOcmd.Parameters.AddWithValue("@ADSbenutzer", If(mBenutzer, String.Empty))
        If Not OleCommand(myADOcmd, "AD_SUC") Then
            Return False
        End If
        ' Same SQL text as the first delete; only the bound value differs.
        mSQL = "DELETE FROM AD_SUC WHERE ADSbenutzer = ?"
        myADOcmd = New OleDbCommand(mSQL, gCnn)
        ' VB concatenation treats Nothing as empty, so a Nothing user here matches rows whose
        ' ADSbenutzer is just "+".
        myADOcmd.Parameters.AddWithValue("@ADSbenutzer", mBenutzer & "+")
        If Not OleCommand(myADOcmd, "AD_SUC") Then
            Return False
        End If

        Return True

Err_her:
        ' Reached only when an error is raised; a False from OleCommand returns earlier without
        ' this message.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_AD_SUC")
        Return False
    End Function
    ''' <summary>
    ''' Deletes only the row that matches both the user and the number of the passed AD_SUC.
    ''' </summary>
    Public Function Delete_AD_SUC_Single(mAD_SUC As AD_SUC) As Boolean

        On Error GoTo Err_her

        Dim myADOcmd As OleDbCommand
        Dim mSQL As String


        ' ADSadnr is a Long, so it goes into the SQL text as plain digits; for example, 42 gives
        ' "... AND ADSadnr = 42". Only the user string is bound as a parameter.
        mSQL = "DELETE FROM AD_SUC WHERE ADSbenutzer = ? AND ADSadnr = " & mAD_SUC.ADSadnr
        myADOcmd = New OleDbCommand(mSQL, gCnn)
        myADOcmd.Parameters.AddWithValue("@ADSbenutzer", If(mAD_SUC.ADSbenutzer, String.Empty))
        If Not OleCommand(myADOcmd, "AD_SUC") Then
            Return False
        End If

        Return True

Err_her:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_AD_SUC")
        Return False
    End Function
    ''' <summary>
    ''' Adds a row pairing the passed object's ADSbenutzer and ADSadnr. A duplicate key error counts
    ''' as success, so inserting a pair that already exists returns True and leaves the table as it
    ''' was.
    ''' </summary>
    Public Function Insert_AD_SUC(mAD_SUC As AD_SUC) As Boolean

        ' This handler is Err_Dupkey rather than Err_her because it has to separate duplicate keys
        ' from other errors.
        On Error GoTo Err_Dupkey

        Dim myADOcmd As OleDbCommand
        Dim mSQL As String

        ' The number is placed in the SQL text between two copies of gAZ, while the user is bound
        ' to the single ? placeholder.
        mSQL = "INSERT INTO AD_SUC " & _
                    "(ADSbenutzer, ADSadnr) VALUES (" & _
                    "?, " & _
                    gAZ & mAD_SUC.ADSadnr & gAZ & ")"
        myADOcmd = New OleDbCommand(mSQL, gCnn)
        myADOcmd.Parameters.AddWithValue("@ADSbenutzer", If(mAD_SUC.ADSbenutzer, String.Empty))
        ' A False from OleCommand without a raised error returns False here and never reaches the
        ' duplicate check.
        If Not OleCommand(myADOcmd, "AD_SUC") Then
            Return False
        End If

        Return True
Err_Dupkey:
        ' DupKeyError decides from the error description alone; when it returns True, no message
        ' is shown.
        If DupKeyError(Err.Description) Then
            Return True
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert AD_SUC")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Renames the row whose ADSbenutzer is gWinUser with "+" appended, and whose ADSadnr equals
    ''' the passed object's number, to plain gWinUser. Only ADSadnr is taken from the argument; its
    ''' ADSbenutzer is not read. With gWinUser "u1" and ADSadnr 7, the row ("u1+", 7) becomes ("u1",
    ''' 7).
    ''' </summary>
    Public Function Update_AD_SUC(mAD_SUC As AD_SUC) As Boolean


        On Error GoTo Err_her

        Dim myADOcmd As OleDbCommand
        Dim mSQL As String


        mSQL = "UPDATE AD_SUC SET " & _
        "ADSbenutzer = ? " & _
         "where ADSbenutzer = ? and " & _
         "ADSadnr = " & mAD_SUC.ADSadnr

        myADOcmd = New OleDbCommand(mSQL, gCnn)
        ' Parameters must be added in the order of the ? marks: the new value for SET first, the
        ' old value for WHERE second. Swapping them would turn plain rows into "+" rows instead.
        myADOcmd.Parameters.AddWithValue("@ADSbenutzerNeu", If(gWinUser, String.Empty))
        myADOcmd.Parameters.AddWithValue("@ADSbenutzerAlt", gWinUser & "+")

        If Not OleCommand(myADOcmd, "AD_SUC") Then
            Return False
        End If

        Return True
Err_her:
        ' Any raised error, including one from the update itself, ends here with a message and
        ' False.
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert AD_SUC")
        Return False

    End Function

    ''' <summary>
    ''' User part of the AD_SUC key, read by Delete_AD_SUC_Single and Insert_AD_SUC from the object
    ''' they are given.
    ''' </summary>
    Public Property ADSbenutzer As String
        Get
            Return mADSbenutzer
        End Get
        Set(value As String)
            mADSbenutzer = value
        End Set
    End Property
    ''' <summary>
    ''' Number part of the key, written directly into the SQL text of the single delete, the insert
    ''' and the update.
    ''' </summary>
    Public Property ADSadnr As Long
        Get
            Return mADSadnr
        End Get
        Set(value As Long)
            mADSadnr = value
        End Set
    End Property
    ''' <summary>
    ''' Long properties such as this one hold 0 until set.
    ''' </summary>
    Public Property ADadnr As Long
        Get
            Return mADadnr
        End Get
        Set(value As Long)
            mADadnr = value
        End Set
    End Property
    ''' <summary>
    ''' String properties hold Nothing until set; of them, only ADSbenutzer is replaced by an empty
    ''' string before reaching the database.
    ''' </summary>
    Public Property ADadtype As String
        Get
            Return mADadtype
        End Get
        Set(value As String)
            mADadtype = value
        End Set
    End Property
    Public Property ADanrede As String
        Get
            Return mADanrede
        End Get
        Set(value As String)
            mADanrede = value
        End Set
    End Property
    Public Property ADtitel As String
        Get
            Return mADtitel
        End Get
        Set(value As String)
            mADtitel = value
        End Set
    End Property
    Public Property ADznf1 As String
        Get
            Return mADznf1
        End Get
        Set(value As String)
            mADznf1 = value
        End Set
    End Property
    Public Property ADvnf2 As String
        Get
            Return mADvnf2
        End Get
        Set(value As String)
            mADvnf2 = value
        End Set
    End Property
    Public Property ADsube As String
        Get
            Return mADsube
        End Get
        Set(value As String)
            mADsube = value
        End Set
    End Property
    Public Property ADstrasse As String
        Get
            Return mADstrasse
        End Get
        Set(value As String)
            mADstrasse = value
        End Set
    End Property
    Public Property ADstrobjekt As String
        Get
            Return mADstrobjekt
        End Get
        Set(value As String)
            mADstrobjekt = value
        End Set
    End Property

    Public Property ADland As String
        Get
            Return mADland
        End Get
        Set(value As String)
            mADland = value
        End Set
    End Property
    Public Property ADplz As String
        Get
            Return mADplz
        End Get
        Set(value As String)
            mADplz = value
        End Set
    End Property
    Public Property ADort As String
        Get
            Return mADort
        End Get
        Set(value As String)
            mADort = value
        End Set
    End Property
    Public Property ADzuskennz As String
        Get
            Return mADzuskennz
        End Get
        Set(value As String)
            mADzuskennz = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the Boolean field as an Integer: reading gives -1 for True and 0 for False, and
    ''' setting any nonzero value stores True. So writing 1 and reading it back yields -1.
    ''' </summary>
    Public Property ADnomail As Integer
        Get
            Return CInt(mADnomail)
        End Get
        Set(value As Integer)
            mADnomail = CBool(value)
        End Set
    End Property
    Public Property ADledname As String
        Get
            Return mADledname
        End Get
        Set(value As String)
            mADledname = value
        End Set
    End Property
    Public Property ADberuf As String
        Get
            Return mADberuf
        End Get
        Set(value As String)
            mADberuf = value
        End Set
    End Property
    Public Property ADtelp As String
        Get
            Return mADtelp
        End Get
        Set(value As String)
            mADtelp = value
        End Set
    End Property
    Public Property ADfaxp As String
        Get
            Return mADfaxp
        End Get
        Set(value As String)
            mADfaxp = value
        End Set
    End Property
    Public Property ADtelf As String
        Get
            Return mADtelf
        End Get
        Set(value As String)
            mADtelf = value
        End Set
    End Property
    Public Property ADfaxf As String
        Get
            Return mADfaxf
        End Get
        Set(value As String)
            mADfaxf = value
        End Set
    End Property
    Public Property ADsipnr As String
        Get
            Return mADsipnr
        End Get
        Set(value As String)
            mADsipnr = value
        End Set
    End Property
    Public Property ADmobil1 As String
        Get
            Return mADmobil1
        End Get
        Set(value As String)
            mADmobil1 = value
        End Set
    End Property
    Public Property ADmobil2 As String
        Get
            Return mADmobil2
        End Get
        Set(value As String)
            mADmobil2 = value
        End Set
    End Property
    ''' <summary>
    ''' Date fields keep the default Date value (1 January 0001) until set, since nothing here
    ''' initialises them.
    ''' </summary>
    Public Property ADgebdatum As Date
        Get
            Return mADgebdatum
        End Get
        Set(value As Date)
            mADgebdatum = value
        End Set
    End Property
    Public Property ADfamstand As String
        Get
            Return mADfamstand
        End Get
        Set(value As String)
            mADfamstand = value
        End Set
    End Property
    Public Property ADstaatsb As String
        Get
            Return mADstaatsb
        End Get
        Set(value As String)
            mADstaatsb = value
        End Set
    End Property
    Public Property ADemail As String
        Get
            Return mADemail
        End Get
        Set(value As String)
            mADemail = value
        End Set
    End Property
    Public Property ADinternet As String
        Get
            Return mADinternet
        End Get
        Set(value As String)
            mADinternet = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Long value with no check; nothing in this class relates it to ADadnr or ADSadnr.
    ''' </summary>
    Public Property ADfadnr As Long
        Get
            Return mADfadnr
        End Get
        Set(value As Long)
            mADfadnr = value
        End Set
    End Property
    Public Property ADbemerkung As String
        Get
            Return mADbemerkung
        End Get
        Set(value As String)
            mADbemerkung = value
        End Set
    End Property
    Public Property ADfoto As Long
        Get
            Return mADfoto
        End Get
        Set(value As Long)
            mADfoto = value
        End Set
    End Property
    Public Property ADbankblz As String
        Get
            Return mADbankblz
        End Get
        Set(value As String)
            mADbankblz = value
        End Set
    End Property
    Public Property ADbank As String
        Get
            Return mADbank
        End Get
        Set(value As String)
            mADbank = value
        End Set
    End Property
    Public Property ADbankbic As String
        Get
            Return mADbankbic
        End Get
        Set(value As String)
            mADbankbic = value
        End Set
    End Property
    Public Property ADbankkonto As String
        Get
            Return mADbankkonto
        End Get
        Set(value As String)
            mADbankkonto = value
        End Set
    End Property
    Public Property ADbankiban As String
        Get
            Return mADbankiban
        End Get
        Set(value As String)
            mADbankiban = value
        End Set
    End Property
    Public Property ADfinummer As String
        Get
            Return mADfinummer
        End Get
        Set(value As String)
            mADfinummer = value
        End Set
    End Property
    Public Property ADuid As String
        Get
            Return mADuid
        End Get
        Set(value As String)
            mADuid = value
        End Set
    End Property
    Public Property ADquelle As String
        Get
            Return mADquelle
        End Get
        Set(value As String)
            mADquelle = value
        End Set
    End Property
    Public Property ADfunktion As String
        Get
            Return mADfunktion
        End Get
        Set(value As String)
            mADfunktion = value
        End Set
    End Property
    Public Property ADxid As String
        Get
            Return mADxid
        End Get
        Set(value As String)
            mADxid = value
        End Set
    End Property
    Public Property ADxname As String
        Get
            Return mADxname
        End Get
        Set(value As String)
            mADxname = value
        End Set
    End Property
    Public Property ADolkentryid As String
        Get
            Return mADolkentryid
        End Get
        Set(value As String)
            mADolkentryid = value
        End Set
    End Property
    Public Property ADloek As String
        Get
            Return mADloek
        End Get
        Set(value As String)
            mADloek = value
        End Set
    End Property
    ''' <summary>
    ''' Like ADgebdatum, this and ADerda hold the default Date value until a caller sets them.
    ''' </summary>
    Public Property ADaeda As Date
        Get
            Return mADaeda
        End Get
        Set(value As Date)
            mADaeda = value
        End Set
    End Property
    Public Property ADaeuser As String
        Get
            Return mADaeuser
        End Get
        Set(value As String)
            mADaeuser = value
        End Set
    End Property
    Public Property ADerda As Date
        Get
            Return mADerda
        End Get
        Set(value As Date)
            mADerda = value
        End Set
    End Property
    Public Property ADeruser As String
        Get
            Return mADeruser
        End Get
        Set(value As String)
            mADeruser = value
        End Set
    End Property
    Public Property ADzustaendig As String
        Get
            Return mADzustaendig
        End Get
        Set(value As String)
            mADzustaendig = value
        End Set
    End Property


    ''' <summary>
    ''' Underscore-prefixed properties read and write the m_ fields and are independent of the
    ''' properties with the same name minus the underscore; nothing in this class copies between the
    ''' two sets.
    ''' </summary>
    Public Property _ADsube As String
        Get
            Return m_ADsube
        End Get
        Set(value As String)
            m_ADsube = value
        End Set
    End Property
    Public Property _ADtelf As String
        Get
            Return m_ADtelf
        End Get
        Set(value As String)
            m_ADtelf = value
        End Set
    End Property
    Public Property _ADfaxf As String
        Get
            Return m_ADfaxf
        End Get
        Set(value As String)
            m_ADfaxf = value
        End Set
    End Property
    Public Property _ADmobil2 As String
        Get
            Return m_ADmobil2
        End Get
        Set(value As String)
            m_ADmobil2 = value
        End Set
    End Property
    Public Property _ADemail As String
        Get
            Return m_ADemail
        End Get
        Set(value As String)
            m_ADemail = value
        End Set
    End Property
    Public Property _ADstrasse As String
        Get
            Return m_ADstrasse
        End Get
        Set(value As String)
            m_ADstrasse = value
        End Set
    End Property
    Public Property _ADland As String
        Get
            Return m_ADland
        End Get
        Set(value As String)
            m_ADland = value
        End Set
    End Property
    Public Property _ADplz As String
        Get
            Return m_ADplz
        End Get
        Set(value As String)
            m_ADplz = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the nine underscore properties; like the others, it is not used by any database
    ''' method here.
    ''' </summary>
    Public Property _ADort As String
        Get
            Return m_ADort
        End Get
        Set(value As String)
            m_ADort = value
        End Set
    End Property

End Class
