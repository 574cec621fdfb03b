' Holds a block of PROJEKT properties that are plain get/set wrappers over their own fields, plus
' shared lookup functions that each fetch one column of the PROJEKT row for a given project
' number. Each lookup returns early for project number 0 and builds an SQL string with the number
' concatenated in. It runs that string as an OleDbCommand on the shared connection
' GCON.syKonstanten.gCnn, takes the first row only, closes the reader and exits. GetF_PJname and
' GetF_PJkurzzeichen also filter through PROJEKT_USR by the current Windows user unless
' gUSR.USRbersystem is "2" or gProjektSicherheit is "0". gCnn must already be open when a lookup
' runs; otherwise ExecuteReader raises, and the error handler shows a message box and returns an
' empty or zero result.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports CALTEZO.A_BO
Imports GCON.syFunktionen

Partial Public Class PROJEKT
    'Termine
    'Proz Termine

    'Termine
    Public Property PJuegabe() As Date
        Get
            ' PJuegabe through PJuegabe5 each read and write only their own Date field, with no
            ' validation or defaulting. A field that was never set reads back as the Date type's
            ' default value.
            Return mPJuegabe
        End Get
        Set(ByVal value As Date)
            mPJuegabe = value
        End Set
    End Property
    Public Property PJuegabe2() As Date
        Get
            Return mPJuegabe2
        End Get
        Set(ByVal value As Date)
            mPJuegabe2 = value
        End Set
    End Property
    Public Property PJuegabe3() As Date
        Get
            Return mPJuegabe3
        End Get
        Set(ByVal value As Date)
            mPJuegabe3 = value
        End Set
    End Property
    Public Property PJuegabe4() As Date
        Get
            Return mPJuegabe4
        End Get
        Set(ByVal value As Date)
            mPJuegabe4 = value
        End Set
    End Property
    Public Property PJuegabe5() As Date
        Get
            Return mPJuegabe5
        End Get
        Set(ByVal value As Date)
            mPJuegabe5 = value
        End Set
    End Property
    'Proz Termine
    Public Property PJuegabeP() As Decimal
        Get
            ' PJuegabeP through PJuegabeP5 are Decimal pass-throughs to their own fields. Nothing
            ' here ties one of them to the date property with the same suffix or checks its range,
            ' so any Decimal, including a negative one or one above 100, is stored as given.
            Return mPJuegabeP
        End Get
        Set(ByVal value As Decimal)
            mPJuegabeP = value
        End Set
    End Property
    Public Property PJuegabeP2() As Decimal
        Get
            Return mPJuegabeP2
        End Get
        Set(ByVal value As Decimal)
            mPJuegabeP2 = value
        End Set
    End Property
    Public Property PJuegabeP3() As Decimal
        Get
            Return mPJuegabeP3
        End Get
        Set(ByVal value As Decimal)
            mPJuegabeP3 = value
        End Set
    End Property
    Public Property PJuegabeP4() As Decimal
        Get
            Return mPJuegabeP4
        End Get
        Set(ByVal value As Decimal)
            mPJuegabeP4 = value
        End Set
    End Property
    Public Property PJuegabeP5() As Decimal
        Get
            Return mPJuegabeP5
        End Get
        Set(ByVal value As Decimal)
            mPJuegabeP5 = value
        End Set
    End Property

    ''' <summary>
    ''' String properties such as this one store and return whatever they are given, including
    ''' Nothing, without trimming or defaulting.
    ''' </summary>
    Public Property PJrohliste() As String
        Get
            Return mPJrohliste
        End Get
        Set(ByVal value As String)
            mPJrohliste = value
        End Set
    End Property

    Public Property PJdb1vj() As Double
        Get
            ' PJdb1vj, PJanteil, PJekap and PJoblg are Double pass-throughs; values are kept as
            ' given, with no rounding or range check.
            Return mPJdb1vj
        End Get
        Set(ByVal value As Double)
            mPJdb1vj = value
        End Set
    End Property

    Public Property PJgarantie() As Date
        Get
            Return mPJgarantie
        End Get
        Set(ByVal value As Date)
            mPJgarantie = value
        End Set
    End Property

    Public Property PJfinanzierung() As String
        Get
            Return mPJfinanzierung
        End Get
        Set(ByVal value As String)
            mPJfinanzierung = value
        End Set
    End Property
    Public Property PJanteil() As Double
        Get
            Return mPJanteil
        End Get
        Set(ByVal value As Double)
            mPJanteil = value
        End Set
    End Property

    Public Property PJekap() As Double
        Get
            Return mPJekap
        End Get
        Set(ByVal value As Double)
            mPJekap = value
        End Set
    End Property
    Public Property PJekapD() As Date
        Get
            ' PJekapD and PJoblgD are separate Date fields that sit next to PJekap and PJoblg;
            ' setting an amount does not update its date, and setting a date does not update its
            ' amount.
            Return mPJekapD
        End Get
        Set(ByVal value As Date)
            mPJekapD = value
        End Set
    End Property

    Public Property PJoblg() As Double
        Get
            Return mPJoblg
        End Get
        Set(ByVal value As Double)
            mPJoblg = value
        End Set
    End Property
    Public Property PJoblgD() As Date
        Get
            Return mPJoblgD
        End Get
        Set(ByVal value As Date)
            mPJoblgD = value
        End Set
    End Property

    Public Property PJuserPF1() As String
        Get
            Return mPJuserPF1
        End Get
        Set(ByVal value As String)
            mPJuserPF1 = value
        End Set
    End Property
    Public Property PJuserPF2() As String
        Get
            Return mPJuserPF2
        End Get
        Set(ByVal value As String)
            mPJuserPF2 = value
        End Set
    End Property

    Public Property PJdirCloud() As String
        Get
            ' PJdirCloud, PJdirCQR and PJmailQR hold text exactly as set; no path or address
            ' format is checked here.
            Return mPJdirCloud
        End Get
        Set(ByVal value As String)
            mPJdirCloud = value
        End Set
    End Property
    Public Property PJdirCQR() As String
        Get
            Return mPJdirCQR
        End Get
        Set(ByVal value As String)
            mPJdirCQR = value
        End Set
    End Property
    Public Property PJmailQR() As String
        Get
            Return mPJmailQR
        End Get
        Set(ByVal value As String)
            mPJmailQR = value
        End Set
    End Property

    Public Property PJvertrag() As Date
        Get
            Return mPJvertrag
        End Get
        Set(ByVal value As Date)
            mPJvertrag = value
        End Set
    End Property

    Public Property PJbasvst() As String
        Get
            Return mPJbasvst
        End Get
        Set(ByVal value As String)
            mPJbasvst = value
        End Set
    End Property
    Public Property PJvbkbmd() As String
        Get
            Return mPJvbkbmd
        End Get
        Set(ByVal value As String)
            mPJvbkbmd = value
        End Set
    End Property


    Public Property _AD1sube() As String
        Get
            ' _AD1sube to _AD6sube each map to their own m_ field. The six are independent, so
            ' writing one never changes another.
            Return m_AD1sube
        End Get
        Set(ByVal value As String)
            m_AD1sube = value
        End Set
    End Property
    Public Property _AD2sube() As String
        Get
            Return m_AD2sube
        End Get
        Set(ByVal value As String)
            m_AD2sube = value
        End Set
    End Property
    Public Property _AD3sube() As String
        Get
            Return m_AD3sube
        End Get
        Set(ByVal value As String)
            m_AD3sube = value
        End Set
    End Property
    Public Property _AD4sube() As String
        Get
            Return m_AD4sube
        End Get
        Set(ByVal value As String)
            m_AD4sube = value
        End Set
    End Property
    Public Property _AD5sube() As String
        Get
            Return m_AD5sube
        End Get
        Set(ByVal value As String)
            m_AD5sube = value
        End Set
    End Property
    Public Property _AD6sube() As String
        Get
            Return m_AD6sube
        End Get
        Set(ByVal value As String)
            m_AD6sube = value
        End Set
    End Property

    Public Property _EHges() As Long
        Get
            ' _EHges, _EHverk, _APges and _APverk are Long pass-throughs. Nothing here keeps one
            ' below another or recomputes any of them when a related value changes.
            Return m_EHges
        End Get
        Set(ByVal value As Long)
            m_EHges = value
        End Set
    End Property
    Public Property _EHverk() As Long
        Get
            Return m_EHverk
        End Get
        Set(ByVal value As Long)
            m_EHverk = value
        End Set
    End Property
    Public Property _APges() As Long
        Get
            Return m_APges
        End Get
        Set(ByVal value As Long)
            m_APges = value
        End Set
    End Property
    Public Property _APverk() As Long
        Get
            Return m_APverk
        End Get
        Set(ByVal value As Long)
            m_APverk = value
        End Set
    End Property

    Public Property PJnabzvst() As Decimal
        Get
            ' Unlike the mPJ fields around it, this property's field carries the m_ prefix used by
            ' the underscore properties, so trace it under the name m_PJnabzvst.
            Return m_PJnabzvst
        End Get
        Set(ByVal value As Decimal)
            m_PJnabzvst = value
        End Set
    End Property

    Public Property PJzahlplan() As String
        Get
            Return mPJzahlplan
        End Get
        Set(ByVal value As String)
            mPJzahlplan = value
        End Set
    End Property

    Public Property PJhwbwert() As Decimal
        Get
            Return mPJhwbwert
        End Get
        Set(ByVal value As Decimal)
            mPJhwbwert = value
        End Set
    End Property
    Public Property PJhwbklasse() As String
        Get
            Return mPJhwbklasse
        End Get
        Set(ByVal value As String)
            mPJhwbklasse = value
        End Set
    End Property

    Public Property PJbezug() As Date
        Get
            Return mPJbezug
        End Get
        Set(ByVal value As Date)
            mPJbezug = value
        End Set
    End Property
    Public Property PJliquid() As Date
        Get
            Return mPJliquid
        End Get
        Set(ByVal value As Date)
            mPJliquid = value
        End Set
    End Property

    Public Property PJfingst() As Long
        Get
            ' PJfingst and PJfinbau are Long while PJfinbauvk is Decimal. Under Option Strict Off,
            ' assigning a fractional number to the Long ones rounds it to a whole number without
            ' an error.
            Return mPJfingst
        End Get
        Set(ByVal value As Long)
            mPJfingst = value
        End Set
    End Property
    Public Property PJfinbau() As Long
        Get
            Return mPJfinbau
        End Get
        Set(ByVal value As Long)
            mPJfinbau = value
        End Set
    End Property
    Public Property PJfinbauvk() As Decimal
        Get
            Return mPJfinbauvk
        End Get
        Set(ByVal value As Decimal)
            mPJfinbauvk = value
        End Set
    End Property

    Public Property PQbaubeginn() As Date
        Get
            ' PQbaubeginn through PQfertigdat are eight Date pass-throughs. Each has a PJ...VS
            ' flag and a PQ...P Decimal with the same suffix further down, but these properties do
            ' not read or update those.
            Return mPQbaubeginn
        End Get
        Set(ByVal value As Date)
            mPQbaubeginn = value
        End Set
    End Property
    Public Property PQrohbau() As Date
        Get
            Return mPQrohbau
        End Get
        Set(ByVal value As Date)
            mPQrohbau = value
        End Set
    End Property
    Public Property PQdach() As Date
        Get
            Return mPQdach
        End Get
        Set(ByVal value As Date)
            mPQdach = value
        End Set
    End Property
    Public Property PQinstall() As Date
        Get
            Return mPQinstall
        End Get
        Set(ByVal value As Date)
            mPQinstall = value
        End Set
    End Property
    Public Property PQfenster() As Date
        Get
            Return mPQfenster
        End Get
        Set(ByVal value As Date)
            mPQfenster = value
        End Set
    End Property
    Public Property PQfliesen() As Date
        Get
            Return mPQfliesen
        End Get
        Set(ByVal value As Date)
            mPQfliesen = value
        End Set
    End Property
    Public Property PQbezug() As Date
        Get
            Return mPQbezug
        End Get
        Set(ByVal value As Date)
            mPQbezug = value
        End Set
    End Property
    Public Property PQfertigdat() As Date
        Get
            ' PQfertigdat reads and writes mPQfertigdate, whose name has an extra trailing e; use
            ' that field name when tracing this property.
            Return mPQfertigdate
        End Get
        Set(ByVal value As Date)
            mPQfertigdate = value
        End Set
    End Property


    Public Property PJeigen() As Long
        Get
            Return mPJeigen
        End Get
        Set(ByVal value As Long)
            mPJeigen = value
        End Set
    End Property
    Public Property PJzins() As Decimal
        Get
            ' The field mPJzins is a Double while the property is Decimal. Every get goes through
            ' CDec and every set through CDbl, so a Decimal with more significant digits than the
            ' Double round trip preserves comes back shortened.
            Return CDec(mPJzins)
        End Get
        Set(ByVal value As Decimal)
            mPJzins = CDbl(value)
        End Set
    End Property
    Public Property PJlq() As Long
        Get
            ' PJlq, PJlqbbf and PJlqman are independent Long fields; none is derived from the
            ' others here.
            Return mPJlq
        End Get
        Set(ByVal value As Long)
            mPJlq = value
        End Set
    End Property
    Public Property PJlqbbf() As Long
        Get
            Return mPJlqbbf
        End Get
        Set(ByVal value As Long)
            mPJlqbbf = value
        End Set
    End Property
    Public Property PJlqman() As Long
        Get
            Return mPJlqman
        End Get
        Set(ByVal value As Long)
            mPJlqman = value
        End Set
    End Property

    Public Property PJpwaexport() As String
        Get
            Return mPJpwaexport
        End Get
        Set(ByVal value As String)
            mPJpwaexport = value
        End Set
    End Property
    Public Property PJpwaemail() As String
        Get
            Return mPJpwaemail
        End Get
        Set(ByVal value As String)
            mPJpwaemail = value
        End Set
    End Property
    Public Property PJpwaurl() As String
        Get
            Return mPJpwaurl
        End Get
        Set(ByVal value As String)
            mPJpwaurl = value
        End Set
    End Property

    Public Property PJbaubeginnVS() As Integer
        Get
            ' The VS properties expose a Boolean field as an Integer. Setting any nonzero value
            ' stores True and setting 0 stores False; reading converts with CInt, which turns True
            ' into -1. Example: after PJbaubeginnVS = 1, a read returns -1. A test against 0
            ' therefore gives the same answer before and after the round trip, while a test
            ' against 1 does not.
            Return CInt(mPJbaubeginnVS)
        End Get
        Set(ByVal value As Integer)
            mPJbaubeginnVS = CBool(value)
        End Set
    End Property
    Public Property PJrohbauVS() As Integer
        Get
            Return CInt(mPJrohbauVS)
        End Get
        Set(ByVal value As Integer)
            mPJrohbauVS = CBool(value)
        End Set
    End Property
    Public Property PJdachVS() As Integer
        Get
            Return CInt(mPJdachVS)
        End Get
        Set(ByVal value As Integer)
            mPJdachVS = CBool(value)
        End Set
    End Property
    Public Property PJinstallVS() As Integer
        Get
            Return CInt(mPJinstallVS)
        End Get
        Set(ByVal value As Integer)
            mPJinstallVS = CBool(value)
        End Set
    End Property
    Public Property PJfensterVS() As Integer
        Get
            Return CInt(mPJfensterVS)
        End Get
        Set(ByVal value As Integer)
            mPJfensterVS = CBool(value)
        End Set
    End Property
    Public Property PJfliesenVS() As Integer
        Get
            Return CInt(mPJfliesenVS)
        End Get
        Set(ByVal value As Integer)
            mPJfliesenVS = CBool(value)
        End Set
    End Property
    Public Property PJbezugVS() As Integer
        Get
            Return CInt(mPJbezugVS)
        End Get
        Set(ByVal value As Integer)
            mPJbezugVS = CBool(value)
        End Set
    End Property
    Public Property PJfertigdatVS() As Integer
        Get
            Return CInt(mPJfertigdatVS)
        End Get
        Set(ByVal value As Integer)
            mPJfertigdatVS = CBool(value)
        End Set
    End Property

    Public Property PJteamlk() As String
        Get
            Return mPJteamlk
        End Get
        Set(ByVal value As String)
            mPJteamlk = value
        End Set
    End Property
    Public Property PJteamlp() As String
        Get
            Return mPJteamlp
        End Get
        Set(ByVal value As String)
            mPJteamlp = value
        End Set
    End Property
    Public Property PJteamvk() As String
        Get
            Return mPJteamvk
        End Get
        Set(ByVal value As String)
            mPJteamvk = value
        End Set
    End Property
    Public Property PJteambl() As String
        Get
            Return mPJteambl
        End Get
        Set(ByVal value As String)
            mPJteambl = value
        End Set
    End Property


    Public Property PJfoto() As Long
        Get
            Return mPJfoto
        End Get
        Set(ByVal value As Long)
            mPJfoto = value
        End Set
    End Property
    Public Property PJaedatBAS() As Date
        Get
            ' PJaedatBAS and PJaeuserBAS are only stored here; none of the setters in this part
            ' updates them when another property changes.
            Return mPJaedatBAS
        End Get
        Set(ByVal value As Date)
            mPJaedatBAS = value
        End Set
    End Property
    Public Property PJaeuserBAS() As String
        Get
            Return mPJaeuserBAS
        End Get
        Set(ByVal value As String)
            mPJaeuserBAS = value
        End Set
    End Property

    Public Property PJdateinr() As Date
        Get
            Return mPJdateinr
        End Get
        Set(ByVal value As Date)
            mPJdateinr = value
        End Set
    End Property
    Public Property PJdatverk() As Date
        Get
            Return mPJdatverk
        End Get
        Set(ByVal value As Date)
            mPJdatverk = value
        End Set
    End Property


    Public Property PQbaubeginnP() As Decimal
        Get
            ' PQbaubeginnP to PQfertigdatP are eight Decimal pass-throughs with the same suffixes
            ' as the PQ date properties; no sum or range across them is enforced.
            Return mPQbaubeginnP
        End Get
        Set(ByVal value As Decimal)
            mPQbaubeginnP = value
        End Set
    End Property
    Public Property PQrohbauP() As Decimal
        Get
            Return mPQrohbauP
        End Get
        Set(ByVal value As Decimal)
            mPQrohbauP = value
        End Set
    End Property
    Public Property PQdachP() As Decimal
        Get
            Return mPQdachP
        End Get
        Set(ByVal value As Decimal)
            mPQdachP = value
        End Set
    End Property
    Public Property PQinstallP() As Decimal
        Get
            Return mPQinstallP
        End Get
        Set(ByVal value As Decimal)
            mPQinstallP = value
        End Set
    End Property
    Public Property PQfensterP() As Decimal
        Get
            Return mPQfensterP
        End Get
        Set(ByVal value As Decimal)
            mPQfensterP = value
        End Set
    End Property
    Public Property PQfliesenP() As Decimal
        Get
            Return mPQfliesenP
        End Get
        Set(ByVal value As Decimal)
            mPQfliesenP = value
        End Set
    End Property
    Public Property PQbezugP() As Decimal
        Get
            Return mPQbezugP
        End Get
        Set(ByVal value As Decimal)
            mPQbezugP = value
        End Set
    End Property
    Public Property PQfertigdatP() As Decimal
        Get
            Return mPQfertigdatP
        End Get
        Set(ByVal value As Decimal)
            mPQfertigdatP = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the project's PJname; it returns Nothing if no row matches under the active access
    ''' rule, and an empty string after an error. Two global settings choose the query shape. When
    ''' gUSR.USRbersystem is "2", or for any user when gProjektSicherheit is "0", PROJEKT is read
    ''' directly. Otherwise the name is found only if PROJEKT_USR links that project to the current
    ''' Windows user name.
    ''' </summary>
    Public Shared Function GetF_PJname(ByVal nPJprojektnr As Long) As String

        ' A project number of 0 short-circuits to an empty string before any database work, so
        ' callers can pass an unset number without a query being run.
        If nPJprojektnr = 0 Then Return ""

        ' From here on, any runtime error, such as a closed gCnn or an unknown column, jumps to
        ' err_141 instead of propagating to the caller.
        On Error GoTo err_141

        If nPJprojektnr = 0 Then Exit Function

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        ' VB's Or evaluates both sides, so gUSR.USRbersystem is read even when gProjektSicherheit
        ' is "0"; gUSR must be set, or the call lands in the error handler. For security "1" and
        ' for any other value, the joined query is the same, so only "0", or bersystem "2", skips
        ' the user filter.
        If gUSR.USRbersystem = "2" Or GCON.syKonstanten.gProjektSicherheit = "0" Then
            strSQL = "SELECT PJname FROM PROJEKT " _
                & "WHERE PJprojektnr = " & nPJprojektnr
        ElseIf GCON.syKonstanten.gProjektSicherheit = "1" Then
            strSQL = "SELECT PJname FROM PROJEKT INNER JOIN PROJEKT_USR " _
                    & "ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr " _
                    & "WHERE PJprojektnr = " & nPJprojektnr & " " _
                    & "AND PROJEKT_USR.PJUbenutzer = ? "
        Else
            strSQL = "SELECT PJname FROM PROJEKT INNER JOIN PROJEKT_USR " _
                & "ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr " _
                & "WHERE PJprojektnr = " & nPJprojektnr & " " _
                & "AND PROJEKT_USR.PJUbenutzer = ? "
        End If

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        ' The check is needed because only the joined queries contain a ? placeholder. OleDb binds
        ' parameters by position rather than by the @PJUbenutzer name, so this single value fills
        ' that one ?. Prefixing "" turns a Nothing gWinUser into an empty string, which is then
        ' compared against PJUbenutzer instead of raising.
        If InStr(strSQL, "?") > 0 Then cmdProj.Parameters.AddWithValue("@PJUbenutzer", "" & GCON.syKonstanten.gWinUser)
        drProj = cmdProj.ExecuteReader()

        ' The body exits the function on its first pass, so the loop acts like an If. Only the
        ' first returned row is used, and if the join yields several PROJEKT_USR rows for the same
        ' user, the first one wins.
        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJname = CheckDBNull(drProj.Item("PJname"), GCON.syKonstanten.enumObjectType.String_Type)

            ' The reader is closed before leaving because gCnn is shared by every lookup; a reader
            ' left open keeps that connection busy for the next command run on it.
            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        ' When no row is read, the result was never assigned, so the caller receives Nothing
        ' rather than an empty string. VB string comparison still treats Nothing as equal to "".
        Exit Function

err_141:
        ' The handler shows Err.Number and Err.Description in a modal message box and then returns
        ' an empty string, so the user sees the failure but the caller only sees an empty name.
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJname")
        GetF_PJname = ""
    End Function

    ''' <summary>
    ''' Reads PJname without any PROJEKT_USR join, so it returns the name even where GetF_PJname's
    ''' access rule would filter the project out. Its zero, no-row and error results match
    ''' GetF_PJname.
    ''' </summary>
    Public Shared Function GetF_PJname4Docs(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJname, PJkurzzeichen FROM PROJEKT " _
            & "WHERE PJprojektnr = " & nPJprojektnr

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJname4Docs = CheckDBNull(drProj.Item("PJname"), GCON.syKonstanten.enumObjectType.String_Type)

            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJname")
        GetF_PJname4Docs = ""
    End Function

    ''' <summary>
    ''' Returns PJkurzzeichen using the same access branching, positional user parameter, first-row
    ''' rule and error handling as GetF_PJname; only the selected and read column differ.
    ''' </summary>
    Public Shared Function GetF_PJkurzzeichen(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        ' Same rule as in GetF_PJname: a direct read for bersystem "2" or security "0", otherwise
        ' the PROJEKT_USR join filtered by the current Windows user.
        If gUSR.USRbersystem = "2" Or GCON.syKonstanten.gProjektSicherheit = "0" Then
            strSQL = "SELECT PJkurzzeichen FROM PROJEKT " _
                & "WHERE PJprojektnr = " & nPJprojektnr
        ElseIf GCON.syKonstanten.gProjektSicherheit = "1" Then
            strSQL = "SELECT PJkurzzeichen FROM PROJEKT INNER JOIN PROJEKT_USR " _
                    & "ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr " _
                    & "WHERE PJprojektnr = " & nPJprojektnr & " " _
                    & "AND PROJEKT_USR.PJUbenutzer = ? "
        Else
            strSQL = "SELECT PJkurzzeichen FROM PROJEKT INNER JOIN PROJEKT_USR " _
                & "ON PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr " _
                & "WHERE PJprojektnr = " & nPJprojektnr & " " _
                & "AND PROJEKT_USR.PJUbenutzer = ? "
        End If

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        If InStr(strSQL, "?") > 0 Then cmdProj.Parameters.AddWithValue("@PJUbenutzer", "" & GCON.syKonstanten.gWinUser)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJkurzzeichen = CheckDBNull(drProj.Item("PJkurzzeichen"), GCON.syKonstanten.enumObjectType.String_Type)

            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJkurzzeichen")
        GetF_PJkurzzeichen = ""
    End Function


    ''' <summary>
    ''' Returns PJfotodir with no user filter. Like the other unfiltered lookups, it gives Nothing
    ''' when the project number has no row and an empty string after an error.
    ''' </summary>
    Public Shared Function GetF_PJfotodir(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJfotodir from PROJEKT WHERE PJprojektnr = " & nPJprojektnr & ";"

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJfotodir = CheckDBNull(drProj.Item("PJfotodir"), GCON.syKonstanten.enumObjectType.String_Type)
            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJfotodir")
        GetF_PJfotodir = ""
    End Function

    ''' <summary>
    ''' Returns PJprojektnrDok for the project. When that value reads as 0, it falls back to the
    ''' project's own number, so an existing project without its own entry still yields a usable
    ''' number.
    ''' </summary>
    Public Shared Function GetF_PJprojektnrDok(ByVal nPJprojektnr As Long) As Long

        ' Nothing converted to a Long is 0, so an input of 0 returns 0 without querying.
        If nPJprojektnr = 0 Then Return Nothing

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJprojektnrDok from PROJEKT WHERE PJprojektnr = " & nPJprojektnr

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJprojektnrDok = CheckDBNull(drProj.Item("PJprojektnrDok"), GCON.syKonstanten.enumObjectType.Integer_Type)
            ' The test runs on the value after it has been converted into the Long result.
            ' Example: project 1234 whose PJprojektnrDok reads as 0 returns 1234, while one whose
            ' PJprojektnrDok is 1200 returns 1200.
            If GetF_PJprojektnrDok = 0 Then GetF_PJprojektnrDok = nPJprojektnr

            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        ' If the project number has no row, the result is never assigned, and the Long default 0
        ' is returned; this is the same value as the zero-input case.
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJprojektnrDok")
        ' False converts to 0 for a Long, so after the message box an error also yields 0. By the
        ' return value alone, callers cannot tell an error from a missing project.
        GetF_PJprojektnrDok = False
    End Function

    ''' <summary>
    ''' Works like GetF_PJprojektnrDok but on PJprojektnrMng. It returns 0 for input 0, for no row
    ''' or for an error; otherwise it returns the stored value, or the input number itself when the
    ''' stored value reads as 0.
    ''' </summary>
    Public Shared Function GetF_PJprojektnrMng(ByVal nPJprojektnr As Long) As Long

        If nPJprojektnr = 0 Then Return Nothing

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJprojektnrMng from PROJEKT WHERE PJprojektnr = " & nPJprojektnr

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJprojektnrMng = CheckDBNull(drProj.Item("PJprojektnrMng"), GCON.syKonstanten.enumObjectType.Integer_Type)
            ' Example: asking for project 500 whose PJprojektnrMng reads as 0 returns 500, so
            ' callers can treat the result as the number to use for this project.
            If GetF_PJprojektnrMng = 0 Then GetF_PJprojektnrMng = nPJprojektnr

            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden

        drProj.Close()
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJprojektnrMng")
        GetF_PJprojektnrMng = False

    End Function


    ''' <summary>
    ''' Returns PJprojektart without a user filter. Unlike the name and short-code lookups, it
    ''' assigns an empty string explicitly when no row is found, so a missing project yields ""
    ''' rather than Nothing.
    ''' </summary>
    Public Shared Function GetF_PJprojektart(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""
        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJprojektart from PROJEKT WHERE PJprojektnr = " & nPJprojektnr

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJprojektart = CheckDBNull(drProj.Item("PJprojektart"), GCON.syKonstanten.enumObjectType.String_Type)
            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden
        drProj.Close()
        ' Explicit empty result for a missing project; the reader was closed just before, so gCnn
        ' is free for the next lookup.
        GetF_PJprojektart = ""
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJprojektart")
        GetF_PJprojektart = ""

    End Function

    ''' <summary>
    ''' Returns PJbereich with the same structure as GetF_PJprojektart, including the explicit empty
    ''' string when the project number has no row.
    ''' </summary>
    Public Shared Function GetF_PJbereich(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJbereich from PROJEKT WHERE PJprojektnr = " & nPJprojektnr

        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJbereich = CheckDBNull(drProj.Item("PJbereich"), GCON.syKonstanten.enumObjectType.String_Type)
            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden
        drProj.Close()
        ' Assigned after closing the reader so that both the no-row path and the error path hand
        ' back "" to the caller.
        GetF_PJbereich = ""
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJbereich")
        GetF_PJbereich = ""
    End Function


    ''' <summary>
    ''' Returns PJlagen without a user filter. A missing project leaves the result unassigned, so
    ''' the caller receives Nothing, while an error yields an empty string.
    ''' </summary>
    Public Shared Function GetF_PJlagen(ByVal nPJprojektnr As Long) As String

        If nPJprojektnr = 0 Then Return ""

        On Error GoTo err_141

        Dim cmdProj As OleDbCommand
        Dim drProj As OleDbDataReader
        Dim strSQL As String

        strSQL = "Select PJlagen from PROJEKT WHERE PJprojektnr = " & nPJprojektnr & ";"
        cmdProj = New OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        drProj = cmdProj.ExecuteReader()

        Do While drProj.Read = True
            ' erste Zeile auslesen

            GetF_PJlagen = CheckDBNull(drProj.Item("PJlagen"), GCON.syKonstanten.enumObjectType.String_Type)
            drProj.Close()
            Exit Function
        Loop

        'kein Eintrag gefunden
        drProj.Close()
        Exit Function

err_141:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_PJlagen")
        GetF_PJlagen = ""
    End Function


End Class
