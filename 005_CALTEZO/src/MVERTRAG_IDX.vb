' Maps rows of the MVERTRAG_IDX table to instances of this class and writes them back over the
' shared OleDb connection gCnn. A row is keyed by contract number plus valid-from date. Each read
' method builds a SELECT and copies every column through CheckDBNull into a new instance. It
' returns Nothing when no row matches or an error occurs. Update first reads the stored row and
' lets CheckAEDA compare its MVIaeda with the caller's before writing. Every write embeds values
' wrapped in gAZ, passes the string columns as positional ? parameters, runs the command through
' OleCommand, and reports failures in a message box.
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports System.Data.OleDb
Public Class MVERTRAG_IDX

    ''' <summary>
    ''' Forms the key together with mMVIgueltigab: every WHERE clause filters on both, except
    ''' Read_MVERTRAG_IDX_last, which filters on this one alone.
    ''' </summary>
    Private mMVIvertragsnr As Long
    Private mMVIgueltigab As Date

    Private mMVIvpi As String
    Private mMVImonat As Date
    Private mMVIwert As Decimal
    Private mMVIdelta As Decimal
    Private mMVInetto1 As Decimal
    Private mMVIbrutto1 As Decimal
    Private mMVInetto2 As Decimal
    Private mMVIbrutto2 As Decimal

    ''' <summary>
    ''' Set to Now by every Insert and Update. Update hands the caller's copy and the stored row's
    ''' value to CheckAEDA before writing.
    ''' </summary>
    Private mMVIaeda As Date
    Private mMVIaeuser As String
    ''' <summary>
    ''' Set to Now by Insert; Update writes back whatever value the object carries.
    ''' </summary>
    Private mMVIerda As Date
    Private mMVIeruser As String

    ''' <summary>
    ''' Holds the quoted short-date text of a valid-from date and is rebuilt at the start of Delete,
    ''' Update and Read. It is an instance field, so the Read that Update runs on a separate
    ''' instance leaves this instance's value alone.
    ''' </summary>
    Dim xDate As String


    ''' <summary>
    ''' Removes the row matching the argument's two key fields; no other field is used. The result
    ''' of OleCommand reaches the caller converted to the declared String type. Any runtime error is
    ''' shown and yields False.
    ''' </summary>
    Public Function Delete_MVERTRAG_IDX(ByVal mMVERTRAG_IDX As MVERTRAG_IDX) As String
        On Error GoTo L0

        ' The date is embedded as the current culture's short date inside single quotes, so any
        ' time part is dropped and the match depends on the database reading that text as a date.
        xDate = "'" & mMVERTRAG_IDX.mMVIgueltigab.ToShortDateString & "'"
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("DELETE FROM MVERTRAG_IDX WHERE MVIvertragsnr = " & mMVERTRAG_IDX.mMVIvertragsnr & " AND MVIgueltigab = " & xDate, gCnn)

        If OleCommand(cmd, "MVERTRAG_IDX") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_MVERTRAG_IDX")
        Return False
    End Function

    Public Function Update_MVERTRAG_IDX(ByVal mMVERTRAG_IDX As MVERTRAG_IDX) As String
        On Error GoTo L0

        Dim cmd As OleDbCommand
        Dim sSql As String
        Dim alteMVERTRAG_IDX As New MVERTRAG_IDX

        xDate = "'" & mMVERTRAG_IDX.mMVIgueltigab.ToShortDateString & "'"
        ' The stored row is read on a fresh instance. If no row matches, Read returns Nothing, and
        ' the member access on the next line raises an error that lands at L0 and yields False.
        alteMVERTRAG_IDX = alteMVERTRAG_IDX.Read_MVERTRAG_IDX(mMVERTRAG_IDX.mMVIvertragsnr, mMVERTRAG_IDX.mMVIgueltigab)


        ' Nothing is written when CheckAEDA returns False for the stored and the caller's MVIaeda.
        If Not CheckAEDA(alteMVERTRAG_IDX.mMVIaeda, mMVERTRAG_IDX.mMVIaeda) Then Return False
        ' Replaces double quotes with single quotes in both user fields of the passed object
        ' itself, because a class instance is passed by reference even with ByVal.
        Replace_Az(mMVERTRAG_IDX)

        ' The key columns are set to the same values they are matched on, so the key stays
        ' unchanged. MVIaeda gets the current time, while MVIerda keeps the object's value.
        sSql = "UPDATE MVERTRAG_IDX " & _
            "set MVIvertragsnr = " & gAZ & mMVERTRAG_IDX.mMVIvertragsnr & gAZ & _
            ", MVIgueltigab = " & gAZ & mMVERTRAG_IDX.mMVIgueltigab & gAZ & _
            ", MVIvpi = ?" & _
            ", MVImonat = " & gAZ & mMVERTRAG_IDX.mMVImonat & gAZ & _
            ", MVIwert = " & gAZ & StrFld(mMVERTRAG_IDX.mMVIwert) & gAZ & _
            ", MVIdelta = " & gAZ & StrFld(mMVERTRAG_IDX.mMVIdelta) & gAZ & _
            ", MVInetto1 = " & gAZ & StrFld(mMVERTRAG_IDX.mMVInetto1) & gAZ & _
            ", MVIbrutto1 = " & gAZ & StrFld(mMVERTRAG_IDX.mMVIbrutto1) & gAZ & _
            ", MVInetto2 = " & gAZ & StrFld(mMVERTRAG_IDX.mMVInetto2) & gAZ & _
            ", MVIbrutto2 = " & gAZ & StrFld(mMVERTRAG_IDX.mMVIbrutto2) & gAZ & _
            ", MVIaeda = " & gAZ & Now & gAZ & _
            ", MVIaeuser = ?" & _
            ", MVIerda = " & gAZ & mMVERTRAG_IDX.mMVIerda & gAZ & _
            ", MVIeruser = ?" & _
            "  WHERE MVIvertragsnr = " & mMVERTRAG_IDX.mMVIvertragsnr & _
            " AND MVIgueltigab = " & xDate

        cmd = New OleDbCommand(sSql, gCnn)
        ' OleDb binds ? placeholders by position, not by name, so these must be added in SQL
        ' order: MVIvpi, MVIaeuser, MVIeruser. Nothing becomes an empty string.
        cmd.Parameters.AddWithValue("@MVIvpi", If(mMVERTRAG_IDX.mMVIvpi, String.Empty))
        ' The change user comes from gWinUser, not from the object's MVIaeuser.
        cmd.Parameters.AddWithValue("@MVIaeuser", If(gWinUser, String.Empty))
        cmd.Parameters.AddWithValue("@MVIeruser", If(mMVERTRAG_IDX.mMVIeruser, String.Empty))

        If OleCommand(cmd, "MVERTRAG_IDX") = False Then Return False
        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update MVERTRAG_IDX")
        Return False
    End Function

    ''' <summary>
    ''' Inserts the object as a new row. Both timestamps are set to Now and both user columns to
    ''' gWinUser, so the object's own MVIaeda, MVIerda, MVIaeuser and MVIeruser are not stored.
    ''' </summary>
    Public Function Insert_MVERTRAG_IDX(ByVal mMVERTRAG_IDX As MVERTRAG_IDX) As String
        On Error GoTo L0
        Replace_Az(mMVERTRAG_IDX)
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("INSERT INTO MVERTRAG_IDX (" & _
            "MVIvertragsnr, " & _
            "MVIgueltigab, " & _
            "MVIvpi, " & _
            "MVImonat, " & _
            "MVIwert, " & _
            "MVIdelta, " & _
            "MVInetto1, " & _
            "MVIbrutto1, " & _
            "MVInetto2, " & _
            "MVIbrutto2, " & _
            "MVIaeda, " & _
            "MVIaeuser, " & _
            "MVIerda, " & _
            "MVIeruser" & _
        ") VALUES (" & _
            gAZ & mMVERTRAG_IDX.mMVIvertragsnr & gAZ & ", " & _
            gAZ & mMVERTRAG_IDX.mMVIgueltigab & gAZ & ", " & _
            "?, " & _
            gAZ & mMVERTRAG_IDX.mMVImonat & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVIwert) & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVIdelta) & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVInetto1) & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVIbrutto1) & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVInetto2) & gAZ & ", " & _
            gAZ & StrFld(mMVERTRAG_IDX.mMVIbrutto2) & gAZ & ", " & _
            gAZ & Now & gAZ & ", " & _
            "?, " & _
            gAZ & Now & gAZ & ", " & _
            "?)", gCnn)
        ' Same positional order as the three ? marks above; a Nothing MVIvpi is stored as an empty
        ' string.
        cmd.Parameters.AddWithValue("@MVIvpi", If(mMVERTRAG_IDX.mMVIvpi, String.Empty))
        cmd.Parameters.AddWithValue("@MVIaeuser", If(gWinUser, String.Empty))
        cmd.Parameters.AddWithValue("@MVIeruser", If(gWinUser, String.Empty))

        If OleCommand(cmd, "MVERTRAG_IDX") = False Then Return False
        Return True
L0:
        ' DupKeyError inspects the error text. A matching error gets a dedicated duplicate-key
        ' message, and any other error shows its number and description. Both paths trace the
        ' description and return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert MVERTRAG_IDX")
            Trace.WriteLine(Err.Description)
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert MVERTRAG_IDX")
            Trace.WriteLine(Err.Description)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns a new instance filled from the row with the given contract number and valid-from
    ''' date, or Nothing when none matches. On error the reader is closed, a message is shown and
    ''' Nothing is returned, so callers cannot tell an error from a missing row.
    ''' </summary>
    Public Function Read_MVERTRAG_IDX(ByVal nMVIvertragsnr As Long, ByVal nMVIgueltigab As Date) As MVERTRAG_IDX
        On Error GoTo L0
        Dim ret As New MVERTRAG_IDX
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSql As String

        xDate = "'" & nMVIgueltigab.ToShortDateString & "'"

        sSql = "SELECT * FROM MVERTRAG_IDX " & _
            "WHERE MVIvertragsnr = " & nMVIvertragsnr & _
            " AND MVIgueltigab = " & xDate
        cmd = New OleDbCommand(sSql, gCnn)
        rdr = cmd.ExecuteReader
        ' Read is called once to move to the first row. HasRows then decides between filling the
        ' instance and returning Nothing.
        rdr.Read()
        If rdr.HasRows Then
            ' CheckDBNull converts each column according to the type tag given before the value is
            ' assigned.
            ret.mMVIvertragsnr = CheckDBNull(rdr.Item("MVIvertragsnr"), enumObjectType.TypeNumValue)
            ret.mMVIgueltigab = CheckDBNull(rdr.Item("MVIgueltigab"), enumObjectType.TypeDateValue)
            ret.mMVIvpi = CheckDBNull(rdr.Item("MVIvpi"), enumObjectType.TypeString)
            ret.mMVImonat = CheckDBNull(rdr.Item("MVImonat"), enumObjectType.TypeDateValue)
            ret.mMVIwert = CheckDBNull(rdr.Item("MVIwert"), enumObjectType.TypeDecimalValue)
            ret.mMVIdelta = CheckDBNull(rdr.Item("MVIdelta"), enumObjectType.TypeDecimalValue)
            ret.mMVInetto1 = CheckDBNull(rdr.Item("MVInetto1"), enumObjectType.TypeDecimalValue)
            ret.mMVIbrutto1 = CheckDBNull(rdr.Item("MVIbrutto1"), enumObjectType.TypeDecimalValue)
            ret.mMVInetto2 = CheckDBNull(rdr.Item("MVInetto2"), enumObjectType.TypeDecimalValue)
            ret.mMVIbrutto2 = CheckDBNull(rdr.Item("MVIbrutto2"), enumObjectType.TypeDecimalValue)
            ret.mMVIaeda = CheckDBNull(rdr.Item("MVIaeda"), enumObjectType.TypeDateValue)
            ret.mMVIaeuser = CheckDBNull(rdr.Item("MVIaeuser"), enumObjectType.TypeString)
            ret.mMVIerda = CheckDBNull(rdr.Item("MVIerda"), enumObjectType.TypeDateValue)
            ret.mMVIeruser = CheckDBNull(rdr.Item("MVIeruser"), enumObjectType.TypeString)
        Else
            ret = Nothing
        End If

        ' Closing the reader frees the shared gCnn for the next command.
        rdr.Close()
        Return ret

L0:
        ' The reader may still be Nothing if ExecuteReader itself failed, hence the check before
        ' closing.
        If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_MVERTRAG_IDX")
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the row with the latest MVIgueltigab for the contract. For example, with rows valid
    ''' from January, April and July, ORDER BY DESC puts July first and TOP 1 keeps only that row.
    ''' Nothing is returned when the contract has no rows or on error.
    ''' </summary>
    Public Function Read_MVERTRAG_IDX_last(ByVal nMVIvertragsnr As Long) As MVERTRAG_IDX
        On Error GoTo L0
        Dim ret As New MVERTRAG_IDX
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim sSql As String

        sSql = "SELECT TOP 1 * FROM MVERTRAG_IDX " & _
            "WHERE MVIvertragsnr = " & nMVIvertragsnr & _
            " ORDER BY MVIgueltigab DESC"
        cmd = New OleDbCommand(sSql, gCnn)
        rdr = cmd.ExecuteReader
        rdr.Read()
        If rdr.HasRows Then
            ret.mMVIvertragsnr = CheckDBNull(rdr.Item("MVIvertragsnr"), enumObjectType.TypeNumValue)
            ret.mMVIgueltigab = CheckDBNull(rdr.Item("MVIgueltigab"), enumObjectType.TypeDateValue)
            ret.mMVIvpi = CheckDBNull(rdr.Item("MVIvpi"), enumObjectType.TypeString)
            ret.mMVImonat = CheckDBNull(rdr.Item("MVImonat"), enumObjectType.TypeDateValue)
            ret.mMVIwert = CheckDBNull(rdr.Item("MVIwert"), enumObjectType.TypeDecimalValue)
            ret.mMVIdelta = CheckDBNull(rdr.Item("MVIdelta"), enumObjectType.TypeDecimalValue)
            ret.mMVInetto1 = CheckDBNull(rdr.Item("MVInetto1"), enumObjectType.TypeDecimalValue)
            ret.mMVIbrutto1 = CheckDBNull(rdr.Item("MVIbrutto1"), enumObjectType.TypeDecimalValue)
            ret.mMVInetto2 = CheckDBNull(rdr.Item("MVInetto2"), enumObjectType.TypeDecimalValue)
            ret.mMVIbrutto2 = CheckDBNull(rdr.Item("MVIbrutto2"), enumObjectType.TypeDecimalValue)
            ret.mMVIaeda = CheckDBNull(rdr.Item("MVIaeda"), enumObjectType.TypeDateValue)
            ret.mMVIaeuser = CheckDBNull(rdr.Item("MVIaeuser"), enumObjectType.TypeString)
            ret.mMVIerda = CheckDBNull(rdr.Item("MVIerda"), enumObjectType.TypeDateValue)
            ret.mMVIeruser = CheckDBNull(rdr.Item("MVIeruser"), enumObjectType.TypeString)
        Else
            ret = Nothing
        End If

        rdr.Close()
        Return ret

L0:
        If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_MVERTRAG_IDX")
        Return Nothing
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the two property accesses are late-bound. The object is changed
    ''' in place and also returned.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG_IDX) As MVERTRAG_IDX
        mMVERTRAG_IDX.MVIaeuser = Replace(mMVERTRAG_IDX.MVIaeuser, """", "'")
        mMVERTRAG_IDX.MVIeruser = Replace(mMVERTRAG_IDX.MVIeruser, """", "'")
        Return mMVERTRAG_IDX
    End Function

    ''' <summary>
    ''' The properties pass values straight through without checks, while the data methods read and
    ''' write the private fields directly.
    ''' </summary>
    Public Property MVIvertragsnr() As Long
        Get
            Return mMVIvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVIvertragsnr = Value
        End Set
    End Property

    Public Property MVIgueltigab() As Date
        Get
            Return mMVIgueltigab
        End Get
        Set(ByVal Value As Date)
            mMVIgueltigab = Value
        End Set
    End Property

    Public Property MVIvpi() As String
        Get
            Return mMVIvpi
        End Get
        Set(ByVal Value As String)
            mMVIvpi = Value
        End Set
    End Property

    Public Property MVImonat() As Date
        Get
            Return mMVImonat
        End Get
        Set(ByVal Value As Date)
            mMVImonat = Value
        End Set
    End Property

    Public Property MVInetto1() As Decimal
        Get
            Return mMVInetto1
        End Get
        Set(ByVal Value As Decimal)
            mMVInetto1 = Value
        End Set
    End Property

    Public Property MVIbrutto1() As Decimal
        Get
            Return mMVIbrutto1
        End Get
        Set(ByVal Value As Decimal)
            mMVIbrutto1 = Value
        End Set
    End Property

    Public Property MVInetto2() As Decimal
        Get
            Return mMVInetto2
        End Get
        Set(ByVal Value As Decimal)
            mMVInetto2 = Value
        End Set
    End Property

    Public Property MVIbrutto2() As Decimal
        Get
            Return mMVIbrutto2
        End Get
        Set(ByVal Value As Decimal)
            mMVIbrutto2 = Value
        End Set
    End Property

    Public Property MVIwert() As Decimal
        Get
            Return mMVIwert
        End Get
        Set(ByVal Value As Decimal)
            mMVIwert = Value
        End Set
    End Property

    Public Property MVIdelta() As Decimal
        Get
            Return mMVIdelta
        End Get
        Set(ByVal Value As Decimal)
            mMVIdelta = Value
        End Set
    End Property

    ''' <summary>
    ''' The value set here is what Update passes to CheckAEDA alongside the stored one.
    ''' </summary>
    Public Property MVIaeda() As Date
        Get
            Return mMVIaeda
        End Get
        Set(ByVal Value As Date)
            mMVIaeda = Value
        End Set
    End Property

    Public Property MVIaeuser() As String
        Get
            Return mMVIaeuser
        End Get
        Set(ByVal Value As String)
            mMVIaeuser = Value
        End Set
    End Property

    Public Property MVIerda() As Date
        Get
            Return mMVIerda
        End Get
        Set(ByVal Value As Date)
            mMVIerda = Value
        End Set
    End Property

    ''' <summary>
    ''' Update writes this value back into MVIeruser, while Insert ignores it and uses gWinUser.
    ''' </summary>
    Public Property MVIeruser() As String
        Get
            Return mMVIeruser
        End Get
        Set(ByVal Value As String)
            mMVIeruser = Value
        End Set
    End Property

End Class
