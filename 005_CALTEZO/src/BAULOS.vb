' Maps one row of the BAULOS table, keyed by project number plus the BLbaulos string, onto an
' object and moves it to and from the database over the shared connection gCnn. Read_BAULOS fills
' a new instance from the row or returns Nothing. Insert_BAULOS and Update_BAULOS build SQL from
' the record's properties, after normalising BLloek and swapping double quotes for single quotes
' through Replace_Az. Delete_BAULOS removes the row by the same key. Update_BAULOS calls
' Read_BAULOS first to fetch the stored change date. Each of the four database methods traps its
' own errors with On Error, shows a message box and returns False or Nothing instead of throwing.
#Region "      ---------      Class BAULOS      ----------"
Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen
''' <summary>
''' Holds the column values of one row in private fields. The database methods act on the record
''' passed as an argument, not on Me, so Update_BAULOS creates an empty instance only to call
''' Read_BAULOS on it.
''' </summary>
Public Class BAULOS
    ''' <summary>
    ''' Together with mBLbaulos this forms the key that every query filters on. The number is
    ''' concatenated straight into the SQL text, while the string part is always bound as a
    ''' parameter.
    ''' </summary>
    Private mBLprojektnr As Long
    Private mBLbaulos As String

    Private mBLbemerkung As String
    Private mBLanschrift As String
    Private mBLbaubeginn As Date
    Private mBLrohbau As Date
    Private mBLfenster As Date
    Private mBLinstall As Date
    Private mBLdach As Date
    Private mBLfliesen As Date
    Private mBLfertigdat As Date
    Private mBLgarantie As Date
    Private mBLgrundkosten As Decimal
    Private mBLwbf As Decimal
    Private mBLwbffix As Decimal
    ''' <summary>
    ''' Only two values are ever written: "*" as given, or a single space for anything else,
    ''' including Nothing, because Nothing compares unequal to "*".
    ''' </summary>
    Private mBLloek As String
    ''' <summary>
    ''' Change date and user, then creation date and user. Insert_BAULOS stamps all four from Now
    ''' and gWinUser. Update_BAULOS refreshes only the change pair and writes the creation pair back
    ''' as the record holds it.
    ''' </summary>
    Private mBLaeda As Date
    Private mBLaeuser As String
    Private mBLerda As Date
    Private mBLeruser As String

    'HWB
    Private mBLhwbwert As Decimal
    Private mBLhwbklasse As String
    Private mBLbezug As Date

    Private mBLsort As Long

    ''' <summary>
    ''' Flags are stored as Boolean but exposed as Integer through the properties below, so they
    ''' read back as -1 for True and 0 for False.
    ''' </summary>
    Private mBLbaubeginnVS As Boolean
    Private mBLrohbauVS As Boolean
    Private mBLdachVS As Boolean
    Private mBLinstallVS As Boolean
    Private mBLfensterVS As Boolean
    Private mBLfliesenVS As Boolean
    Private mBLbezugVS As Boolean
    Private mBLfertigdatVS As Boolean


    ''' <summary>
    ''' Deletes the row matching the project number and BLbaulos of the passed record. The parameter
    ''' is untyped, so its members are resolved at run time. A Nothing string key is sent as an
    ''' empty string.
    ''' </summary>
    Public Function Delete_BAULOS(ByVal mBAULOS) As Boolean

        On Error GoTo L0
        Dim sBAULOS As String
        Dim cmdBAULOS As OleDbCommand
        ' The numeric key is concatenated into the text, while the string key is bound to the
        ' single ? placeholder, so quotes inside it cannot break the statement.
        sBAULOS = "DELETE FROM BAULOS WHERE BLprojektnr = " & mBAULOS.BLprojektnr & " AND BLbaulos = ?"
        cmdBAULOS = New OleDbCommand(sBAULOS, gCnn)
        cmdBAULOS.Parameters.AddWithValue("BLbaulos", If(CStr(mBAULOS.BLbaulos), ""))
        If OleCommand(cmdBAULOS, "BAULOS") = False Then Return False
        Return True

L0:
        ' Shows the error number and text, then reports failure, so no exception reaches the
        ' caller.
        MsgBox(CStr(Err().Number) & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Delete_BAULOS")
        Return False
    End Function
    ''' <summary>
    ''' Writes every column of the passed record back to its row, but only after CheckAEDA accepts
    ''' the change date the caller holds against the one stored now. If no row matches, Read_BAULOS
    ''' returns Nothing and reading its mBLaeda raises an error. The method then ends in the handler
    ''' and returns False.
    ''' </summary>
    Public Function Update_BAULOS(ByVal mBAULOS As BAULOS) As Boolean
        Dim cmdBAULOS As OleDbCommand
        Dim sBAULOS As String
        Dim vBAULOSold = New BAULOS

        On Error GoTo L0

        ' Fetches the stored row fresh, so its change date reflects any write made since the
        ' caller loaded mBAULOS.
        vBAULOSold = vBAULOSold.Read_BAULOS(mBAULOS.BLprojektnr, mBAULOS.BLbaulos)
        ' Returns before any write when CheckAEDA rejects the pair of dates, leaving the row
        ' untouched.
        If CheckAEDA(vBAULOSold.mBLaeda, mBAULOS.BLaeda) = False Then Return False
        ' Normalises the flag so the column only ever holds "*" or a single space.
        If mBAULOS.BLloek <> "*" Then
            mBAULOS.BLloek = " "
        End If
        ' Changes mBAULOS in place: the class is a reference type, so the returned value can be
        ' ignored, and the caller's object also ends up with the replaced quotes.
        Call Replace_Az(mBAULOS)
        ' Numbers and dates are concatenated between gAZ delimiters, and flags are inserted bare.
        ' Flags come through the Integer properties, so True appears as -1 and False as 0.
        ' Free-text columns use ? placeholders. BLaeda is set to Now here rather than taken from
        ' the record. The SET list and the WHERE clause use the same BLprojektnr and BLbaulos
        ' values, so this statement cannot move a row to a new key.
        sBAULOS = "UPDATE BAULOS set " _
            & "BLprojektnr = " & gAZ & mBAULOS.BLprojektnr & gAZ _
            & ", BLbaulos = ?" _
            & ", BLbemerkung = ?" _
            & ", BLanschrift = ?" _
            & ", BLbaubeginn = " & gAZ & mBAULOS.BLbaubeginn & gAZ _
            & ", BLrohbau = " & gAZ & mBAULOS.BLrohbau & gAZ _
            & ", BLfenster= " & gAZ & mBAULOS.BLfenster & gAZ _
            & ", BLinstall= " & gAZ & mBAULOS.BLinstall & gAZ _
            & ", BLdach = " & gAZ & mBAULOS.BLdach & gAZ _
            & ", BLfliesen = " & gAZ & mBAULOS.BLfliesen & gAZ _
            & ", BLfertigdat = " & gAZ & mBAULOS.BLfertigdat & gAZ _
            & ", BLbezug = " & gAZ & mBAULOS.BLbezug & gAZ _
            & ", BLgarantie = " & gAZ & mBAULOS.BLgarantie & gAZ _
            & ", BLgrundkosten = " & gAZ & StrFld(mBAULOS.BLgrundkosten) & gAZ _
            & ", BLwbf = " & gAZ & StrFld(mBAULOS.BLwbf) & gAZ _
            & ", BLwbffix = " & gAZ & StrFld(mBAULOS.BLwbffix) & gAZ _
            & ", BLhwbwert = " & gAZ & StrFld(mBAULOS.BLhwbwert) & gAZ _
            & ", BLhwbklasse = ?" _
            & ", BLbaubeginnVS = " & mBAULOS.BLbaubeginnVS _
            & ", BLrohbauVS = " & mBAULOS.BLrohbauVS _
            & ", BLfensterVS = " & mBAULOS.BLfensterVS _
            & ", BLinstallVS = " & mBAULOS.BLinstallVS _
            & ", BLdachVS = " & mBAULOS.BLdachVS _
            & ", BLfliesenVS = " & mBAULOS.BLfliesenVS _
            & ", BLfertigdatVS = " & mBAULOS.BLfertigdatVS _
            & ", BLbezugVS = " & mBAULOS.BLbezugVS _
            & ", BLsort = " & gAZ & mBAULOS.BLsort & gAZ _
            & ", BLloek = ?" _
            & ", BLaeda = " & gAZ & Now & gAZ _
            & ", BLaeuser = ?" _
            & ", BLerda = " & gAZ & mBAULOS.BLerda & gAZ _
            & ", BLeruser = ?" _
            & "  WHERE BLprojektnr = " & mBAULOS.BLprojektnr & " AND BLbaulos = ?"
        cmdBAULOS = New OleDbCommand(sBAULOS, gCnn)
        ' OleDb binds ? placeholders by position, not by name. These calls must stay in exactly
        ' the order the ? marks appear: BLbaulos, BLbemerkung, BLanschrift, BLhwbklasse, BLloek,
        ' BLaeuser, BLeruser, then the WHERE key. The names given here are only labels.
        cmdBAULOS.Parameters.AddWithValue("BLbaulosNeu", If(mBAULOS.BLbaulos, ""))
        cmdBAULOS.Parameters.AddWithValue("BLbemerkung", If(mBAULOS.BLbemerkung, ""))
        cmdBAULOS.Parameters.AddWithValue("BLanschrift", If(mBAULOS.BLanschrift, ""))
        cmdBAULOS.Parameters.AddWithValue("BLhwbklasse", If(mBAULOS.BLhwbklasse, ""))
        cmdBAULOS.Parameters.AddWithValue("BLloek", If(mBAULOS.BLloek, ""))
        ' The change user comes from the global gWinUser, not from mBAULOS.BLaeuser.
        cmdBAULOS.Parameters.AddWithValue("BLaeuser", If(gWinUser, ""))
        cmdBAULOS.Parameters.AddWithValue("BLeruser", If(mBAULOS.BLeruser, ""))
        ' Second binding of the same key value, this time for the WHERE clause.
        cmdBAULOS.Parameters.AddWithValue("BLbaulos", If(mBAULOS.BLbaulos, ""))
        'write to DB
        If OleCommand(cmdBAULOS, "BAULOS") = False Then
            Return False
        End If
        Return True
L0:
        MsgBox(CStr(Err().Number) & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update BAULOS")
        Return False
    End Function


    ''' <summary>
    ''' Adds the passed record as a new row. Both the creation and change columns are stamped with
    ''' Now and gWinUser instead of the values on the record. A key that already exists gets its own
    ''' message; any other error shows its number and text. In both cases the result is False.
    ''' </summary>
    Public Function Insert_BAULOS(ByVal mBAULOS As BAULOS) As Boolean
        On Error GoTo L0
        ' Same normalisation as in Update_BAULOS: only "*" survives, and everything else becomes a
        ' single space.
        If mBAULOS.BLloek <> "*" Then
            mBAULOS.BLloek = " "
        End If
        Call Replace_Az(mBAULOS)
        ' The column list and the VALUES list must stay in the same order, 32 entries each. Seven
        ' entries are ? placeholders, for BLbaulos, BLbemerkung, BLanschrift, BLhwbklasse, BLloek,
        ' BLaeuser and BLeruser. The remaining values are concatenated, with flags appearing as -1
        ' or 0.
        Dim sBAULOS As String = "INSERT INTO BAULOS" _
                & " (BLprojektnr, BLbaulos" _
                & ", BLbemerkung" _
                & ", BLanschrift" _
                & ", BLbaubeginn" _
                & ", BLrohbau" _
                & ", BLfenster" _
                & ", BLinstall" _
                & ", BLdach" _
                & ", BLfliesen" _
                & ", BLfertigdat" _
                & ", BLbezug" _
                & ", BLgarantie" _
                & ", BLgrundkosten" _
                & ", BLwbf" _
                & ", BLwbffix" _
                & ", BLhwbwert" _
                & ", BLhwbklasse" _
                & ", BLbaubeginnVS" _
                & ", BLrohbauVS" _
                & ", BLfensterVS" _
                & ", BLinstallVS" _
                & ", BLdachVS" _
                & ", BLfliesenVS" _
                & ", BLfertigdatVS" _
                & ", BLbezugVS" _
                & ", BLsort" _
                & ", BLloek, BLaeda, BLaeuser, BLerda, BLeruser) " _
                & "VALUES (" & gAZ & mBAULOS.BLprojektnr & gAZ _
                & ", ?" _
                & ", ?" _
                & ", ?" _
                & ", " & gAZ & mBAULOS.BLbaubeginn & gAZ _
                & ", " & gAZ & mBAULOS.BLrohbau & gAZ _
                & ", " & gAZ & mBAULOS.BLfenster & gAZ _
                & ", " & gAZ & mBAULOS.BLinstall & gAZ _
                & ", " & gAZ & mBAULOS.BLdach & gAZ _
                & ", " & gAZ & mBAULOS.BLfliesen & gAZ _
                & ", " & gAZ & mBAULOS.BLfertigdat & gAZ _
                & ", " & gAZ & mBAULOS.BLbezug & gAZ _
                & ", " & gAZ & mBAULOS.BLgarantie & gAZ _
                & ", " & gAZ & StrFld(mBAULOS.BLgrundkosten) & gAZ _
                & ", " & gAZ & StrFld(mBAULOS.BLwbf) & gAZ
        ' Continues the same VALUES list. A new column needs an entry at the matching position
        ' both here and in the column list above.
        sBAULOS = sBAULOS _
                & ", " & gAZ & StrFld(mBAULOS.BLwbffix) & gAZ _
               & ", " & gAZ & StrFld(mBAULOS.BLhwbwert) & gAZ _
               & ", ?" _
               & ", " & mBAULOS.BLbaubeginnVS _
               & ", " & mBAULOS.BLrohbauVS _
               & ", " & mBAULOS.BLfensterVS _
               & ", " & mBAULOS.BLinstallVS _
               & ", " & mBAULOS.BLdachVS _
               & ", " & mBAULOS.BLfliesenVS _
               & ", " & mBAULOS.BLfertigdatVS _
               & ", " & mBAULOS.BLbezugVS _
               & ", " & gAZ & mBAULOS.BLsort & gAZ _
                & ", ?" _
                & ", " & gAZ & Now & gAZ _
                & ", ?" _
                & ", " & gAZ & Now & gAZ _
                & ", ?" _
                & ")"
        Dim cmdBAULOS As OleDbCommand = New OleDbCommand(sBAULOS, gCnn)
        ' Bound by position, in the order the seven ? marks appear in VALUES, so reordering these
        ' calls shifts values into the wrong columns.
        cmdBAULOS.Parameters.AddWithValue("BLbaulos", If(mBAULOS.BLbaulos, ""))
        cmdBAULOS.Parameters.AddWithValue("BLbemerkung", If(mBAULOS.BLbemerkung, ""))
        cmdBAULOS.Parameters.AddWithValue("BLanschrift", If(mBAULOS.BLanschrift, ""))
        cmdBAULOS.Parameters.AddWithValue("BLhwbklasse", If(mBAULOS.BLhwbklasse, ""))
        cmdBAULOS.Parameters.AddWithValue("BLloek", If(mBAULOS.BLloek, ""))
        cmdBAULOS.Parameters.AddWithValue("BLaeuser", If(gWinUser, ""))
        ' The creation user is also gWinUser, so a new row starts with the same creation and
        ' change users and with the same Now for both dates.
        cmdBAULOS.Parameters.AddWithValue("BLeruser", If(gWinUser, ""))
        If OleCommand(cmdBAULOS, "BAULOS") = False Then
            Return False
        End If
        Return True

L0:
        ' DupKeyError inspects the error text. When it matches, the user is told that a record
        ' with this key already exists.
        If DupKeyError(Err().Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert BAULOS")
            Return False
        End If
        MsgBox("Fehler: " & CStr(Err().Number) & " - " & Err().Description, vbCritical, "Fehler in Insert BAULOS")
        Return False
    End Function

    ''' <summary>
    ''' Loads the row with the given key into a new instance. It returns Nothing when no row matches
    ''' or when an error is trapped, and only the error case shows a message box. Each column passes
    ''' through CheckDBNull with a type code before the cast to the property's type.
    ''' </summary>
    Public Function Read_BAULOS(ByVal nBLprojektnr As Long, ByVal nBLbaulos As String) As BAULOS
        On Error GoTo L0
        Dim sBAULOS As String = "SELECT * FROM BAULOS WHERE BLprojektnr = " & nBLprojektnr & " AND BLbaulos = ?"
        Dim cmdBAULOS As OleDbCommand = New OleDbCommand(sBAULOS, gCnn)
        cmdBAULOS.Parameters.AddWithValue("BLbaulos", If(nBLbaulos, ""))
        Dim rBAULOS As OleDbDataReader = cmdBAULOS.ExecuteReader
        Dim vBAULOS = New BAULOS
        ' Only the first row is read, and any further rows are ignored. HasRows tells whether the
        ' query found any row at all.
        rBAULOS.Read()
        If rBAULOS.HasRows Then
            vBAULOS.BLprojektnr = CLng(CheckDBNull(rBAULOS!BLprojektnr, enumObjectType.VTYPlng))
            vBAULOS.BLbaulos = CStr(CheckDBNull(rBAULOS!BLbaulos, enumObjectType.VTYPstr))
            vBAULOS.BLbaubeginn = CDate(CheckDBNull(rBAULOS!BLbaubeginn, enumObjectType.VTYPdat))
            vBAULOS.BLrohbau = CDate(CheckDBNull(rBAULOS!BLrohbau, enumObjectType.VTYPdat))
            vBAULOS.BLfenster = CDate(CheckDBNull(rBAULOS!BLfenster, enumObjectType.VTYPdat))
            vBAULOS.BLinstall = CDate(CheckDBNull(rBAULOS!BLinstall, enumObjectType.VTYPdat))
            vBAULOS.BLdach = CDate(CheckDBNull(rBAULOS!BLdach, enumObjectType.VTYPdat))
            vBAULOS.BLfliesen = CDate(CheckDBNull(rBAULOS!BLfliesen, enumObjectType.VTYPdat))
            vBAULOS.BLfertigdat = CDate(CheckDBNull(rBAULOS!BLfertigdat, enumObjectType.VTYPdat))
            vBAULOS.BLbezug = CDate(CheckDBNull(rBAULOS!BLbezug, enumObjectType.VTYPdat))
            vBAULOS.BLgarantie = CDate(CheckDBNull(rBAULOS!BLgarantie, enumObjectType.VTYPdat))
            vBAULOS.BLbemerkung = CStr(CheckDBNull(rBAULOS!BLbemerkung, enumObjectType.VTYPstr))
            vBAULOS.BLanschrift = CStr(CheckDBNull(rBAULOS!BLanschrift, enumObjectType.VTYPstr))
            vBAULOS.BLgrundkosten = CDec(CheckDBNull(rBAULOS!BLgrundkosten, enumObjectType.VTYPcur))
            vBAULOS.BLwbf = CDec(CheckDBNull(rBAULOS!BLwbf, enumObjectType.VTYPcur))
            vBAULOS.BLwbffix = CDec(CheckDBNull(rBAULOS!BLwbffix, enumObjectType.VTYPcur))
            vBAULOS.BLhwbwert = CDec(CheckDBNull(rBAULOS!BLhwbwert, enumObjectType.VTYPcur))
            vBAULOS.BLhwbklasse = CStr(CheckDBNull(rBAULOS!BLhwbklasse, enumObjectType.VTYPstr))
            ' Flag columns are cast to Integer and given to the Integer properties, which store
            ' any nonzero value as True. For example, a stored 1 becomes True and later reads back
            ' as -1.
            vBAULOS.BLbaubeginnVS = CInt(CheckDBNull(rBAULOS!BLbaubeginnVS, enumObjectType.VTYPbol))
            vBAULOS.BLrohbauVS = CInt(CheckDBNull(rBAULOS!BLrohbauVS, enumObjectType.VTYPbol))
            vBAULOS.BLfensterVS = CInt(CheckDBNull(rBAULOS!BLfensterVS, enumObjectType.VTYPbol))
            vBAULOS.BLinstallVS = CInt(CheckDBNull(rBAULOS!BLinstallVS, enumObjectType.VTYPbol))
            vBAULOS.BLdachVS = CInt(CheckDBNull(rBAULOS!BLdachVS, enumObjectType.VTYPbol))
            vBAULOS.BLfliesenVS = CInt(CheckDBNull(rBAULOS!BLfliesenVS, enumObjectType.VTYPbol))
            vBAULOS.BLfertigdatVS = CInt(CheckDBNull(rBAULOS!BLfertigdatVS, enumObjectType.VTYPbol))
            vBAULOS.BLbezugVS = CInt(CheckDBNull(rBAULOS!BLbezugVS, enumObjectType.VTYPbol))
            vBAULOS.BLsort = CLng(CheckDBNull(rBAULOS!BLsort, enumObjectType.VTYPlng))
            vBAULOS.BLloek = CStr(CheckDBNull(rBAULOS!BLloek, enumObjectType.VTYPstr))
            vBAULOS.BLaeda = CDate(CheckDBNull(rBAULOS!BLaeda, enumObjectType.VTYPdat))
            vBAULOS.BLaeuser = CStr(CheckDBNull(rBAULOS!BLaeuser, enumObjectType.VTYPstr))
            vBAULOS.BLerda = CDate(CheckDBNull(rBAULOS!BLerda, enumObjectType.VTYPdat))
            vBAULOS.BLeruser = CStr(CheckDBNull(rBAULOS!BLeruser, enumObjectType.VTYPstr))
        Else
            ' Returning Nothing lets callers test for a missing row. Update_BAULOS instead ends in
            ' its error handler in this case.
            vBAULOS = Nothing
        End If
        rBAULOS.Close()
        Return vBAULOS


L0:
        MsgBox(CStr(Err().Number) & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Read_BAULOS")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in six string fields, leaving BLhwbklasse as
    ''' it is. The untyped parameter means its members are resolved at run time. The same object is
    ''' changed in place and also returned.
    ''' </summary>
    Private Function Replace_Az(ByVal mBAULOS) As BAULOS
        mBAULOS.BLbaulos = Replace(mBAULOS.BLbaulos, Chr(34), "'")
        mBAULOS.BLbemerkung = Replace(mBAULOS.BLbemerkung, Chr(34), "'")
        mBAULOS.BLanschrift = Replace(mBAULOS.BLanschrift, Chr(34), "'")
        mBAULOS.BLloek = Replace(mBAULOS.BLloek, Chr(34), "'")
        mBAULOS.BLaeuser = Replace(mBAULOS.BLaeuser, Chr(34), "'")
        mBAULOS.BLeruser = Replace(mBAULOS.BLeruser, Chr(34), "'")
        Return CType(mBAULOS, BAULOS)
    End Function

#Region "Property"
    Public Property BLprojektnr() As Long
        Get
            Return mBLprojektnr
        End Get
        Set(ByVal Value As Long)
            mBLprojektnr = Value
        End Set
    End Property
    Public Property BLbaulos() As String
        Get
            Return mBLbaulos
        End Get
        Set(ByVal Value As String)
            mBLbaulos = Value
        End Set
    End Property
    Public Property BLbemerkung() As String
        Get
            Return mBLbemerkung
        End Get
        Set(ByVal Value As String)
            mBLbemerkung = Value
        End Set
    End Property
    Public Property BLanschrift() As String
        Get
            Return mBLanschrift
        End Get
        Set(ByVal Value As String)
            mBLanschrift = Value
        End Set
    End Property
    Public Property BLbaubeginn() As Date
        Get
            Return mBLbaubeginn
        End Get
        Set(ByVal Value As Date)
            mBLbaubeginn = Value
        End Set
    End Property
    Public Property BLrohbau() As Date
        Get
            Return mBLrohbau
        End Get
        Set(ByVal Value As Date)
            mBLrohbau = Value
        End Set
    End Property
    Public Property BLdach() As Date
        Get
            Return mBLdach
        End Get
        Set(ByVal Value As Date)
            mBLdach = Value
        End Set
    End Property
    Public Property BLfliesen() As Date
        Get
            Return mBLfliesen
        End Get
        Set(ByVal Value As Date)
            mBLfliesen = Value
        End Set
    End Property
    Public Property BLfenster() As Date
        Get
            Return mBLfenster
        End Get
        Set(ByVal Value As Date)
            mBLfenster = Value
        End Set
    End Property
    Public Property BLinstall() As Date
        Get
            Return mBLinstall
        End Get
        Set(ByVal Value As Date)
            mBLinstall = Value
        End Set
    End Property
    Public Property BLfertigdat() As Date
        Get
            Return mBLfertigdat
        End Get
        Set(ByVal Value As Date)
            mBLfertigdat = Value
        End Set
    End Property
    Public Property BLgarantie() As Date
        Get
            Return mBLgarantie
        End Get
        Set(ByVal Value As Date)
            mBLgarantie = Value
        End Set
    End Property

    Public Property BLloek() As String
        Get
            Return mBLloek
        End Get
        Set(ByVal Value As String)
            mBLloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the change date the caller read. Update_BAULOS passes it to CheckAEDA but writes Now
    ''' to the column rather than this value.
    ''' </summary>
    Public Property BLaeda() As Date
        Get
            Return mBLaeda
        End Get
        Set(ByVal Value As Date)
            mBLaeda = Value
        End Set
    End Property
    Public Property BLaeuser() As String
        Get
            Return mBLaeuser
        End Get
        Set(ByVal Value As String)
            mBLaeuser = Value
        End Set
    End Property
    Public Property BLerda() As Date
        Get
            Return mBLerda
        End Get
        Set(ByVal Value As Date)
            mBLerda = Value
        End Set
    End Property
    Public Property BLeruser() As String
        Get
            Return mBLeruser
        End Get
        Set(ByVal Value As String)
            mBLeruser = Value
        End Set
    End Property
    Public Property BLgrundkosten() As Decimal
        Get
            Return mBLgrundkosten
        End Get
        Set(ByVal Value As Decimal)
            mBLgrundkosten = Value
        End Set
    End Property
    Public Property BLwbf() As Decimal
        Get
            Return mBLwbf
        End Get
        Set(ByVal Value As Decimal)
            mBLwbf = Value
        End Set
    End Property
    Public Property BLwbffix() As Decimal
        Get
            Return mBLwbffix
        End Get
        Set(ByVal Value As Decimal)
            mBLwbffix = Value
        End Set
    End Property
    Public Property BLhwbwert() As Decimal
        Get
            Return mBLhwbwert
        End Get
        Set(ByVal Value As Decimal)
            mBLhwbwert = Value
        End Set
    End Property
    Public Property BLhwbklasse() As String
        Get
            Return mBLhwbklasse
        End Get
        Set(ByVal Value As String)
            mBLhwbklasse = Value
        End Set
    End Property
    Public Property BLbezug() As Date
        Get
            Return mBLbezug
        End Get
        Set(ByVal Value As Date)
            mBLbezug = Value
        End Set
    End Property
    Public Property BLsort() As Long
        Get
            Return mBLsort
        End Get
        Set(ByVal Value As Long)
            mBLsort = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer although stored as Boolean. The setter maps 0 to False and any other
    ''' value to True, and the getter returns CInt of the Boolean, which is -1 for True. All eight
    ''' VS properties below work this way, and Update_BAULOS and Insert_BAULOS concatenate these
    ''' Integer values straight into their SQL.
    ''' </summary>
    Public Property BLbaubeginnVS() As Integer
        Get
            Return CInt(mBLbaubeginnVS)
        End Get
        Set(ByVal value As Integer)
            mBLbaubeginnVS = CBool(value)
        End Set
    End Property

    Public Property BLrohbauVS() As Integer
        Get
            Return CInt(mBLrohbauVS)
        End Get
        Set(ByVal value As Integer)
            mBLrohbauVS = CBool(value)
        End Set
    End Property

    Public Property BLdachVS() As Integer
        Get
            Return CInt(mBLdachVS)
        End Get
        Set(ByVal value As Integer)
            mBLdachVS = CBool(value)
        End Set
    End Property

    Public Property BLinstallVS() As Integer
        Get
            Return CInt(mBLinstallVS)
        End Get
        Set(ByVal value As Integer)
            mBLinstallVS = CBool(value)
        End Set
    End Property

    Public Property BLfensterVS() As Integer
        Get
            Return CInt(mBLfensterVS)
        End Get
        Set(ByVal value As Integer)
            mBLfensterVS = CBool(value)
        End Set
    End Property

    Public Property BLfliesenVS() As Integer
        Get
            Return CInt(mBLfliesenVS)
        End Get
        Set(ByVal value As Integer)
            mBLfliesenVS = CBool(value)
        End Set
    End Property

    Public Property BLbezugVS() As Integer
        Get
            Return CInt(mBLbezugVS)
        End Get
        Set(ByVal value As Integer)
            mBLbezugVS = CBool(value)
        End Set
    End Property

    ''' <summary>
    ''' Last of the eight flag properties. Its column follows BLfliesenVS and precedes BLbezugVS in
    ''' both the UPDATE and the INSERT statement.
    ''' </summary>
    Public Property BLfertigdatVS() As Integer
        Get
            Return CInt(mBLfertigdatVS)
        End Get
        Set(ByVal value As Integer)
            mBLfertigdatVS = CBool(value)
        End Set
    End Property


#End Region

End Class
#End Region
