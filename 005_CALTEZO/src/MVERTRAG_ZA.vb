Option Strict Off
Option Explicit On


Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class MVERTRAG_ZA
    Implements ICloneable

    ''' <summary>
    ''' The contract number, month and position number together form the key that Delete, Update and
    ''' Read put in their WHERE clauses.
    ''' </summary>
    Private mMVZvertragsnr As Long
    Private mMVZmonat As Date
    Private mMVZposnr As Long
    Private mMVZdatum As Date
    Private mMVZbetrag As Decimal
    Private mMVZbeleg As String
    Private mMVZbemerkungen As String
    Private mMVZausbuchkz As Long
    ''' <summary>
    ''' Insert sets both the change stamp (MVZaeda, MVZaeuser) and the creation stamp (MVZerda,
    ''' MVZeruser). Update sets only the change stamp, so the creation values already in the table
    ''' are kept.
    ''' </summary>
    Private mMVZaeda As Date
    Private mMVZaeuser As String
    Private mMVZerda As Date
    Private mMVZeruser As String
    ''' <summary>
    ''' This shared instance field holds the quoted month literal. Delete, Update and Read each
    ''' overwrite it before building their WHERE clause, so no value carries over between calls.
    ''' </summary>
    Private xDate As String

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy. Every field is a value type or a String, so changing
    ''' the copy's properties does not touch the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' Returns a String. With Option Strict Off, the Boolean results become "True" or "False". Any
    ''' runtime error goes to ErrTrap, which shows a message box and returns False.
    ''' </summary>
    Public Function Delete_MVERTRAG_ZA(ByVal mMVERTRAG_ZA As MVERTRAG_ZA) As String
        On Error GoTo ErrTrap

        ' ToShortDateString uses the current culture. The WHERE clause therefore compares MVZmonat
        ' against a culture-formatted, single-quoted date string.
        xDate = "'" & mMVERTRAG_ZA.MVZmonat.ToShortDateString & "'"

        Dim cmdl As OleDb.OleDbCommand

        cmdl = New OleDb.OleDbCommand("DELETE FROM MVERTRAG_ZA WHERE MVZvertragsnr = " & mMVERTRAG_ZA.MVZvertragsnr & " AND MVZmonat = " & xDate & " AND MVZposnr = " & mMVERTRAG_ZA.MVZposnr, gCnn)

        ' OleCommand runs the command. Its False result is passed on as the string "False".
        If OleCommand(cmdl, "MVERTRAG_ZA") = False Then
            Return False
        End If

        Return True

' This label is reached only through On Error, because both success paths return before it.
ErrTrap:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_ZA")
        Return False

    End Function

    ''' <summary>
    ''' Finds the row by the key values of the passed object and rewrites every column except the
    ''' creation stamp. The key columns are set to the same values the WHERE clause matches, so the
    ''' key itself never changes.
    ''' </summary>
    Public Function Update_MVERTRAG_ZA(ByVal mMVERTRAG_ZA As MVERTRAG_ZA) As String
        Dim cmdl As OleDb.OleDbCommand
        Dim strSQL As String
        Dim mcMVERTRAG_ZA As New MVERTRAG_ZA

        On Error GoTo ErrTrap

        xDate = "'" & mMVERTRAG_ZA.MVZmonat.ToShortDateString & "'"

        ' Replace_Az changes the caller's object in place. Double quotes in the text fields become
        ' single quotes before the SQL is built.
        Call Replace_Az(mMVERTRAG_ZA)

        ' Numeric and date values are put into the text between gAZ markers. The amount goes
        ' through StrFld, and the dates are converted by implicit string conversion. The three
        ' free-text values go in as ? placeholders.
        strSQL = "UPDATE MVERTRAG_ZA " & _
        "set MVZvertragsnr = " & gAZ & mMVERTRAG_ZA.MVZvertragsnr & gAZ & ", " & _
        "MVZmonat  = " & gAZ & mMVERTRAG_ZA.MVZmonat & gAZ & ", " & _
        "MVZposnr = " & gAZ & mMVERTRAG_ZA.MVZposnr & gAZ & ", " & _
        "MVZdatum = " & gAZ & mMVERTRAG_ZA.MVZdatum & gAZ & ", " & _
        "MVZbetrag = " & gAZ & StrFld(mMVERTRAG_ZA.MVZbetrag) & gAZ & ", " & _
        "MVZbeleg = ?, " & _
        "MVZbemerkungen = ?, " & _
        "MVZausbuchkz = " & gAZ & mMVERTRAG_ZA.MVZausbuchkz & gAZ & ", " & _
        "MVZaeda = " & gAZ & Now & gAZ & ", " & _
        "MVZaeuser = ?" & _
        "  WHERE MVZvertragsnr = " & mMVERTRAG_ZA.MVZvertragsnr & _
        " AND MVZmonat = " & xDate & _
        " AND MVZposnr = " & mMVERTRAG_ZA.MVZposnr

        cmdl = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds ? placeholders by position, not by name. These AddWithValue calls must stay
        ' in the same order as MVZbeleg, MVZbemerkungen, MVZaeuser in the SQL. Appending "" turns
        ' a Nothing string into an empty string.
        cmdl.Parameters.AddWithValue("@MVZbeleg", mMVERTRAG_ZA.MVZbeleg & "")
        cmdl.Parameters.AddWithValue("@MVZbemerkungen", mMVERTRAG_ZA.MVZbemerkungen & "")
        ' The change user comes from gWinUser, not from the object's MVZaeuser.
        cmdl.Parameters.AddWithValue("@MVZaeuser", gWinUser & "")

        If OleCommand(cmdl, "MVERTRAG_ZA") = False Then
            Return False
        End If

        Return True

ErrTrap:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_ZA")
        Return False

    End Function

    ''' <summary>
    ''' Writes a new row with both stamps set to Now and gWinUser. It returns the string "True" or
    ''' "False" in the same way as Delete and Update.
    ''' </summary>
    Public Function Insert_MVERTRAG_ZA(ByVal mMVERTRAG_ZA As MVERTRAG_ZA) As String
        On Error GoTo ErrTrap

        Call Replace_Az(mMVERTRAG_ZA)

        Dim cmdl As OleDb.OleDbCommand
        Dim aStr As String

        ' Four ? placeholders appear in this order: beleg, bemerkungen, change user, creation
        ' user. They must match the order of the four parameters added below.
        aStr = "INSERT INTO MVERTRAG_ZA " & _
        "(MVZvertragsnr, MVZmonat, MVZposnr, MVZdatum, MVZbetrag, MVZbeleg, MVZbemerkungen, MVZausbuchkz, MVZaeda, MVZaeuser, MVZerda, MVZeruser) " & _
        "VALUES (" & gAZ & mMVERTRAG_ZA.MVZvertragsnr & gAZ & ", " & gAZ & mMVERTRAG_ZA.MVZmonat & gAZ & ", " & gAZ & mMVERTRAG_ZA.MVZposnr & gAZ & ", " & gAZ & mMVERTRAG_ZA.MVZdatum & gAZ & ", " & gAZ & StrFld(mMVERTRAG_ZA.MVZbetrag) & gAZ & ", ?, ?, " & gAZ & mMVERTRAG_ZA.MVZausbuchkz & gAZ & ", " & gAZ & Now & gAZ & ", ?, " & gAZ & Now & gAZ & ", ?)"

        cmdl = New OleDb.OleDbCommand(aStr, gCnn)
        cmdl.Parameters.AddWithValue("@MVZbeleg", mMVERTRAG_ZA.MVZbeleg & "")
        cmdl.Parameters.AddWithValue("@MVZbemerkungen", mMVERTRAG_ZA.MVZbemerkungen & "")
        cmdl.Parameters.AddWithValue("@MVZaeuser", gWinUser & "")
        cmdl.Parameters.AddWithValue("@MVZeruser", gWinUser & "")

        If OleCommand(cmdl, "MVERTRAG_ZA") = False Then
            Return False
        End If

        Return True
ErrTrap:
        ' DupKeyError examines only the error text. It decides whether the user sees the
        ' duplicate-key message or the general error number and text. Both branches also write the
        ' description to the trace.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_ZA")
            Trace.WriteLine(Err.Description)
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_ZA")
            Trace.WriteLine(Err.Description)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a new instance from the row matching all three key values. It returns Nothing both
    ''' when no row matches and when an error occurs, so callers cannot tell these two cases apart.
    ''' </summary>
    Public Function Read_MVERTRAG_ZA(ByVal nMVZvertragsnr As Long, ByVal nMVZmonat As Date, ByVal nMVZposnr As Long) As MVERTRAG_ZA
        Dim mcMVERTRAG_ZA As New MVERTRAG_ZA
        Dim cmdl As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim strSQL As String

        On Error GoTo ErrTrap

        xDate = "'" & nMVZmonat.ToShortDateString & "'"

        strSQL = "SELECT * FROM MVERTRAG_ZA WHERE MVZvertragsnr = " & nMVZvertragsnr & " AND MVZmonat = " & xDate & " AND MVZposnr = " & nMVZposnr
        cmdl = New OleDb.OleDbCommand(strSQL, gCnn)
        rdr = cmdl.ExecuteReader
        rdr.Read()

        ' HasRows reports whether the result has any rows at all. Only the single row taken by
        ' Read() above is copied.
        If rdr.HasRows = True Then
            ' CheckDBNull converts each column to the requested type, so database NULLs do not
            ' reach the typed properties.
            mcMVERTRAG_ZA.MVZvertragsnr = CheckDBNull(rdr("MVZvertragsnr"), enumObjectType.TypeLong)
            mcMVERTRAG_ZA.MVZmonat = CheckDBNull(rdr("MVZmonat"), enumObjectType.TypeDate)
            mcMVERTRAG_ZA.MVZposnr = CheckDBNull(rdr("MVZposnr"), enumObjectType.TypeLong)
            mcMVERTRAG_ZA.MVZdatum = CheckDBNull(rdr("MVZdatum"), enumObjectType.TypeDate)
            mcMVERTRAG_ZA.MVZbetrag = CheckDBNull(rdr("MVZbetrag"), enumObjectType.TypeDecimal)
            mcMVERTRAG_ZA.MVZbeleg = CheckDBNull(rdr("MVZbeleg"), enumObjectType.StrTrim)
            mcMVERTRAG_ZA.MVZbemerkungen = CheckDBNull(rdr("MVZbemerkungen"), enumObjectType.StrTrim)
            mcMVERTRAG_ZA.MVZausbuchkz = CheckDBNull(rdr("MVZausbuchkz"), enumObjectType.TypeLong)
            mcMVERTRAG_ZA.MVZaeda = CheckDBNull(rdr("MVZaeda"), enumObjectType.TypeDate)
            mcMVERTRAG_ZA.MVZaeuser = CheckDBNull(rdr("MVZaeuser"), enumObjectType.StrTrim)
            mcMVERTRAG_ZA.MVZerda = CheckDBNull(rdr("MVZerda"), enumObjectType.TypeDate)
            mcMVERTRAG_ZA.MVZeruser = CheckDBNull(rdr("MVZeruser"), enumObjectType.StrTrim)
        Else
            mcMVERTRAG_ZA = Nothing
        End If

        ' The reader must be closed before the shared connection gCnn can run another command.
        rdr.Close()

        Return mcMVERTRAG_ZA

ErrTrap:
        ' The reader is closed here too, so an error during mapping does not leave it open on
        ' gCnn.
        If Not rdr Is Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_ZA")
        Return Nothing

    End Function

    ''' <summary>
    ''' The parameter is typed Object, so these property accesses are late-bound under Option Strict
    ''' Off. Because the argument is a class instance, the changes are visible to the caller.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG_ZA As Object) As MVERTRAG_ZA

        mMVERTRAG_ZA.MVZbeleg = Replace(mMVERTRAG_ZA.MVZbeleg, Chr(34), "'")
        mMVERTRAG_ZA.MVZbemerkungen = Replace(mMVERTRAG_ZA.MVZbemerkungen, Chr(34), "'")
        ' The user fields are cleaned as well, but Insert and Update write gWinUser instead of
        ' these values.
        mMVERTRAG_ZA.MVZaeuser = Replace(mMVERTRAG_ZA.MVZaeuser, Chr(34), "'")
        mMVERTRAG_ZA.MVZeruser = Replace(mMVERTRAG_ZA.MVZeruser, Chr(34), "'")

        Replace_Az = mMVERTRAG_ZA

    End Function

    Public Property MVZvertragsnr() As Long
        Get
            MVZvertragsnr = mMVZvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVZvertragsnr = Value
        End Set
    End Property

    Public Property MVZmonat() As Date
        Get
            MVZmonat = mMVZmonat
        End Get
        Set(ByVal Value As Date)
            mMVZmonat = Value
        End Set
    End Property

    Public Property MVZposnr() As Long
        Get
            MVZposnr = mMVZposnr
        End Get
        Set(ByVal Value As Long)
            mMVZposnr = Value
        End Set
    End Property

    Public Property MVZdatum() As Date
        Get
            MVZdatum = mMVZdatum
        End Get
        Set(ByVal Value As Date)
            mMVZdatum = Value
        End Set
    End Property

    Public Property MVZbetrag() As Decimal
        Get
            MVZbetrag = mMVZbetrag
        End Get
        Set(ByVal Value As Decimal)
            mMVZbetrag = Value
        End Set
    End Property

    Public Property MVZbeleg() As String
        Get
            MVZbeleg = mMVZbeleg
        End Get
        Set(ByVal Value As String)
            mMVZbeleg = Value
        End Set
    End Property

    Public Property MVZbemerkungen() As String
        Get
            MVZbemerkungen = mMVZbemerkungen
        End Get
        Set(ByVal Value As String)
            mMVZbemerkungen = Value
        End Set
    End Property

    Public Property MVZausbuchkz() As Long
        Get
            MVZausbuchkz = mMVZausbuchkz
        End Get
        Set(ByVal Value As Long)
            mMVZausbuchkz = Value
        End Set
    End Property

    Public Property MVZaeda() As Date
        Get
            MVZaeda = mMVZaeda
        End Get
        Set(ByVal Value As Date)
            mMVZaeda = Value
        End Set
    End Property

    Public Property MVZaeuser() As String
        Get
            MVZaeuser = mMVZaeuser
        End Get
        Set(ByVal Value As String)
            mMVZaeuser = Value
        End Set
    End Property

    Public Property MVZerda() As Date
        Get
            MVZerda = mMVZerda
        End Get
        Set(ByVal Value As Date)
            mMVZerda = Value
        End Set
    End Property

    Public Property MVZeruser() As String
        Get
            MVZeruser = mMVZeruser
        End Get
        Set(ByVal Value As String)
            mMVZeruser = Value
        End Set
    End Property

End Class
